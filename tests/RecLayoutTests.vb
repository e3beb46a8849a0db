''' <summary>
''' Builds chat files byte by byte in two layouts, the .rec layout and the one that opens with an FF
''' FF FF 50 marker, then checks the type GetFileType detects and the messages PhoneQQMsg reads from
''' them. The record helpers return nested Object arrays, which Save flattens through a BinaryWriter
''' into a temp folder named 123456. Save can drop trailing bytes to truncate the file. Shown runs
''' the read through TestSupport's Read, then joins each message's ToString.
''' </summary>
Public Class RecLayoutTests
    ''' <summary>
    ''' D2 is 35 seconds after D1, and both fall after the 2004 date that the third test rejects.
    ''' </summary>
    Private Shared ReadOnly D1 As New Date(2012, 3, 4, 10, 20, 30), D2 As New Date(2012, 3, 4, 10, 21, 5)
    ''' <summary>
    ''' Four UTF-16 characters, 8 bytes; the tests expect the loaded emotion table to turn the two
    ''' control characters into [表情=微笑].
    ''' </summary>
    Private Const Hi As String = "你好" & ChrW(20) & ChrW(14)

    ''' <summary>
    ''' Writes the parts as BinaryWriter writes them (nested arrays in turn), less the last cut
    ''' bytes, to name in a folder named after self (123456), and returns the path.
    ''' </summary>
    Private Shared Function Save(name As String, cut As Integer, ParamArray parts() As Object) As String
        Dim ms As New IO.MemoryStream, w As New IO.BinaryWriter(ms)
        ' The lambda calls itself through the variable put, which is already assigned when
        ' put(parts) runs.
        Dim put As Action(Of Object) = Sub(p)
                                           If TypeOf p Is Object() Then
                                               For Each q As Object In p : put(q) : Next
                                           Else
                                               ' This call is late-bound, so the runtime type picks
                                               ' the overload: Byte writes 1 byte, Short 2, Integer
                                               ' and UInteger 4 (little-endian), and Byte() its raw
                                               ' bytes; a Byte() is not an Object(), so it is never
                                               ' flattened.
                                               w.Write(p)
                                           End If
                                       End Sub
        put(parts)
        Dim b As Byte() = ms.ToArray, f As String = IO.Path.Combine(NewFolder("123456"), name)
        ' With cut 2, the last 2 bytes of the final record's text are dropped.
        Array.Resize(b, b.Length - cut)
        IO.File.WriteAllBytes(f, b)
        Return f
    End Function

    Private Shared Function Secs(d As Date) As Integer
        ' Seconds counted from 1970-01-01 08:00.
        Return CInt((d - New Date(1970, 1, 1, 8, 0, 0)).TotalSeconds)
    End Function

    ''' <summary>A Rec record: big-endian time, speaker (1 other), text length, UTF-16BE text.</summary>
    Private Shared Function Rec(d As Date, speaker As Byte, text As String) As Object()
        Dim t As Byte() = System.Text.Encoding.BigEndianUnicode.GetBytes(text), s As Byte() = BitConverter.GetBytes(Secs(d))
        ' BitConverter gives the machine's byte order, so on a little-endian machine the reverse
        ' makes the time big-endian.
        Array.Reverse(s)
        ' The byte length is split high then low; Hi is 8 bytes, so it becomes 0 and 8.
        Return {s, speaker, CByte(t.Length \ 256), CByte(t.Length Mod 256), t}
    End Function

    ''' <summary>A Hex_FFFFFF50 record: sender, time, name and text lengths, UTF-16LE name and text.</summary>
    Private Shared Function FF(sender As UInteger, d As Date, name As String, text As String) As Object()
        ' The length fields count bytes, so "小明" gives 4.
        Return {sender, Secs(d), CShort(name.Length * 2), CShort(text.Length * 2), System.Text.Encoding.Unicode.GetBytes(name), System.Text.Encoding.Unicode.GetBytes(text)}
    End Function

    Private Shared ReadOnly FFHeader As Object() = {New Byte() {&HFF, &HFF, &HFF, &H50}, 123456UI, 654321UI}

    ''' <summary>Reads the file and returns the messages as the main window prints them.</summary>
    Private Shared Function Shown(f As String, failed As Boolean, ByRef m As PhoneQQMsg) As String
        m = New PhoneQQMsg(f)
        Assert.Equal(failed, Read(m))
        Dim s As String = ""
        For Each i As MsgItem In m.MsgLst
            s &= i.ToString
        Next
        Return s
    End Function

    <Fact>
    Public Sub RecFileIsReadWithSendersFromPath()
        LoadDataFiles()
        ' The first record's speaker is 1 and prints as 654321, from the file name; the second's
        ' is 0 and prints as 123456, from the folder.
        Dim f As String = Save("654321.rec", 0, Rec(D1, 1, Hi), Rec(D2, 0, "好的"))
        Assert.Equal(MsgFileType.Rec, PhoneQQMsg.GetFileType(f))
        Dim m As PhoneQQMsg = Nothing
        ' A .rec record has no name, so the number line ends in a space.
        Assert.Equal("2012-03-04 10:20:30 654321 " & vbCrLf & "你好[表情=微笑]" & vbCrLf &
                     "2012-03-04 10:21:05 123456 " & vbCrLf & "好的" & vbCrLf, Shown(f, False, m))
        Assert.Equal({123456UI, 654321UI}, {m.SelfNumber, m.OtherNumber})
    End Sub

    <Fact>
    Public Sub FFFFFF50FileIsReadWithNumbersFromHeader()
        LoadDataFiles()
        Dim f As String = Save("chat.dat", 0, FFHeader, FF(654321, D1, "小明", Hi), FF(123456, D2, "我", "好的"))
        Assert.Equal(MsgFileType.Hex_FFFFFF50, PhoneQQMsg.GetFileType(f))
        Dim m As PhoneQQMsg = Nothing
        Assert.Equal("2012-03-04 10:20:30 654321 小明" & vbCrLf & "你好[表情=微笑]" & vbCrLf &
                     "2012-03-04 10:21:05 123456 我" & vbCrLf & "好的" & vbCrLf, Shown(f, False, m))
        Assert.Equal({123456UI, 654321UI}, {m.SelfNumber, m.OtherNumber})
    End Sub

    <Fact>
    Public Sub FirstRecordBefore2005OrWithNulIsNotTheLayout()
        Assert.Equal(MsgFileType.Unknown, PhoneQQMsg.GetFileType(Save("654321.rec", 0, Rec(#12/31/2004#, 1, "a"))))
        ' Here the text ends with a NUL character.
        Assert.Equal(MsgFileType.Unknown, PhoneQQMsg.GetFileType(Save("chat.dat", 0, FFHeader, FF(654321, D1, "a", "a" & ChrW(0)))))
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub FileCutInsideARecordFailsKeepingTheRecordsBefore(isRec As Boolean)
        ' Cutting 2 bytes leaves only "b" of the second record's 4-byte "bc", so the read raises
        ' Fail.
        Dim f As String = If(isRec, Save("654321.rec", 2, Rec(D1, 1, "a"), Rec(D2, 0, "bc")),
                             Save("chat.dat", 2, FFHeader, FF(654321, D1, "n", "a"), FF(123456, D2, "m", "bc")))
        Dim m As PhoneQQMsg = Nothing
        Assert.StartsWith("2012-03-04 10:20:30 654321 ", Shown(f, True, m))
        Assert.Equal(1, m.MsgLst.Count)
    End Sub
End Class
