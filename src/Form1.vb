''' <summary>
''' Provides a form for timing subtitles against an AVI video and saving them as an SSA script next
''' to the video. Opening a video sets the shared filepath and filename fields and starts playback
''' in the embedded player. It then loads that video's .ssa file into TextBox3, creating the file
''' from a header template when it is absent. Lines imported from a text file fill ListBox1, and the
''' user marks start and end times from the player position. Each entry appends a Dialogue line
''' pairing those times with the selected list line, saving writes TextBox3 back to the same path,
''' and a separate menu action checks an online XML file for a newer version.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' filepath holds the full path of the opened video and filename its name without extension;
    ''' together they fix the script path as the video's folder plus filename plus .ssa. An empty
    ''' filepath means no script may be saved.
    ''' </summary>
    Dim filename As String = ""
    Dim filepath As String = ""
    Dim version As String = "2.0"

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label8.Text = ""
        Process.Start("http://www.subtitles.example/" & vbNullChar)
    End Sub

    Public Sub SaveSub()

        If filepath = "" Then
            MsgBox("请先浏览视频文件", , "www.subtitles.example/")
            Exit Sub
        End If

        Try

            ' Passing False overwrites rather than appends, so the whole script in TextBox3
            ' replaces the file's contents, encoded as UTF-8.
            My.Computer.FileSystem.WriteAllText(System.IO.Path.GetDirectoryName(filepath) & "\" & filename & ".ssa", TextBox3.Text, False, System.Text.Encoding.UTF8)

            Label8.Text = "(保存成功)"

        Catch ex As Exception
            ' A write failure is reported only through the label; no exception leaves this method.
            Label8.Text = "(保存失败)"
        End Try
    End Sub

    Public Sub ReadSub()

        Try

            ' When the video has no script yet, the template is built into TextBox3 first because
            ' SaveSub writes whatever the box holds; the read below then loads the file just
            ' written.
            If System.IO.File.Exists(System.IO.Path.GetDirectoryName(filepath) & "\" & filename & ".ssa") = False Then
                CreateSub()
                SaveSub()
            End If

            TextBox3.Text = My.Computer.FileSystem.ReadAllText(System.IO.Path.GetDirectoryName(filepath) & "\" & filename & ".ssa", System.Text.Encoding.UTF8)
        Catch ex As Exception
            ' The box still holds the previous script, so no save may write it into this video's
            ' file.
            filepath = ""
            MsgBox(ex.Message, , "www.subtitles.example/")
        End Try

    End Sub

    Public Sub CreateSub()

        ' Replaces the box's contents with an SSA v4 header: script info, one Default style and
        ' the Events format line, with no Dialogue lines yet; Minputsub appends those later in the
        ' same field order.
        TextBox3.Text = "[Script Info]" & vbCrLf
        TextBox3.Text = TextBox3.Text & "" & vbCrLf
        TextBox3.Text = TextBox3.Text & "Title:www.subtitles.example/" & vbCrLf
        TextBox3.Text = TextBox3.Text & "Original Script:" & vbCrLf
        TextBox3.Text = TextBox3.Text & "Original Translation:" & vbCrLf
        TextBox3.Text = TextBox3.Text & "Original Editing:www.author.example" & vbCrLf
        TextBox3.Text = TextBox3.Text & "Original Timing:www.author.example" & vbCrLf
        TextBox3.Text = TextBox3.Text & "Synch Point:" & vbCrLf
        TextBox3.Text = TextBox3.Text & "Script Updated By:" & vbCrLf
        TextBox3.Text = TextBox3.Text & "Update Details:" & vbCrLf
        TextBox3.Text = TextBox3.Text & "ScriptType: V4.00" & vbCrLf
        TextBox3.Text = TextBox3.Text & "Collisions: Normal" & vbCrLf
        TextBox3.Text = TextBox3.Text & "PlayResY:376" & vbCrLf
        TextBox3.Text = TextBox3.Text & "PlayResX:500" & vbCrLf
        TextBox3.Text = TextBox3.Text & "PlayDepth: 0" & vbCrLf
        TextBox3.Text = TextBox3.Text & "Timer: 100.0000" & vbCrLf
        TextBox3.Text = TextBox3.Text & "" & vbCrLf
        TextBox3.Text = TextBox3.Text & "[v4 Styles]" & vbCrLf
        TextBox3.Text = TextBox3.Text & "Format: Name,Fontname,Fontsize,PrimaryColour,SecondaryColour,TertiaryColour,BackColour,Bold,Italic,BorderStyle,Outline,Shadow,Alignment,MarginL,MarginR,MarginV,AlphaLevel,Encoding" & vbCrLf
        TextBox3.Text = TextBox3.Text & "Style: Default,宋体,24,16711680,255,65280,16777215,-1,0,1,1,0,2,30,30,10,50,134" & vbCrLf
        TextBox3.Text = TextBox3.Text & "" & vbCrLf
        TextBox3.Text = TextBox3.Text & "[Events]" & vbCrLf
        TextBox3.Text = TextBox3.Text & "Format: Marked,Start,End,Style,Name,MarginL,MarginR,MarginV,Effect,Text" & vbCrLf

    End Sub


    ''' <summary>
    ''' Formats a millisecond count as HH:MM:SS.CC, truncating to centiseconds. For example, 3723450
    ''' gives hh 1, mm 62 Mod 60 = 2 and ss 3723 Mod 60 = 3, and 3723.45 gives a fraction of 45, so
    ''' the result is 01:02:03.45.
    ''' </summary>
    Public Function MSToTime(ByVal ms As Integer) As String
        Dim hh As String
        Dim mm As String
        Dim ss As String
        Dim mi As String

        hh = Fix((ms / 1000) / (60 * 60)).ToString()
        mm = (Fix((ms / 1000) / 60) Mod 60).ToString()
        ss = (Fix((ms / 1000)) Mod 60).ToString()

        Try
            ' Takes the digits after the dot of the centisecond count divided by 100, with
            ' invariant culture fixing the dot. 1500 ms gives 1.5, so 5, which AddEndOneZero pads
            ' to 50; 2000 ms gives 2 with no dot, index 1 fails and the catch supplies 00.
            mi = Split((Fix(ms / 10) / 100).ToString(System.Globalization.CultureInfo.InvariantCulture), ".")(1)
        Catch ex As Exception
            mi = "00"
        End Try

        Return AddOneZero(hh) & ":" & AddOneZero(mm) & ":" & AddOneZero(ss) & "." & AddEndOneZero(mi)

    End Function


    Public Function AddOneZero(ByVal str As String) As String
        Dim myreturn As String = ""
        ' The string is compared as a number, so 5 becomes 05 while 12, or an hour count of 10 or
        ' more, is returned unchanged.
        If str < 10 Then
            myreturn = "0" & str
        Else
            myreturn = str
        End If
        Return myreturn
    End Function

    Public Function AddEndOneZero(ByVal str As String) As String
        Dim myreturn As String = ""
        ' A single fraction digit is padded on the right, since 5 here means 50 centiseconds.
        If Len(str) = 1 Then
            myreturn = str & "0"
        Else
            myreturn = str
        End If
        Return myreturn
    End Function


    Private Sub Mopen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mopen.Click
        Dim fd As New OpenFileDialog
        fd.Filter = "视频文件(*.avi)|*.avi"
        Dim i As DialogResult

        i = fd.ShowDialog()

        If i = Windows.Forms.DialogResult.OK Then

            If fd.FileName <> "" Then
                filepath = fd.FileName
                WMP.URL = fd.FileName
                WMP.Ctlcontrols.play()

                filename = System.IO.Path.GetFileNameWithoutExtension(filepath)

                ' The script is read or created only after filename is set, because ReadSub and
                ' SaveSub both build the script path from it.
                ReadSub()

            End If

        End If
        ' Focus returns to the player whether or not a file was chosen.
        WMP.Focus()
    End Sub


    Private Sub Minputtxt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Minputtxt.Click
        Dim fd As New OpenFileDialog
        fd.Filter = "文本文档(*.txt)|*.txt"
        Dim i As DialogResult

        i = fd.ShowDialog()

        If i = Windows.Forms.DialogResult.OK Then
            Dim allstring As String
            allstring = My.Computer.FileSystem.ReadAllText(fd.FileName, System.Text.Encoding.UTF8)
            ' Splitting only on CRLF makes each line, blank ones included, one list item; the
            ' previous list is replaced.
            Dim s() = Split(allstring, vbCrLf)
            If s.Length >= 1 Then
                ListBox1.Items.Clear()
                For index = 0 To s.Length - 1
                    ListBox1.Items.Add(s(index))
                Next
            End If

        End If
    End Sub

    Private Sub Minputsub_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Minputsub.Click

        If TextBox4.Text <> "" And TextBox5.Text <> "" Then
            ' The millisecond text in both fields becomes SSA timestamps; the fields after them
            ' name the Default style and zero margins, in the order of the Events format line
            ' written by CreateSub.
            TextBox3.Text = TextBox3.Text & "Dialogue: Marked=0," & MSToTime(TextBox4.Text) & "," & MSToTime(TextBox5.Text) & ",*Default,NTP,0000,0000,0000,,"
            If CheckBox1.Checked = True Then
                ' The karaoke length is the line's length in the centiseconds that MSToTime writes: a
                ' start of 1000 ms and an end of 3500 ms give {\K250}.
                TextBox3.Text = TextBox3.Text & "{\K" & (Fix(TextBox5.Text / 10) - Fix(TextBox4.Text / 10)).ToString & "}"
            End If

            TextBox3.Text = TextBox3.Text & Trim(ListBox1.SelectedItem) & vbCrLf
            ' Clearing both marks forces fresh start and end times before the next entry.
            TextBox4.Text = ""
            TextBox5.Text = ""
        Else
            MsgBox("请先设置开始结束时间", , "www.subtitles.example/")
        End If
        WMP.Focus()
        ' Moving the caret to the end keeps the newest Dialogue line in view.
        TextBox3.SelectionStart = TextBox3.Text.Length
        TextBox3.ScrollToCaret()
    End Sub

    Private Sub Msave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Msave.Click
        SaveSub()
        WMP.Focus()
    End Sub

    Private Sub Mstart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mstart.Click
        ' Rounds the player position in seconds to three decimals and scales it to whole
        ' milliseconds: 12.3456 s becomes 12346.
        TextBox4.Text = (Format(WMP.Ctlcontrols.currentPosition, "0.000") * 1000).ToString
    End Sub

    Private Sub Mend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mend.Click
        TextBox5.Text = (Format(WMP.Ctlcontrols.currentPosition, "0.000") * 1000).ToString
    End Sub

    Private Sub Mps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mps.Click

        ' States other than playing and paused, such as stopped, are left unchanged.
        If WMP.playState = WMPLib.WMPPlayState.wmppsPlaying Then

            WMP.Ctlcontrols.pause()

        ElseIf WMP.playState = WMPLib.WMPPlayState.wmppsPaused Then

            WMP.Ctlcontrols.play()

        End If

    End Sub

    Private Sub WMP_PlayStateChange(ByVal sender As System.Object, ByVal e As AxWMPLib._WMPOCXEvents_PlayStateChangeEvent) Handles WMP.PlayStateChange


        ' Any change into the stopped state restarts playback, so the video keeps replaying once
        ' it ends.
        If WMP.playState = WMPLib.WMPPlayState.wmppsStopped Then

            WMP.Ctlcontrols.play()

        End If

    End Sub

    Private Sub Mupdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mupdate.Click
        ' 创建一个新的XmlDocument 对象。
        Try
            Dim xmlDoc As New System.Xml.XmlDocument
            Dim settings As New System.Xml.XmlReaderSettings
            ' A document containing a DTD makes Load throw, which ends in the catch below.
            settings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
            Using reader As System.Xml.XmlReader = System.Xml.XmlReader.Create("http://update.author.example/softversion/SSA_Maker.xml", settings)
                xmlDoc.Load(reader)
            End Using

            ' 获取文档的根节点。
            Dim rootnode As System.Xml.XmlNode = xmlDoc.DocumentElement '返回为XmlElement元素类型

            ' The root's first child holds the published version and is compared as exact text
            ' with the version field; the third child holds the download address.
            If rootnode.FirstChild.InnerText = version Then
                MsgBox("已经是最新版本。无需更新。", , "提示")
            Else
                Dim reval As MsgBoxResult = MsgBox("不是最新版本。是否访问网站下载最新版本？", MsgBoxStyle.YesNo, "提示")
                If reval = MsgBoxResult.Yes Then
                    Dim downloadUrl As String = rootnode.ChildNodes(2).InnerText
                    ' Only http or https addresses are opened; any other text does nothing.
                    If downloadUrl.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse downloadUrl.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
                        Process.Start(downloadUrl)
                    End If
                End If
            End If
        Catch ex As Exception
            ' A network failure, malformed XML or a missing child node all lead to this one
            ' message.
            MsgBox("检查更新错误。请检查是否连接网络。", , "提示")
        End Try


    End Sub
End Class
