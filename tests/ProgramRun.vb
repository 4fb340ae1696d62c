''' <summary>
''' Runs zenbeRex in the test process as its own Sub Main does, on a UI thread: My.Application
''' creates Form1 and shows it, and the form is handed over once the start has finished.
''' </summary>
Public Class ProgramRun
    Implements IDisposable
    Public Form As zenbeRex.Form1
    ' Mono's WinForms posts async callbacks to the first UI thread of the process, so every run
    ' shares one UI thread.
    Private Shared ReadOnly startRequest As New AutoResetEvent(False)
    Private Shared ReadOnly started As New AutoResetEvent(False)
    Private Shared ReadOnly stopped As New AutoResetEvent(False)
    Private Shared current As ProgramRun
    Private Shared uiThread As Thread

    Public Sub New()
        current = Me
        If uiThread Is Nothing Then
            uiThread = New Thread(Sub()
                                      AddHandler Application.Idle, Sub()
                                                                       current.Form = zenbeRex.My.MyProject.Forms.Form1
                                                                       started.Set()
                                                                   End Sub
                                      Do
                                          startRequest.WaitOne()
                                          zenbeRex.My.MyProject.Application.Run(New String() {})
                                          stopped.Set()
                                      Loop
                                  End Sub)
            uiThread.SetApartmentState(ApartmentState.STA)
            uiThread.IsBackground = True
            uiThread.Start()
        End If
        startRequest.Set()
        Assert.True(started.WaitOne(60000), "Form1 did not finish starting")
    End Sub

    Public Sub Run(ByVal action As Action)
        Form.Invoke(action)
    End Sub

    Public Function Read(Of T)(ByVal getter As Func(Of T)) As T
        Return Form.Invoke(getter)
    End Function

    Public Sub SelectEpisode(ByVal title As String)
        Run(Sub() Form.ListBox3.SelectedIndex = Form.ListBox3.Items.IndexOf(title))
    End Sub

    Public Function Titles() As String()
        Return Read(Function() Form.ListBox3.Items.Cast(Of String).ToArray())
    End Function

    Public Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim clock = Stopwatch.StartNew()
        Do Until condition()
            Assert.True(clock.Elapsed.TotalSeconds < 30, "timed out")
            Thread.Sleep(100)
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Run(Sub() Form.Close())
        stopped.WaitOne()
        started.Reset()
    End Sub
End Class
