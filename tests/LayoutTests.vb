Imports System.Data.SQLite
Imports System.Text

''' <summary>
''' Each layout that PhoneQQMsg reads, written small as its reader and test_ function take it,
''' recognised by GetFileType and read the way frmMain1_2.LoadChatFile and the contact combos do.
''' Self is 100001 and the other party 200002 throughout.
''' </summary>
Public Class LayoutTests

    Private Const S As UInteger = 100001, O As UInteger = 200002
    Private Shared ReadOnly CN As String = "你好" & ChrW(20) & ChrW(14) & "，我们是朋友"
    Private Const CNRead As String = "你好[表情=微笑]，我们是朋友"
    Private Shared ReadOnly D1 As Date = New Date(2013, 5, 6, 7, 8, 9), D2 As Date = D1.AddMinutes(3)

    ''' <summary>
    ''' n bytes of v, little-endian, or big-endian when big is True.
    ''' </summary>
    Private Shared Function Num(v As Long, n As Integer, Optional big As Boolean = False) As Byte()
        Dim b(n - 1) As Byte
        For i As Integer = 0 To n - 1
            b(If(big, n - 1 - i, i)) = CByte((v >> (8 * i)) And &HFF)
        Next
        Return b
    End Function

    Private Shared Function Txt(s As String, Optional big As Boolean = False) As Byte()
        Return If(big, Encoding.BigEndianUnicode, Encoding.Unicode).GetBytes(s)
    End Function

    Private Shared Function Join(ParamArray parts As Byte()()) As Byte()
        Dim lst As New List(Of Byte)
        For Each p As Byte() In parts
            lst.AddRange(p)
        Next
        Return lst.ToArray
    End Function

    ''' <summary>
    ''' Seconds since the readers' base date, 1970-01-01 08:00.
    ''' </summary>
    Private Shared Function Secs(d As Date) As Long
        Return CLng((d - New Date(1970, 1, 1, 8, 0, 0)).TotalSeconds)
    End Function

    Private Shared Function WriteFile(path As String, ParamArray parts As Byte()()) As String
        IO.File.WriteAllBytes(path, Join(parts))
        Return path
    End Function

    Private Shared Function Row(number As UInteger, name As String, d As Date, text As String) As String
        Return number & "," & name & "," & d.ToString("yyyy-MM-dd HH:mm:ss") & "," & text
    End Function

    Private Shared Function Rows(msg As PhoneQQMsg) As String
        Return String.Join("|", msg.MsgLst.ConvertAll(Function(m) Row(m.SendNumber, m.SendName, m.SendDate, m.SendText)))
    End Function

    ''' <summary>
    ''' Recognises the file as LoadChatFile does, before the read.
    ''' </summary>
    Private Shared Function Open(file As String, type As MsgFileType) As PhoneQQMsg
        LoadDataFiles()
        Assert.Equal(type, PhoneQQMsg.GetFileType(file))
        Dim msg As New PhoneQQMsg(file)
        Assert.Equal(type, msg.FileType)
        Return msg
    End Function

    ''' <summary>
    ''' Runs SQL create, then insert once per row with the row's values as @p0, @p1, ...
    ''' </summary>
    Private Shared Sub Sql(file As String, create As String, insert As String, ParamArray values()() As Object)
        Using cn As New SQLiteConnection("Data Source=" & file), cm As New SQLiteCommand(create, cn)
            cn.Open()
            cm.ExecuteNonQuery()
            cm.CommandText = insert
            For Each r As Object() In values
                cm.Parameters.Clear()
                For i As Integer = 0 To r.Length - 1
                    cm.Parameters.AddWithValue("@p" & i, r(i))
                Next
                cm.ExecuteNonQuery()
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Hex_A_: length in the first two bytes (high byte plus 168), big-endian time, six zero bytes,
    ''' the type byte, text (two more bytes first for a file transfer) and two closing bytes.
    ''' </summary>
    Private Shared Function RecA(type As Byte, d As Date, text As String) As Byte()
        Dim extra As Integer = If(type = &H90, 2, 0), b As Byte() = Txt(text), n As Integer = b.Length + extra
        Return Join({CByte(168 + n \ 256), CByte(n Mod 256)}, Num(Secs(d), 4, True), New Byte(5) {}, {type}, New Byte(extra - 1) {}, b, New Byte(1) {})
    End Function

    <Fact>
    Public Sub HexA_TypeBytePicksSenderAndKind()
        Dim f As String = WriteFile(IO.Path.Combine(NewFolder(S.ToString, O.ToString), "msg"),
            RecA(&H80, D1, CN), RecA(0, D2, "好的"), RecA(&H90, D2, "a.jpg"), RecA(&H50, D2, "不在"), RecA(&H10, D2, "v"))
        Dim msg As PhoneQQMsg = Open(f, MsgFileType.Hex_A_)
        Assert.False(Read(msg))
        Assert.Equal(String.Join("|", Row(S, "", D1, CNRead), Row(O, "", D2, "好的"), Row(S, "", D2, "[文件传输]a.jpg"),
            Row(O, "", D2, "[自动回复]不在"), Row(O, "", D2, "[视频信息]v")), Rows(msg))
    End Sub

    <Fact>
    Public Sub HexA_CutRecordFailsKeepingEarlierRecords()
        Dim cut As Byte() = RecA(0, D2, "后面的话被截断")
        ReDim Preserve cut(19)
        Dim msg As PhoneQQMsg = Open(WriteFile(IO.Path.Combine(NewFolder(), "msg"), RecA(&H80, D1, CN), RecA(0, D2, "好的"), cut), MsgFileType.Hex_A_)
        Assert.True(Read(msg))
        Assert.Equal(String.Join("|", Row(0, "", D1, CNRead), Row(0, "", D2, "好的")), Rows(msg))
    End Sub

    ''' <summary>
    ''' Hex_2508: 25 08, the record length, sender, 34 bytes of date text, 32 of name and the text;
    ''' 78 bytes of fixed fields with two skipped pairs.
    ''' </summary>
    Private Shared Function Rec2508(sender As UInteger, name As String, d As Date, text As String) As Byte()
        Dim b As Byte() = Txt(text)
        Return Join(New Byte() {&H25, 8}, Num(b.Length + 78, 2), Num(sender, 4), New Byte(1) {}, Txt(d.ToString("yy-MM-dd HH:mm:ss")),
            New Byte(1) {}, Txt(name.PadRight(16, ChrW(0))), b)
    End Function

    <Fact>
    Public Sub Hex2508_NumbersFromPathNamesFromRecords()
        Dim f As String = WriteFile(IO.Path.Combine(NewFolder(S.ToString, "db"), O & "Msg.db"), Rec2508(S, "小明", D1, CN), Rec2508(O, "小红", D2, "好的"))
        Dim msg As PhoneQQMsg = Open(f, MsgFileType.Hex_2508)
        Assert.False(Read(msg))
        Assert.Equal({S, O}, {msg.SelfNumber, msg.OtherNumber})
        Assert.Equal(Row(S, "小明", D1, CNRead) & "|" & Row(O, "小红", D2, "好的"), Rows(msg))
    End Sub

    ''' <summary>
    ''' Hex_00000000: four zero bytes, size, text length plus 2, speaker, two skipped bytes, the
    ''' text big-endian and four zero bytes.
    ''' </summary>
    Private Shared Function Rec0(speaker As Integer, text As String) As Byte()
        Dim b As Byte() = Txt(text, True)
        Return Join(New Byte(3) {}, Num(b.Length + 14, 4), Num(b.Length + 2, 4), Num(speaker, 4), New Byte(1) {}, b, New Byte(3) {})
    End Function

    <Fact>
    Public Sub Hex00000000_SpeakerFlagPicksSender()
        Dim f As String = WriteFile(IO.Path.Combine(NewFolder(S.ToString, "db"), O & ".db"), Rec0(0, CN), Rec0(1, "好的"))
        Dim msg As PhoneQQMsg = Open(f, MsgFileType.Hex_00000000)
        Assert.False(Read(msg))
        Assert.Equal(Row(S, "", Nothing, CNRead) & "|" & Row(O, "", Nothing, "好的"), Rows(msg))
    End Sub

    ''' <summary>
    ''' Hex_52444244 A and B: the record size (text plus 38), sender, 26 bytes of name, time, one
    ''' skipped byte, the text and seven closing bytes; B keeps name and text big-endian.
    ''' </summary>
    Private Shared Function Rec52(sender As UInteger, name As String, d As Date, text As String, big As Boolean) As Byte()
        Dim b As Byte() = Txt(text, big)
        Return Join(Num(b.Length + 38, 4), Num(sender, 4), Txt(name.PadRight(13, ChrW(0)), big), Num(Secs(d), 4), New Byte(0) {}, b, New Byte(6) {})
    End Function

    <Theory>
    <InlineData(False, MsgFileType.Hex_52444244_A)>
    <InlineData(True, MsgFileType.Hex_52444244_B)>
    Public Sub Hex52444244AB_ToldApartByHighFrequencyChars(big As Boolean, type As MsgFileType)
        Dim f As String = WriteFile(IO.Path.Combine(NewFolder(), O & ".db"), Encoding.ASCII.GetBytes("RDBD"), Num(S, 4), Num(2, 4), New Byte(3) {},
            Rec52(S, "小明", D1, CN, big), Rec52(O, "小红", D2, "好的", big))
        Dim msg As PhoneQQMsg = Open(f, type)
        Assert.False(Read(msg))
        Assert.Equal({S, O}, {msg.SelfNumber, msg.OtherNumber})
        Assert.Equal(Row(S, "小明", D1, CNRead) & "|" & Row(O, "小红", D2, "好的"), Rows(msg))
    End Sub

    ''' <summary>
    ''' Hex_52444244 C and D: size, sender, 4 skipped, time, 4 skipped, a two-byte text length, the
    ''' name (size less text less 22), 4 skipped, the text, and the size again; C is big-endian
    ''' throughout, D little-endian.
    ''' </summary>
    Private Shared Function RecCD(sender As UInteger, name As String, d As Date, text As String, big As Boolean) As Byte()
        Dim n As Byte() = Txt(name, big), b As Byte() = Txt(text, big), size As Integer = n.Length + b.Length + 22
        Return Join(Num(size, 4, big), Num(sender, 4, big), New Byte(3) {}, Num(Secs(d), 4, big), New Byte(3) {}, Num(b.Length, 2, big),
            n, New Byte(3) {}, b, Num(size, 4, big))
    End Function

    <Theory>
    <InlineData(True, MsgFileType.Hex_52444244_C)>
    <InlineData(False, MsgFileType.Hex_52444244_D)>
    Public Sub Hex52444244CD_BigOrLittleEndian(big As Boolean, type As MsgFileType)
        ' The first record's size is &H2FE, whose two low bytes sum over 255.
        Dim more As New String("好"c, 360)
        Dim f As String = WriteFile(IO.Path.Combine(NewFolder(), O & ".db"), Encoding.ASCII.GetBytes("RDBD"), Num(S, 4, big), New Byte(3) {}, Num(2, 4, big),
            New Byte(3) {}, RecCD(S, "小明", D1, CN & more, big), RecCD(O, "小红", D2, "好的", big))
        Dim msg As PhoneQQMsg = Open(f, type)
        Assert.False(Read(msg))
        Assert.Equal({S, O}, {msg.SelfNumber, msg.OtherNumber})
        Assert.Equal(Row(S, "小明", D1, CNRead & more) & "|" & Row(O, "小红", D2, "好的"), Rows(msg))
    End Sub

    <Fact>
    Public Sub SQLiteA_OwnNumbersThenContactsThenMessages()
        Dim f As String = IO.Path.Combine(NewFolder(), "QQ.db"), ms As Long = Secs(D1) * 1000
        Sql(f, "create table qq_msgHistory(_ID integer primary key autoincrement, selfUin integer, Uin integer, senderUin integer, timeflag integer, msgBodyType integer, msgBody text, olPicParam text)",
            "insert into qq_msgHistory(selfUin, Uin, senderUin, timeflag, msgBodyType, msgBody, olPicParam) values(@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
            {S, O, S, ms, 0, CN, ""}, {S, 300003, S, ms, 0, "别人", ""}, {S, O, O, ms + 60000, 4, "", "b.jpg"},
            {S, O, S, ms + 60000, 3, "", "a.jpg"}, {S, O, O, ms + 60000, 6, "v.mp4", ""}, {400004, O, O, ms, 0, "另一个号", ""})
        Dim msg As PhoneQQMsg = Open(f, MsgFileType.SQLite_A)
        Assert.Equal({"100001", "400004"}, msg.GetSelf)
        Assert.Equal({"200002", "300003"}, msg.GetOther("100001"))
        Assert.False(Read(msg, Sub() msg.GetMsg(Convert.ToUInt32("100001"), Convert.ToUInt32("200002"))))
        Dim d As Date = D1.AddMinutes(1)
        Assert.Equal(String.Join("|", Row(S, "", D1, CNRead), Row(O, "", d, "[接收图片]b.jpg"), Row(S, "", d, "[发送图片]a.jpg"),
            Row(O, "", d, "[视频消息]v.mp4")), Rows(msg))
    End Sub

    <Fact>
    Public Sub SQLiteB_ContactsFromFriendTables()
        Dim f As String = IO.Path.Combine(NewFolder(), S & ".db")
        For Each other As UInteger In {O, 300003}
            Sql(f, "create table mr_friend_" & other & "(_id integer primary key autoincrement, senderuin integer, msg text, time integer)",
                "insert into mr_friend_" & other & "(senderuin, msg, time) values(@p0, @p1, @p2)", {S, CN, Secs(D1)}, {other, "好的" & other, Secs(D2)})
        Next
        Dim msg As PhoneQQMsg = Open(f, MsgFileType.SQLite_B)
        Assert.Equal({"200002", "300003"}, msg.GetOther)
        Assert.False(Read(msg, Sub() msg.GetMsg(Convert.ToUInt32("200002"))))
        Assert.Equal(Row(S, "", D1, CNRead) & "|" & Row(O, "", D2, "好的200002"), Rows(msg))
    End Sub

    Private Shared Function Scramble(s As String) As String
        Return Encoding.Unicode.GetString(PhoneQQMsg.DecryptByts(Encoding.Unicode.GetBytes(s)))
    End Function

    Private Shared Function Md5Hex(s As String) As String
        Return BitConverter.ToString(Security.Cryptography.MD5.Create.ComputeHash(Encoding.ASCII.GetBytes(s))).Replace("-", "")
    End Function

    ''' <summary>
    ''' SQLite_C: friend tables named by the MD5 of the number; 200002 is named through Friends,
    ''' 300003 through qCenter.db beside the file, and 500005 by neither, so it keeps its hash.
    ''' </summary>
    <Fact>
    Public Sub SQLiteC_ScrambledWithImeiContactsFromFriendsAndQCenter()
        Dim dir As String = NewFolder(), f As String = IO.Path.Combine(dir, S & ".db")
        PhoneQQMsg.IMEI = "861234567890123"
        Try
            For Each other As UInteger In {O, 300003, 500005}
                Dim tb As String = "mr_friend_" & Md5Hex(other.ToString)
                Sql(f, "create table " & tb & "(_id integer primary key autoincrement, senderuin text, msg text, time integer)",
                    "insert into " & tb & "(senderuin, msg, time) values(@p0, @p1, @p2)",
                    {Scramble(S.ToString), Scramble(CN), Secs(D1)}, {Scramble(other.ToString), Scramble("看" & ChrW(&H16)), Secs(D2)})
            Next
            Sql(f, "create table Friends(uin text)", "insert into Friends(uin) values(@p0)", {Scramble(O.ToString)})
            Sql(IO.Path.Combine(dir, "qCenter.db"), "create table FriendFeed_100001(_id integer primary key, opUin integer); create table RemindFeed_100001(_id integer primary key, opUin integer)",
                "insert into FriendFeed_100001(opUin) values(@p0)", {300003})
            Dim msg As PhoneQQMsg = Open(f, MsgFileType.SQLite_C)
            Assert.Equal({"200002", "300003", Md5Hex("500005")}, msg.GetOther)
            Assert.False(Read(msg, Sub() msg.GetMsg(Convert.ToUInt32("200002"))))
            Assert.Equal(Row(S, "", D1, CNRead) & "|" & Row(O, "", D2, "看[图片]"), Rows(msg))
            Assert.False(Read(msg, Sub() msg.GetMsg(Md5Hex("500005"))))
            Assert.Equal(Row(S, "", D1, CNRead) & "|" & Row(500005, "", D2, "看[图片]"), Rows(msg))
        Finally
            PhoneQQMsg.IMEI = "111111111111111"
        End Try
    End Sub

    <Fact>
    Public Sub UnknownFileIsUnknown()
        Dim f As String = WriteFile(IO.Path.Combine(NewFolder(), O & ".txt"), Encoding.ASCII.GetBytes("hello, world"))
        Assert.Equal(MsgFileType.Unknown, New PhoneQQMsg(f).FileType)
    End Sub

    <Fact>
    Public Sub EmptyFileIsUnknown()
        Dim f As String = WriteFile(IO.Path.Combine(NewFolder(), O & ".db"))
        Assert.Equal(MsgFileType.Unknown, PhoneQQMsg.GetFileType(f))
    End Sub

End Class
