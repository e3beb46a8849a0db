''' <summary>
''' Checks that showing the main window reads both data files, after the tables were last pointed at
''' an empty path and at the config file.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub MainWindowLoadReadsBothDataFiles()
        LoadDataFiles()
        Emotion.ReadEmotion("")
        HighFreChar.ReadChars(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "QQ.exe.config"))
        Dim f As New frmMain1_2
        f.Show()
        Application.DoEvents()
        Assert.Equal("你好[表情=微笑]", Emotion.ReplaceEmo("你好" & ChrW(20) & ChrW(14)))
        Assert.Equal(2, HighFreChar.MatchCount("的是<"))
        f.Close()
    End Sub

End Class
