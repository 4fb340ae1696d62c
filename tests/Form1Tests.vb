''' <summary>
''' Each test starts zenbeRex through ProgramRun on a shared UI thread and drives Form1's list,
''' buttons and text box with Run and Read, which marshal onto that thread through Invoke. It then
''' checks what the program shows and the files it leaves in the working folder. Files are deleted
''' first so a pass proves this run wrote them. Checks placed after End Using run only once Dispose
''' has closed the form and the application loop has returned. Two tests use xdotool to press Return
''' on message boxes, and one runs the executable as its own process under mono.
''' </summary>
Public Class Form1Tests

    <Fact>
    Public Sub StartListsTitlesSortedByName()
        File.Delete("Channel_94.XML")
        Using program As New ProgramRun()
            Assert.Equal("zenbeRex 20100625", program.Read(Function() program.Form.Text))
            ' The list shows "News- Morning Edition" while the channel file keeps "News: Morning
            ' Edition", so the colon is replaced only for display.
            Assert.Equal({"AC/DC Live at the Hall", "Birds of the Bay", "Cooking Pasta", "News- Morning Edition"}, program.Titles())
        End Using
        Assert.Contains("<title>News: Morning Edition</title>", File.ReadAllText("Channel_94.XML"))
    End Sub

    <Fact>
    Public Sub SelectingAnEpisodeShowsItsDescriptionDurationAndThumbnail()
        File.Delete("103.XML")
        Using program As New ProgramRun()
            program.SelectEpisode("Cooking Pasta")
            ' Channel, date and description are joined on the first line, and the duration follows
            ' after a vbCrLf.
            Assert.Equal("Channel 94, 2010-05-10 - Episode 103 in full." & vbCrLf & "Duration: 1:35", program.Read(Function() program.Form.TextBox1.Text))
            Assert.Equal(40, program.Read(Function() program.Form.PictureBox1.Image.Width))
            ' A cleared selection, as when a sort empties the list, is reported as index -1.
            program.Run(Sub() program.Form.ListBox3.ClearSelected())
            ' The text still starts with channel and date after the selection is cleared, so index
            ' -1 is handled without an error.
            Assert.StartsWith("Channel 94, 2010-05-10", program.Read(Function() program.Form.TextBox1.Text))
        End Using
        Assert.Contains("<meta base=""rtmp://127.0.0.1/vod/"" />", File.ReadAllText("103.XML"))
    End Sub

    <Fact>
    Public Sub FetchOverHttpDownloadsTheChosenBitrateAndResetsTheBar()
        File.Delete("News- Morning Edition.flv")
        Using program As New ProgramRun()
            program.Run(Sub() program.Form.Button3.PerformClick())
            ' A click with no episode selected must not create any download file.
            Assert.False(File.Exists("News- Morning Edition.flv"))
            program.SelectEpisode("News- Morning Edition")
            program.Run(Sub() program.Form.Button3.PerformClick())
            ' WaitFor polls every 100 ms for up to 30 s, and it waits for the full length of 20868
            ' bytes, not just for the file to exist.
            ProgramRun.WaitFor(Function() File.Exists("News- Morning Edition.flv") AndAlso New FileInfo("News- Morning Edition.flv").Length = 20868)
            ProgramRun.WaitFor(Function() program.Read(Function() program.Form.DownloadProgressBar.Value) = 0)
        End Using
        Assert.Contains("101_300", File.ReadAllText("News- Morning Edition.flv"))
    End Sub

    <Fact>
    Public Sub FetchOverRtmpGetsTheFileThroughRtmpdumpInBothArgumentForms()
        ' The slash in "AC/DC" becomes a hyphen in the output file name.
        File.Delete("AC-DC Live at the Hall.flv")
        File.Delete("Cooking Pasta.flv")
        Using program As New ProgramRun()
            program.SelectEpisode("AC/DC Live at the Hall")
            program.Run(Sub() program.Form.Button4.PerformClick())
            Assert.StartsWith(" -r ""rtmp://127.0.0.1/ondemand?auth=daltetec&aifp=v001"" -y ""102_1000"" -o ""AC-DC Live at the Hall.flv""", File.ReadAllText("CMDLINE.BAT"))
            program.SelectEpisode("Cooking Pasta")
            program.Run(Sub() program.Form.Button2.PerformClick())
            Assert.StartsWith(" -r ""rtmp://127.0.0.1/vod/103_128"" -o ""Cooking Pasta.flv""", File.ReadAllText("CMDLINE.BAT"))
        End Using
        Assert.Contains("102_1000", File.ReadAllText("AC-DC Live at the Hall.flv"))
        Assert.Contains("103_128", File.ReadAllText("Cooking Pasta.flv"))
    End Sub

    <Fact>
    Public Sub SortByNameKeepsEachRowsEpisode()
        Using program As New ProgramRun()
            ' The list is sorted by date first, so the name sort has to reorder it rather than
            ' leave it unchanged.
            program.Run(Sub() program.Form.Button5.PerformClick())
            program.Run(Sub() program.Form.Button6.PerformClick())
            Assert.Equal({"AC/DC Live at the Hall", "Birds of the Bay", "Cooking Pasta", "News- Morning Edition"}, program.Titles())
            program.SelectEpisode("Birds of the Bay")
            ' Episode 104 appearing for this title shows that each row's data moved with its title
            ' during the sort.
            Assert.StartsWith("Channel 94, 2010-06-15 - Episode 104", program.Read(Function() program.Form.TextBox1.Text))
        End Using
    End Sub

    <Fact>
    Public Sub SortByDateKeepsEachRowsEpisode()
        Using program As New ProgramRun()
            program.Run(Sub() program.Form.Button5.PerformClick())
            Assert.Equal({"Cooking Pasta", "News- Morning Edition", "Birds of the Bay", "AC/DC Live at the Hall"}, program.Titles())
            program.SelectEpisode("AC/DC Live at the Hall")
            Assert.StartsWith("Channel 94, 2010-06-24 - Episode 102", program.Read(Function() program.Form.TextBox1.Text))
        End Using
    End Sub

    <Fact>
    Public Sub OpenFileLocationRunsExplorerOnTheWorkingFolder()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        ' The script writes its working folder and arguments to seen.tmp and then renames it, so
        ' WaitFor never reads a half-written file.
        File.WriteAllText(Path.Combine(folder, "explorer.exe"), "#!/bin/sh" & vbLf & "echo ""$(pwd) $*"" > seen.tmp && mv seen.tmp seen" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(folder, "explorer.exe") & """").WaitForExit()
        Dim testFolder = Environment.CurrentDirectory
        Using program As New ProgramRun()
            ' The current directory changes only after the start, so only the command below runs
            ' in the temp folder.
            Environment.CurrentDirectory = folder
            Try
                ' WndProc is not public, so it is invoked by reflection with a WM_SYSCOMMAND
                ' message carrying 1000 in wParam.
                program.Run(Sub() GetType(zenbeRex.Form1).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(program.Form, New Object() {Message.Create(program.Form.Handle, zenbeRex.Form1.WM_SYSCOMMAND, New IntPtr(1000), IntPtr.Zero)}))
                ProgramRun.WaitFor(Function() File.Exists(Path.Combine(folder, "seen")))
            Finally
                ' Restoring the directory in Finally keeps later tests writing where they expect,
                ' even if this one fails.
                Environment.CurrentDirectory = testFolder
            End Try
        End Using
        ' The script ran in the temp folder with "." as its only argument.
        Assert.Equal(folder & " ." & vbLf, File.ReadAllText(Path.Combine(folder, "seen")))
    End Sub

    <Fact>
    Public Sub RtmpdumpExitingNonZeroSaysTheDownloadStopped()
        Using program As New ProgramRun()
            program.SelectEpisode("Birds of the Bay")
            ' BeginInvoke is used instead of Run because the click opens a modal box, and Invoke
            ' would block until the box closed.
            program.Form.BeginInvoke(New MethodInvoker(Sub() program.Form.Button4.PerformClick()))
            ProgramRun.WaitFor(Function() Application.OpenForms.Count > 1)
            ' Mono's message box form keeps its text in this field.
            Dim box = Application.OpenForms(1)
            Assert.StartsWith("Your download has stopped part way through" & vbCrLf & "with an ExitCode of 1",
                              box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
            ' Return dismisses the box, and the open form count then drops back to just Form1.
            Process.Start("xdotool", "key Return").WaitForExit()
            ProgramRun.WaitFor(Function() Application.OpenForms.Count = 1)
        End Using
    End Sub

    <Fact>
    Public Sub StartWithoutRtmpdumpSaysSoAndExits()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim program = Process.Start(New ProcessStartInfo("mono", """" & Path.GetFullPath("zenbeRex.exe") & """") With {.WorkingDirectory = folder, .UseShellExecute = False})
        ' The channel file appearing shows the program got through its start in the empty folder.
        ProgramRun.WaitFor(Function() File.Exists(Path.Combine(folder, "Channel_94.XML")))
        Assert.False(program.WaitForExit(2000), "zenbeRex ended before its message was answered")
        ' Return is sent again and again until the process ends, because one key press may arrive
        ' before the box is shown.
        ProgramRun.WaitFor(Function()
                               Process.Start("xdotool", "key Return").WaitForExit()
                               Return program.WaitForExit(500)
                           End Function)
        Assert.Equal(0, program.ExitCode)
    End Sub

End Class
