' Builds a downloader for one video channel: on show it loads the channel's playlist XML, selects
' parallel node lists for each video's fields and fills ListBox3 with titles. Selecting a title
' shows its details and thumbnail, then loads that episode's SMIL document, whose base address and
' per-bitrate sources the three bitrate buttons choose from. If the base is an RTMP address the
' download runs an external command-line tool and waits for it; otherwise an asynchronous
' WebClient fetches it and drives the progress bar. The sort routines reorder the shared node
' lists in place, so the list box index doubles as the index into every list.
Imports System.IO
Imports System.Net
Imports System.Xml
Imports System.ComponentModel
Public Class Form1
    Dim xml_doc As New XmlDocument
    ''' <summary>
    ''' Entry i of each list is taken to belong to the same video element, which holds only while
    ''' every video has exactly one of each node.
    ''' </summary>
    Public tNode, dNode, pNode, lNode, eNode, sNode, vNode, iNode As XmlNodeList
    ''' <summary>
    ''' Filled on selection; srcNode stays Nothing until the first selection, which Buttons_Click
    ''' checks.
    ''' </summary>
    Public basNode, srcNode As XmlNodeList
    Public Const WM_SYSCOMMAND As Int32 = &H112
    Public Const MF_SEPERATOR As Long = &H800&
    Private Declare Function GetSystemMenu Lib "user32" (ByVal hwnd As Integer, ByVal bRevert As Boolean) As Integer
    ''' <summary>
    ''' Adds an item to the window's system menu; its id 1000 is matched in WndProc.
    ''' </summary>
    Private Declare Function AppendMenu Lib "user32" Alias "AppendMenuA" (ByVal hMenu As Integer, ByVal wFlags As Integer, ByVal wIDNewItem As Integer, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpNewItem As String) As Integer
    ''' <summary>
    ''' Hold the selected episode's output name and stream parts; Fetch_RTMP rewrites them in place
    ''' and declares its own local args, so this args field is not the one it fills.
    ''' </summary>
    Public name, base, src, args As String
    ''' <summary>
    ''' WithEvents attaches the progress and completion handlers below; created on first HTTP fetch
    ''' and disposed with the form.
    ''' </summary>
    Private WithEvents fileDownloader As WebClient
    ''' <summary>
    ''' A relative path, so it resolves against the current working directory.
    ''' </summary>
    Dim rtmpdump As String

    Private Sub Form1_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Dim systemMenu As Int32 = GetSystemMenu(Me.Handle.ToInt32, False)
        ' Separator first, then the item with id 1000.
        AppendMenu(systemMenu, MF_SEPERATOR, 0, Nothing)
        AppendMenu(systemMenu, 0, 1000, "Open File Location")
        Me.Text = "zenbeRex 20100625"
        ListBox3.Items.Add("Initialising zenbeRex")
        ' Forces the status line to paint before the blocking network load below.
        Me.Refresh()
        rtmpdump = "rtmpdump-win32-2.2d.exe"

        Try
            ' Load is synchronous and blocks the UI; on failure the message box is shown and End
            ' stops the whole process.
            xml_doc.Load("http://player.daltetec.com.au/video/playlist/index/standalone/94")
            ' Keeps a copy of the playlist; SaveFILE swallows write errors.
            SaveFILE(xml_doc.OuterXml, "Channel_94.XML")
        Catch
            MessageBox.Show("Cannot open Channel 94")
            End
        End Try

        tNode = xml_doc.SelectNodes("/playlist/video/title")
        dNode = xml_doc.SelectNodes("/playlist/video/description")
        pNode = xml_doc.SelectNodes("/playlist/video/broadcastDescription")
        lNode = xml_doc.SelectNodes("/playlist/video/duration")
        eNode = xml_doc.SelectNodes("/playlist/video/date")
        sNode = xml_doc.SelectNodes("/playlist/video/media/image/@src")
        vNode = xml_doc.SelectNodes("/playlist/video/@src")
        iNode = xml_doc.SelectNodes("/playlist/video/@id")

        ' Colons in titles become hyphens in the document itself, before sorting, so the list and
        ' later file names both use the changed text.
        For i = 0 To tNode.Count - 1
            tNode.Item(i).InnerText = tNode.Item(i).InnerText.Replace(":", "-")
        Next

        Sort_Name()

        ' Checked only after the playlist loads, so a missing tool still costs one network fetch.
        If Not Exists(rtmpdump) Then
            MessageBox.Show("      Could not find" + vbCrLf + "      " + rtmpdump + vbCrLf + "      in program directory." + vbCrLf + vbCrLf + "      Exiting program" + vbCrLf)
            End
        End If

    End Sub

    Private Sub ListBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox3.SelectedIndexChanged
        ' Emptying the list for a sort clears the selection, reported as index -1.
        If ListBox3.SelectedIndex = -1 Then Exit Sub

        ' InnerXml returns markup form, so a character such as & appears as an entity here; HMS
        ' appends the duration on its own line.
        TextBox1.Text = pNode(ListBox3.SelectedIndex).InnerXml + " - " + dNode(ListBox3.SelectedIndex).InnerXml + HMS(lNode(ListBox3.SelectedIndex).InnerXml)

        Dim thumbnailStream As MemoryStream
        Dim wcClient As New WebClient
        ' The old image is disposed only after the new one (or Nothing on failure) replaces it in
        ' the box.
        Dim oldImage = PictureBox1.Image
        Try
            thumbnailStream = New MemoryStream(wcClient.DownloadData(sNode(ListBox3.SelectedIndex).InnerXml))
            PictureBox1.Image = Bitmap.FromStream(thumbnailStream)
        Catch ex As Exception
            PictureBox1.Image = Nothing
        End Try
        wcClient.Dispose()
        If oldImage IsNot Nothing Then oldImage.Dispose()

        ' Trims the title and replaces characters not allowed in file names.
        name = LocalFileName(Trim(tNode(ListBox3.SelectedIndex).InnerXml))
        Dim smilUrl As String = "http://player.daltetec.com.au/video/smil/index/standalone/"
        Dim temp As String = sNode(ListBox3.SelectedIndex).InnerXml
        Dim arg = temp.Split("/")
        temp = arg(arg.Length - 1)
        temp = temp.Substring(0, temp.Length - 4)

        Dim scriptid As String
        scriptid = iNode(ListBox3.SelectedIndex).InnerXml
        Try
            ' Reuses xml_doc, replacing the playlist document with the episode's SMIL; a failure
            ' ends the process.
            xml_doc.Load(smilUrl + scriptid)
            SaveFILE(xml_doc.OuterXml, scriptid + ".XML")
        Catch
            MessageBox.Show("Cannot open ID:" + scriptid)
            End
        End Try
        basNode = xml_doc.SelectNodes("/smil/head/meta/@base")
        ' Takes the first meta base attribute, so the SMIL must contain at least one.
        base = basNode(0).InnerXml
        ' Buttons_Click reads these by position: 0 for 1000K, 1 for 300K, 2 for 128K.
        srcNode = xml_doc.SelectNodes("/smil/body/switch/video/@src")
    End Sub

    Private Sub Buttons_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click, Button3.Click, Button2.Click
        ' Nothing is fetched until an episode has been selected.
        If srcNode Is Nothing Then Exit Sub
        ' Late-bound on the button caption; a caption matching no case leaves src as it was from
        ' the previous click.
        Select Case sender.Text
            Case "128K"
                src = srcNode(2).InnerXml
            Case "300K"
                src = srcNode(1).InnerXml
            Case "1000K"
                src = srcNode(0).InnerXml
        End Select
        If base.Contains("rtmp://") Then
            Fetch_RTMP()
        Else
            Fetch_HTTP()
        End If

    End Sub


    Private Sub Fetch_HTTP()
        Try
            ' Returns at once; only errors while starting, such as a malformed URL, are caught
            ' here, while transfer failures arrive in DownloadFileCompleted.
            InitiateDownload(base + src, name + ".flv")
        Catch ex As HttpListenerException
            MessageBox.Show("Error 1 accessing site. " + ex.Message)
        Catch ex As Exception
            MessageBox.Show("Error 2 accessing site. " + ex.Message)

        End Try
    End Sub

    Private Sub Fetch_RTMP()
        ' The values come from XML text, so "&amp;" is turned back into "&". Double quotes are
        ' stripped because each argument is wrapped in quotes below.
        base = base.Replace("&amp;", "&")
        src = src.Replace("&amp;", "&")
        ' Removes ".flv" wherever it occurs, e.g. "videos/ep1.flv" becomes "videos/ep1".
        src = src.Replace(".flv", "")
        base = base.Replace(Chr(34), "")
        src = src.Replace(Chr(34), "")
        name = name.Replace(Chr(34), "")

        Dim args
        If base.Contains("ondemand?auth") Then
            args = " -r " + Chr(34) + base + Chr(34)
            args += " -y " + Chr(34) + src + Chr(34)
        Else
            args = " -r " + Chr(34) + base
            args += src + Chr(34)
        End If
        args += " -o " + Chr(34) + name + ".flv" + Chr(34)
        args += " -s " + Chr(34) + "http://player.daltetec.com.au/web/flash/standalone_video_player_application.swf" + Chr(34)
        ' Saves only the argument string, without the executable name.
        SaveFILE(args, "CMDLINE.BAT")
        Dim myProcess As Process
        myProcess = New Process()
        myProcess.StartInfo.FileName = rtmpdump
        myProcess.StartInfo.Arguments = args
        myProcess.Start()
        ' Blocks the UI thread until the tool exits; any exit code above zero shows the message.
        myProcess.WaitForExit()
        If myProcess.ExitCode > 0 Then
            MsgBox("Your download has stopped part way through" + vbCrLf + "with an ExitCode of " & myProcess.ExitCode & vbCrLf + vbCrLf + "Press Fetch again to resume download.")
        End If
        myProcess.Dispose()

    End Sub

    ''' <summary>
    ''' Bubble sort on title text, case-insensitive through UCase; each swap exchanges the text of
    ''' all eight lists at the same index, changing node contents rather than node order. With zero
    ''' or one title the outer loop never runs.
    ''' </summary>
    Private Sub Sort_Name()
        For j = tNode.Count - 2 To 0 Step -1
            For i = 0 To j
                If UCase(tNode(i).InnerXml) > UCase(tNode(i + 1).InnerXml) Then
                    Dim temp As String = tNode(i + 1).InnerXml
                    tNode(i + 1).InnerXml = tNode(i).InnerXml
                    tNode(i).InnerXml = temp
                    System.Diagnostics.Debug.WriteLine("[" & temp & "]")

                    temp = dNode(i + 1).InnerXml
                    dNode(i + 1).InnerXml = dNode(i).InnerXml
                    dNode(i).InnerXml = temp

                    temp = pNode(i + 1).InnerXml
                    pNode(i + 1).InnerXml = pNode(i).InnerXml
                    pNode(i).InnerXml = temp

                    temp = lNode(i + 1).InnerXml
                    lNode(i + 1).InnerXml = lNode(i).InnerXml
                    lNode(i).InnerXml = temp

                    temp = eNode(i + 1).InnerXml
                    eNode(i + 1).InnerXml = eNode(i).InnerXml
                    eNode(i).InnerXml = temp

                    temp = sNode(i + 1).InnerXml
                    sNode(i + 1).InnerXml = sNode(i).InnerXml
                    sNode(i).InnerXml = temp

                    temp = vNode(i + 1).InnerXml
                    vNode(i + 1).InnerXml = vNode(i).InnerXml
                    vNode(i).InnerXml = temp

                    temp = iNode(i + 1).InnerXml
                    iNode(i + 1).InnerXml = iNode(i).InnerXml
                    iNode(i).InnerXml = temp

                End If
            Next
        Next
        Clear_Box()
    End Sub

    ''' <summary>
    ''' Same bubble sort keyed on the date text; the comparison is lexical, so "9 June" would sort
    ''' after "10 June".
    ''' </summary>
    Private Sub Sort_Date()
        For j = eNode.Count - 2 To 0 Step -1
            For i = 0 To j
                If UCase(eNode(i).InnerXml) > UCase(eNode(i + 1).InnerXml) Then
                    Dim temp As String = tNode(i + 1).InnerXml
                    tNode(i + 1).InnerXml = tNode(i).InnerXml
                    tNode(i).InnerXml = temp
                    System.Diagnostics.Debug.WriteLine("[" & temp & "]")

                    temp = dNode(i + 1).InnerXml
                    dNode(i + 1).InnerXml = dNode(i).InnerXml
                    dNode(i).InnerXml = temp

                    temp = pNode(i + 1).InnerXml
                    pNode(i + 1).InnerXml = pNode(i).InnerXml
                    pNode(i).InnerXml = temp

                    temp = lNode(i + 1).InnerXml
                    lNode(i + 1).InnerXml = lNode(i).InnerXml
                    lNode(i).InnerXml = temp

                    temp = eNode(i + 1).InnerXml
                    eNode(i + 1).InnerXml = eNode(i).InnerXml
                    eNode(i).InnerXml = temp

                    temp = sNode(i + 1).InnerXml
                    sNode(i + 1).InnerXml = sNode(i).InnerXml
                    sNode(i).InnerXml = temp

                    temp = vNode(i + 1).InnerXml
                    vNode(i + 1).InnerXml = vNode(i).InnerXml
                    vNode(i).InnerXml = temp

                    temp = iNode(i + 1).InnerXml
                    iNode(i + 1).InnerXml = iNode(i).InnerXml
                    iNode(i).InnerXml = temp

                End If
            Next
        Next
        Clear_Box()
    End Sub


    ''' <summary>
    ''' The result is minutes:seconds. For example, 1530000 ms is 25.5 minutes, shown as "25:30".
    ''' </summary>
    Private Function HMS(ByVal mSec) As String
        ' Int truncates and seconds pad to two digits, e.g. 65000 gives "1:05"; minutes are never
        ' carried into hours.
        Dim minutes = Int(mSec / 1000 / 60).ToString
        Dim seconds = Int(mSec / 1000 Mod 60).ToString.PadLeft(2, "0")
        Return vbCrLf + "Duration: " + minutes + ":" + seconds
    End Function

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Default processing runs first; id 1000 opens Explorer on the working directory, where
        ' the relative-path files are written.
        MyBase.WndProc(m)
        If m.Msg = WM_SYSCOMMAND Then
            Select Case m.WParam.ToInt32()
                Case 1000
                    System.Diagnostics.Process.Start("explorer.exe", ".")
            End Select
        End If
    End Sub

    Private Function SaveFILE(ByVal contents As String, ByVal FullPath As String) As Boolean

        ' True only if the write succeeded; no caller reads the result.
        SaveFILE = False
        Try
            File.WriteAllText(FullPath, contents)
            SaveFILE = True
        Catch
        End Try

    End Function
    Private Sub InitiateDownload(ByVal remoteUrl As String, ByVal localFilePath As String)

        DownloadProgressBar.Value = 0
        If fileDownloader Is Nothing Then
            fileDownloader = New WebClient
        End If

        ' A second fetch while a download is running makes the busy WebClient throw. Fetch_HTTP
        ' shows that in a message box.
        fileDownloader.DownloadFileAsync(New Uri(remoteUrl), localFilePath)

    End Sub
    Private Sub fileDownloader_DownloadProgressChanged(ByVal sender As System.Object, ByVal e As System.Net.DownloadProgressChangedEventArgs) Handles fileDownloader.DownloadProgressChanged
        ' Scales the percentage to the bar's range, e.g. Maximum 200 and 40 percent give 80.
        DownloadProgressBar.Value = DownloadProgressBar.Maximum * e.ProgressPercentage / 100
    End Sub
    Private Sub fileDownloader_DownloadFileCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles fileDownloader.DownloadFileCompleted
        ' Resets the bar whether the transfer succeeded or failed.
        DownloadProgressBar.Value = 0
        If e.Error IsNot Nothing Then
            MsgBox("Your download has stopped part way through" + vbCrLf + e.Error.Message)
        End If
    End Sub
    Private Sub Form1_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        If fileDownloader IsNot Nothing Then
            fileDownloader.Dispose()
        End If
    End Sub
    Private Sub Button6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button6.Click
        Sort_Name()
    End Sub
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button5.Click
        Sort_Date()
    End Sub

    Private Sub Clear_Box()
        System.Diagnostics.Debug.WriteLine("")
        ' Clearing raises SelectedIndexChanged with index -1, which the handler ignores; titles
        ' are re-added in current node order so list and node indexes match.
        ListBox3.Items.Clear()
        TextBox1.Text = ""
        PictureBox1.Image = Nothing
        Me.Refresh()
        For Each item In tNode
            ListBox3.Items.Add(item.InnerText)
            Me.Refresh()
        Next
    End Sub

    Private Function LocalFileName(ByVal title As String) As String
        ' Each invalid character becomes "-", e.g. "News 5/6" becomes "News 5-6".
        For Each c As Char In Path.GetInvalidFileNameChars()
            title = title.Replace(c, "-"c)
        Next
        Return title
    End Function

    Private Function Exists(ByVal MyFilePath As String) As Boolean
        ' A relative path resolves against the current working directory.
        Dim myFile As New FileInfo(MyFilePath)
        Return myFile.Exists

    End Function

End Class
