Imports System.Threading

' The forms and the readers' shared fields are not made for parallel use.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Helpers for the tests: a fresh folder for the files a test writes, and a read that waits for
''' PhoneQQMsg's Complete or Fail the way frmMain1_2's handlers do.
''' </summary>
Public Module TestSupport

    Public Function NewFolder(ParamArray parts() As String) As String
        Dim d As String = IO.Path.Combine(IO.Path.GetTempPath(), "qqtest_" & Guid.NewGuid().ToString("N"))
        For Each p As String In parts
            d = IO.Path.Combine(d, p)
        Next
        IO.Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>
    ''' The test host's folder is Application.StartupPath here, so it gets the data files that the
    ''' build puts beside QQ.exe; then they are read as frmMain_Load reads them.
    ''' </summary>
    Public Sub LoadDataFiles()
        For Each name As String In {"表情代码.txt", "2500.txt"}
            IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name), IO.Path.Combine(Application.StartupPath, name), True)
        Next
        Emotion.ReadEmotion(Application.StartupPath & "\表情代码.txt")
        HighFreChar.ReadChars(Application.StartupPath & "\2500.txt")
    End Sub

    ''' <summary>
    ''' Runs start (GetMsg by default) and waits for the end of the read. True when it raised Fail.
    ''' </summary>
    Public Function Read(msg As PhoneQQMsg, Optional start As Action = Nothing) As Boolean
        Dim done As New ManualResetEvent(False), failed As Boolean = False
        AddHandler msg.Complete, Sub() done.Set()
        AddHandler msg.Fail, Sub()
                                 failed = True
                                 done.Set()
                             End Sub
        If start Is Nothing Then msg.GetMsg() Else start()
        Assert.True(done.WaitOne(20000), "the read raised neither Complete nor Fail")
        JoinRead(msg)
        Return failed
    End Function

    ''' <summary>
    ''' Waits for the read's thread to stop: GetMsg starts the next read only once it has.
    ''' </summary>
    Public Sub JoinRead(msg As PhoneQQMsg)
        CType(GetType(PhoneQQMsg).GetField("_bgThread", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(msg), Thread).Join()
    End Sub

End Module
