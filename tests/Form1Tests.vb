''' <summary>
''' Drives Form1 through the real Program.Main message loop. A 20 ms WinForms timer does two jobs:
''' it hands the shown window to a test's job, and it answers modal dialogs. Each message box's text
''' is recorded and the box is closed with answer; each file dialog is filled with fileToOpen and
''' accepted. Each instance works in its own temp folder, where MakeClip writes AVI files and Serve
''' writes the update XML and starts UpdateServer.exe under mono, which the program reaches through
''' http_proxy. An exception in the job is captured and rethrown once Main returns, and Dispose
''' stops the server and deletes the folder.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ' The modal dialogs of a run: each message box's text lands in messages and the box is closed
    ' with answer; a file dialog opens fileToOpen.
    Private ReadOnly messages As New List(Of String)
    ''' <summary>
    ''' Tests set this to Yes or No before a click that raises a question, to choose which branch
    ''' the program takes.
    ''' </summary>
    Private answer As DialogResult = DialogResult.OK
    ''' <summary>
    ''' Read by AnswerDialogs on a later tick, so it must be set before the click that opens the
    ''' file dialog.
    ''' </summary>
    Private fileToOpen As String
    ''' <summary>
    ''' The random name gives each test instance a separate folder, which Dispose deletes with all
    ''' its contents.
    ''' </summary>
    Private ReadOnly folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName

    ' The update server's stand-in, serving folder on the port that http_proxy names.
    Private Const UpdatePort As Integer = 8765
    ''' <summary>
    ''' Stays Nothing until the first Serve, so a test that never calls Serve has nothing listening
    ''' on UpdatePort.
    ''' </summary>
    Private server As Process

    Shared Sub New()
        ' Runs once, before any instance exists, so every update check in the process sends its
        ' request to the local port.
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & UpdatePort)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' WaitForExit makes sure the server process has ended before the folder it serves is
        ' deleted.
        If server IsNot Nothing Then server.Kill() : server.WaitForExit()
        IO.Directory.Delete(folder, True)
    End Sub

    ' Starts the program as Sub Main does, hands its window to the job once it is shown, then
    ' closes it. The first tick comes while Form1_Load shows the start's message.
    Private Sub RunProgram(ByVal job As Action(Of Form1))
        ' ExceptionDispatchInfo keeps the job's original stack trace when the exception is
        ' rethrown after the loop has ended.
        Dim failure As ExceptionDispatchInfo = Nothing
        Dim form As Form1 = Nothing
        ' A WinForms timer ticks on the UI thread, and it also ticks inside the nested loops of
        ' modal dialogs. That is what lets it close boxes opened by clicks made in the job.
        Using dialogs As New Timer With {.Interval = 20}
            AddHandler dialogs.Tick, Sub()
                                         If form Is Nothing Then
                                             ' On the first tick Load is still running, so the
                                             ' handler is attached before Shown fires. Single
                                             ' fails if no Form1 is open, or if more than one is.
                                             form = Application.OpenForms.OfType(Of Form1)().Single()
                                             AddHandler form.Shown, Sub()
                                                                        Try
                                                                            ' The job runs on the UI thread. Each PerformClick
                                                                            ' that opens a dialog blocks in that dialog's loop
                                                                            ' until a tick answers it.
                                                                            job(form)
                                                                        Catch ex As Exception
                                                                            failure = ExceptionDispatchInfo.Capture(ex)
                                                                        End Try
                                                                        ' Runs even after a failure, because closing the
                                                                        ' main form is what makes Application.Run, and so
                                                                        ' Main, return.
                                                                        form.Close()
                                                                    End Sub
                                         End If
                                         ' Runs on every tick, including the first, which closes
                                         ' the message shown during Load.
                                         AnswerDialogs()
                                     End Sub
            dialogs.Start()
            Program.Main()
        End Using
        ' Rethrown here, after the window has closed, so the failure reaches the test.
        If failure IsNot Nothing Then failure.Throw()
    End Sub

    Private Sub AnswerDialogs()
        ' ToList takes a copy, because a closed dialog leaves OpenForms while the loop is still
        ' running.
        For Each dialog In Application.OpenForms.Cast(Of Form)().ToList()
            If dialog.GetType().Name = "MessageBoxForm" Then
                ' The box's text is read through reflection from a non-public instance field of
                ' its form.
                messages.Add(dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(dialog))
                ' Setting DialogResult on a modal form closes it, and that value becomes the box's
                ' answer.
                dialog.DialogResult = answer
            ElseIf dialog.GetType().Name = "DialogForm" Then
                ' The only combo box of DropDown style is the one that accepts typed text, so the
                ' path goes there before the accept button opens it.
                dialog.Controls.OfType(Of ComboBox)().Single(Function(box) box.DropDownStyle = ComboBoxStyle.DropDown).Text = fileToOpen
                dialog.AcceptButton.PerformClick()
            End If
        Next
    End Sub

    ' Chooses the file in the dialog of a menu item.
    Private Sub Choose(ByVal item As ToolStripMenuItem, ByVal file As String)
        fileToOpen = file
        item.PerformClick()
    End Sub

    ' An AVI file whose main header gives the length: frames of 0.1 s each.
    Private Function MakeClip(ByVal name As String, ByVal frames As Integer) As String
        ' BinaryWriter writes each Integer as four little-endian bytes, so the 100000 lands at
        ' byte 32 and frames at byte 48, where the player's URL setter reads them. The file is 88
        ' bytes long: the RIFF size is 88−8=80, the LIST size counts from byte 20 (68), and avih
        ' counts from byte 32 (56).
        Dim path = IO.Path.Combine(folder, name)
        Using writer As New IO.BinaryWriter(IO.File.Create(path))
            writer.Write(Text.Encoding.ASCII.GetBytes("RIFF"))
            writer.Write(80)
            writer.Write(Text.Encoding.ASCII.GetBytes("AVI LIST"))
            writer.Write(68)
            writer.Write(Text.Encoding.ASCII.GetBytes("hdrlavih"))
            writer.Write(56)
            ' 100000 microseconds per frame makes each frame 0.1 s, so 50 frames give 5 s and 2
            ' frames give 0.2 s.
            writer.Write(100000)
            writer.Write(New Byte(11) {})
            writer.Write(frames)
            writer.Write(New Byte(35) {})
        End Using
        Return path
    End Function

    ' Serves the update file with version and link, starting the server once it is written.
    Private Sub Serve(ByVal version As String, ByVal link As String)
        IO.Directory.CreateDirectory(IO.Path.Combine(folder, "softversion"))
        ' The server maps the URL path onto folder and reads the file again on each request. A
        ' later Serve therefore only has to rewrite this file for the running server to pick up
        ' the new version and link.
        IO.File.WriteAllText(IO.Path.Combine(folder, "softversion", "SSA_Maker.xml"), "<update><version>" & version & "</version><notes/><download>" & link & "</download></update>")
        If server Is Nothing Then
            Dim exe = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "UpdateServer.exe")
            ' The exe path and the folder are quoted so that paths containing spaces reach the
            ' server as single arguments.
            server = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1} ""{2}""", exe, UpdatePort, folder)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            ' The server prints its first line only after listener.Start, so once this returns the
            ' port accepts connections.
            server.StandardOutput.ReadLine()
        End If
    End Sub

    ' Lets the message loop run for a while, as the player's clock goes on.
    Private Shared Sub Wait(ByVal seconds As Double)
        Dim clock = Stopwatch.StartNew()
        While clock.Elapsed.TotalSeconds < seconds
            ' The job holds the UI thread, so DoEvents is what lets the player's ticker run. The
            ' Sleep keeps the loop from spinning.
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    <Fact>
    Public Sub StartShowsTheWindowAndTheBrowserStepsError()
        RunProgram(Sub(form)
                       Assert.True(form.Visible)
                       Assert.Equal("", form.Label8.Text)
                       Assert.Equal("打开视频(&O)", form.MainMenuStrip.Items(0).Text)
                   End Sub)
        ' Index 0 is the first box of the run, the one answered during Load.
        Assert.Equal("Cannot find the specified file", messages(0))
    End Sub

    <Fact>
    Public Sub OpenVideoPlaysItAndShowsItsScriptCreatedWhenMissing()
        ' 50 frames of 0.1 s, a 5 s clip.
        Dim clip = MakeClip("clip.avi", 50)
        Dim script = IO.Path.Combine(folder, "clip.ssa")
        Dim otherScript = IO.Path.Combine(folder, "other.ssa")
        RunProgram(Sub(form)
                       Choose(form.Mopen, clip)
                       Assert.Equal(WMPLib.WMPPlayState.wmppsPlaying, form.WMP.playState)
                       Assert.StartsWith("[Script Info]" & vbCrLf, form.TextBox3.Text)
                       Assert.EndsWith("Format: Marked,Start,End,Style,Name,MarginL,MarginR,MarginV,Effect,Text" & vbCrLf, form.TextBox3.Text)
                       Assert.Equal(form.TextBox3.Text, IO.File.ReadAllText(script))
                       IO.File.WriteAllText(script, "saved")
                       ' clip.ssa now exists, so opening again reads it rather than writing a
                       ' fresh header.
                       Choose(form.Mopen, clip)
                       Assert.Equal("saved", form.TextBox3.Text)
                       IO.File.WriteAllText(otherScript, "other")
                       ' FileShare.None stops the program from opening other.ssa. The message that
                       ' follows names that file, and Msave then finds no video chosen.
                       Using IO.File.Open(otherScript, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
                           Choose(form.Mopen, MakeClip("other.avi", 50))
                       End Using
                       Assert.Contains("other.ssa", messages.Last())
                       form.Msave.PerformClick()
                       Assert.Equal("请先浏览视频文件", messages.Last())
                   End Sub)
        Assert.Equal("other", IO.File.ReadAllText(otherScript))
    End Sub

    <Fact>
    Public Sub TheScriptIsNamedAfterTheVideoLessItsLastExtension()
        RunProgram(Sub(form)
                       Choose(form.Mopen, MakeClip("take.avi.avi", 50))
                       ' Only the last extension is replaced, so the ".avi" inside "a.avi-b.avi"
                       ' stays in the script's name.
                       Choose(form.Mopen, MakeClip("a.avi-b.avi", 50))
                   End Sub)
        Assert.True(IO.File.Exists(IO.Path.Combine(folder, "take.avi.ssa")))
        Assert.True(IO.File.Exists(IO.Path.Combine(folder, "a.avi-b.ssa")))
    End Sub

    <Fact>
    Public Sub ImportTxtFillsTheListWithItsCrlfLines()
        Dim lyrics = IO.Path.Combine(folder, "lyrics.txt")
        ' Only the CRLF splits, so the bare LF stays inside the second item. The "old" item added
        ' below must be gone afterwards.
        IO.File.WriteAllText(lyrics, "第一句" & vbCrLf & "second" & vbLf & "still second", Text.Encoding.UTF8)
        RunProgram(Sub(form)
                       form.ListBox1.Items.Add("old")
                       Choose(form.Minputtxt, lyrics)
                       Assert.Equal({"第一句", "second" & vbLf & "still second"}, form.ListBox1.Items.Cast(Of String)())
                   End Sub)
    End Sub

    <Fact>
    Public Sub StartAndEndTimeTakeThePlayersPositionInMilliseconds()
        RunProgram(Sub(form)
                       Choose(form.Mopen, MakeClip("clip.avi", 50))
                       ' After 0.3 s of play the start is at least 300 ms. The 5000 upper bounds
                       ' match the clip's 5 s length.
                       Wait(0.3)
                       form.Mstart.PerformClick()
                       Wait(0.2)
                       form.Mend.PerformClick()
                       Dim start = Integer.Parse(form.TextBox4.Text)
                       Assert.InRange(start, 300, 5000)
                       Assert.InRange(Integer.Parse(form.TextBox5.Text) - start, 200, 5000)
                   End Sub)
    End Sub

    <Fact>
    Public Sub InsertLyricAppendsADialogueLineOnceBothTimesAreSet()
        RunProgram(Sub(form)
                       form.ListBox1.Items.Add(" 歌词 ")
                       form.ListBox1.SelectedIndex = 0
                       form.TextBox3.Text = "[Events]" & vbCrLf
                       form.TextBox4.Text = "1000"
                       form.Minputsub.PerformClick()
                       Assert.Equal("请先设置开始结束时间", messages.Last())
                       form.TextBox5.Text = "3500"
                       form.Minputsub.PerformClick()
                       ' The text is trimmed to "歌词", and 1000 ms and 3500 ms become 00:00:01.00
                       ' and 00:00:03.50. Both time boxes are cleared after the insert.
                       Assert.Equal("[Events]" & vbCrLf & "Dialogue: Marked=0,00:00:01.00,00:00:03.50,*Default,NTP,0000,0000,0000,,歌词" & vbCrLf, form.TextBox3.Text)
                       Assert.Equal("", form.TextBox4.Text & form.TextBox5.Text)
                   End Sub)
    End Sub

    <Fact>
    Public Sub KaraokeModeGivesTheLengthInCentiseconds()
        RunProgram(Sub(form)
                       form.CheckBox1.Checked = True
                       form.TextBox4.Text = "1000"
                       form.TextBox5.Text = "3500"
                       form.Minputsub.PerformClick()
                       ' 3500 − 1000 = 2500 ms, which is 250 centiseconds.
                       Assert.EndsWith(",,{\K250}" & vbCrLf, form.TextBox3.Text)
                       form.TextBox4.Text = "1005"
                       form.TextBox5.Text = "3532"
                       form.Minputsub.PerformClick()
                       ' The times are truncated (1005 gives .00, 3532 gives .53), but the length
                       ' 2527 ms gives \K253, not 252.
                       Assert.EndsWith(",00:00:01.00,00:00:03.53,*Default,NTP,0000,0000,0000,,{\K253}" & vbCrLf, form.TextBox3.Text)
                   End Sub)
    End Sub

    <Fact>
    Public Sub SaveWritesTheScriptBesideTheVideoInUtf8()
        Dim script = IO.Path.Combine(folder, "clip.ssa")
        RunProgram(Sub(form)
                       form.Msave.PerformClick()
                       Assert.Equal("请先浏览视频文件", messages.Last())
                       Assert.Equal("", form.Label8.Text)
                       Choose(form.Mopen, MakeClip("clip.avi", 50))
                       form.Label8.Text = ""
                       form.TextBox3.Text = "字幕"
                       form.Msave.PerformClick()
                       Assert.Equal("(保存成功)", form.Label8.Text)
                       ' The expected bytes include the UTF-8 preamble, so the file is written
                       ' with a BOM.
                       Assert.Equal(Text.Encoding.UTF8.GetPreamble().Concat(Text.Encoding.UTF8.GetBytes("字幕")), IO.File.ReadAllBytes(script))
                       Using IO.File.Open(script, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
                           form.Msave.PerformClick()
                       End Using
                       ' While the file is locked the save fails, and the label reports it.
                       Assert.Equal("(保存失败)", form.Label8.Text)
                   End Sub)
    End Sub

    <Fact>
    Public Sub AltSpacePausesAndResumesThePlayer()
        RunProgram(Sub(form)
                       Choose(form.Mopen, MakeClip("clip.avi", 50))
                       form.Mps.PerformClick()
                       Assert.Equal(WMPLib.WMPPlayState.wmppsPaused, form.WMP.playState)
                       form.Mps.PerformClick()
                       Assert.Equal(WMPLib.WMPPlayState.wmppsPlaying, form.WMP.playState)
                   End Sub)
    End Sub

    <Fact>
    Public Sub ThePlayerPlaysAgainWhenItStopsAtTheEnd()
        RunProgram(Sub(form)
                       Dim states As New List(Of Integer)
                       AddHandler form.WMP.PlayStateChange, Sub(sender, e) states.Add(e.newState)
                       ' A 0.2 s clip, so within the 0.5 s wait the ticker reaches the end and
                       ' raises Stopped. The handler is added before Choose so that no state
                       ' change is missed.
                       Choose(form.Mopen, MakeClip("clip.avi", 2))
                       Wait(0.5)
                       Assert.Contains(WMPLib.WMPPlayState.wmppsStopped, states)
                       ' The form answered the stop by playing again.
                       Assert.Equal(WMPLib.WMPPlayState.wmppsPlaying, form.WMP.playState)
                   End Sub)
    End Sub

    <Fact>
    Public Sub MSToTimeGivesHoursMinutesSecondsAndCentiseconds()
        ' Constructed without Application.Run, since these helpers need no message loop.
        Using form As New Form1
            ' 3723450 ms is 1 h 2 min 3 s 450 ms. Under de-DE the separator is still a dot, so the
            ' output does not depend on the culture.
            Assert.Equal("01:02:03.45", form.MSToTime(3723450))
            Assert.Equal("01:02:03.40", form.MSToTime(3723400))
            Assert.Equal("00:00:01.00", form.MSToTime(1000))
            Dim culture = Threading.Thread.CurrentThread.CurrentCulture
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Try
                Assert.Equal("01:02:03.45", form.MSToTime(3723450))
            Finally
                Threading.Thread.CurrentThread.CurrentCulture = culture
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub PaddingAddsAZeroToASingleDigit()
        Using form As New Form1
            ' AddOneZero pads in front ("9" gives "09"), while AddEndOneZero pads behind ("4"
            ' gives "40").
            Assert.Equal("09", form.AddOneZero("9"))
            Assert.Equal("10", form.AddOneZero("10"))
            Assert.Equal("40", form.AddEndOneZero("4"))
            Assert.Equal("45", form.AddEndOneZero("45"))
        End Using
    End Sub

    <Fact>
    Public Sub CheckForUpdatesSaysTheServedVersionIsTheLatest()
        ' Served before the run, so the server is already listening when the check is made.
        Serve("2.0", "http://www.subtitles.example/")
        RunProgram(Sub(form) form.Mupdate.PerformClick())
        Assert.Equal("已经是最新版本。无需更新。", messages.Last())
    End Sub

    <Fact>
    Public Sub AnotherVersionAsksAndOpensNothingOnNoNorALinkOfAnotherSchemeOnYes()
        Const question = "不是最新版本。是否访问网站下载最新版本？"
        RunProgram(Sub(form)
                       ' Only the first call starts the server; the second call just rewrites the
                       ' XML. Neither No nor a Yes with an ftp link may open anything.
                       Serve("2.1", "http://www.subtitles.example/")
                       answer = DialogResult.No
                       form.Mupdate.PerformClick()
                       Assert.Equal(question, messages.Last())
                       Serve("2.1", "ftp://www.subtitles.example/")
                       answer = DialogResult.Yes
                       form.Mupdate.PerformClick()
                       Assert.Equal(question, messages.Last())
                   End Sub)
    End Sub

    <Fact>
    Public Sub CheckForUpdatesWithoutTheServerAsksToCheckTheNetwork()
        ' No Serve was made for this instance, so nothing listens on the proxy port and the
        ' request fails.
        RunProgram(Sub(form) form.Mupdate.PerformClick())
        Assert.Equal("检查更新错误。请检查是否连接网络。", messages.Last())
    End Sub
End Class
