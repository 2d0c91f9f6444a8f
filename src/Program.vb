Module Program

    Sub Main()
        ' Mono ends the program on an exception in the message loop where .NET Framework shows it
        ' and goes on, so the message is shown here and the window stays open.
        AddHandler Application.ThreadException, Sub(sender, e) MsgBox(e.Exception.Message)
        Application.Run(New Form1)
    End Sub

End Module
