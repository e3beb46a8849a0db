' Reads chat message records from several binary and SQLite file layouts and turns each one into a
' MsgItem holding a sender number, name, date and text. GetFileType first checks the leading
' bytes. It then hands that guess to a test_ function, which parses the first record or queries
' the schema to settle on a concrete MsgFileType; for content it cannot place, it falls back to
' the .rec extension. The constructor stores that type and takes the self and other numbers from
' the path. A GetMsg overload that matches the type then starts one background thread running the
' matching get_ reader, which fills a fresh list and raises Progress, then Complete or Fail.
' SQLite_C stores sender and text XOR-masked with key bytes built by the IMEI setter, so IMEI has
' to be set before such a file is read or listed.
Imports System.Data.SQLite
Imports System.Text

Partial Public Class PhoneQQMsg
    Private _dataFile As String
    ''' <summary>
    ''' Fixed in the constructor; decides which GetMsg overload starts a reader and which get_
    ''' routine runs.
    ''' </summary>
    Private _fileType As MsgFileType
    ''' <summary>
    ''' Replaced by a new list each time a reader starts and appended to from the background thread,
    ''' so callers should read it after Complete.
    ''' </summary>
    Private _msgLst As List(Of MsgItem)
    Private _selfNumber As UInteger
    Private _selfName As String
    Private _otherNumber As UInteger
    Private _otherName As String
    ''' <summary>
    ''' Only one reader runs at a time: every GetMsg overload starts a new thread only when this is
    ''' Nothing or has Stopped, and otherwise does nothing.
    ''' </summary>
    Private _bgThread As System.Threading.Thread
    ''' <summary>
    ''' Table suffix used by get_SQLite_C; when empty, get_SQLite_C builds the suffix from an MD5 of
    ''' _otherNumber instead.
    ''' </summary>
    Private _chattb As String = ""
    Private _self As List(Of String) = New List(Of String)
    Private _other As List(Of String) = New List(Of String)

    ''' <summary>
    ''' Per-character XOR key read by DecryptByts; the IMEI setter rebuilds it with one byte per
    ''' IMEI character, so its length always matches the IMEI.
    ''' </summary>
    Public Shared Xorkeys() As Byte = {Asc("1"c), Asc("1"c), Asc("1"c), Asc("1"c), Asc("1"c), Asc("1"c), Asc("1"c), Asc("1"c), Asc("1"c), Asc("1"c), Asc("1"c), Asc("1"c), Asc("1"c), Asc("1"c), Asc("1"c)}
    Private Shared _imei As String = "111111111111111"
    ''' <summary>
    ''' Lowest sender number test_2508 accepts in the first record before it will call a file
    ''' Hex_2508.
    ''' </summary>
    Private Shared _minNum As UInteger = 1000
    ''' <summary>
    ''' Setting this rebuilds Xorkeys: each character c becomes the byte parsed from the hex text
    ''' "3" &amp; c. A digit therefore maps to its own ASCII code ('7' gives &amp;H37), and a
    ''' character that doesn't form valid hex falls back to the code of '0'.
    ''' </summary>
    Public Shared Property IMEI() As String
        Get
            Return _imei
        End Get
        Set(ByVal value As String)
            _imei = value
            ' An empty IMEI leaves Xorkeys with no elements, and DecryptByts then fails on its
            ' first index.
            ReDim Xorkeys(_imei.Length - 1)
            For idx As Integer = 0 To _imei.Length - 1
                Try
                    Xorkeys(idx) = Convert.ToByte("3" & _imei.Chars(idx), 16)
                Catch ex As Exception
                    Xorkeys(idx) = Asc("0"c)
                End Try
            Next
        End Set
    End Property
    ''' <summary>
    ''' Checks the format immediately, which opens the file, and fills the self and other numbers
    ''' from the path only for a recognised type; for Unknown they stay 0 and no GetMsg overload
    ''' starts a reader.
    ''' </summary>
    Sub New(fileName As String)
        _dataFile = fileName
        _fileType = GetFileType(fileName)
        _msgLst = New List(Of MsgItem)
        If _fileType <> MsgFileType.Unknown Then
            get_chatinfo()
        End If
    End Sub
    ''' <summary>
    ''' Takes account numbers from the path, where a file or folder name counts only when IsNumeric
    ''' and at least 5 characters long. The layouts differ in which path level holds which number.
    ''' The 52444244 readers later overwrite _selfNumber from the file header, and SQLite_A gets
    ''' both numbers from GetMsg(selfNumber, otherNumber).
    ''' </summary>
    Private Sub get_chatinfo()
        Dim txt As String
        Select Case _fileType
            Case MsgFileType.Rec
                txt = IO.Path.GetFileNameWithoutExtension(_dataFile)
                If IsNumeric(txt) AndAlso txt.Length >= 5 Then
                    ' Convert.ToUInt32 throws for a numeric name above 4294967295; no Try
                    ' surrounds this branch, so the exception leaves the constructor.
                    _otherNumber = Convert.ToUInt32(txt)
                End If
                txt = IO.Directory.GetParent(_dataFile).Name
                If IsNumeric(txt) AndAlso txt.Length >= 5 Then
                    _selfNumber = Convert.ToUInt32(txt)
                End If
            ' Here the containing folder is the other number and the folder above it is self; each
            ' lookup has its own Try, so a path too close to the root just leaves that number at
            ' 0.
            Case MsgFileType.Hex_A_
                Try
                    txt = IO.Directory.GetParent(_dataFile).Name
                    If IsNumeric(txt) AndAlso txt.Length >= 5 Then
                        _otherNumber = Convert.ToUInt32(txt)
                    End If
                Catch ex As Exception
                End Try
                Try
                    txt = IO.Directory.GetParent(_dataFile).Parent.Name
                    If IsNumeric(txt) AndAlso txt.Length >= 5 Then
                        _selfNumber = Convert.ToUInt32(txt)
                    End If
                Catch ex As Exception
                End Try
            Case MsgFileType.Hex_2508
                txt = IO.Path.GetFileName(_dataFile)
                ' Names look like <number>Msg.db: the 6 characters of "Msg.db" are cut off to
                ' leave the other number.
                If txt.EndsWith("Msg.db") Then
                    txt = txt.Remove(txt.Length - 6)
                    If IsNumeric(txt) AndAlso txt.Length >= 5 Then
                        _otherNumber = Convert.ToUInt32(txt)
                    End If
                End If
                Try
                    txt = IO.Directory.GetParent(_dataFile).Parent.Name
                    If IsNumeric(txt) AndAlso txt.Length >= 5 Then
                        _selfNumber = Convert.ToUInt32(txt)
                    End If
                Catch ex As Exception
                End Try
            Case MsgFileType.Hex_00000000
                txt = IO.Path.GetFileNameWithoutExtension(_dataFile)
                If IsNumeric(txt) AndAlso txt.Length >= 5 Then
                    _otherNumber = Convert.ToUInt32(txt)
                End If
                Try
                    txt = IO.Directory.GetParent(_dataFile).Parent.Name
                    If IsNumeric(txt) AndAlso txt.Length >= 5 Then
                        _selfNumber = Convert.ToUInt32(txt)
                    End If
                Catch ex As Exception
                End Try
            ' Only the file name is read for this layout; neither number is set.
            Case MsgFileType.Hex_FFFFFF50
                txt = IO.Path.GetFileNameWithoutExtension(_dataFile)
            ' Only the other number comes from the name; each 52444244 reader takes _selfNumber
            ' from offset 4 of the file.
            Case MsgFileType.Hex_52444244_A
                txt = IO.Path.GetFileNameWithoutExtension(_dataFile)
                If IsNumeric(txt) AndAlso txt.Length >= 5 Then
                    _otherNumber = Convert.ToUInt32(txt)
                End If
            Case MsgFileType.Hex_52444244_B
                txt = IO.Path.GetFileNameWithoutExtension(_dataFile)
                If IsNumeric(txt) AndAlso txt.Length >= 5 Then
                    _otherNumber = Convert.ToUInt32(txt)
                End If
            Case MsgFileType.Hex_52444244_C
                txt = IO.Path.GetFileNameWithoutExtension(_dataFile)
                If IsNumeric(txt) AndAlso txt.Length >= 5 Then
                    _otherNumber = Convert.ToUInt32(txt)
                End If
            Case MsgFileType.Hex_52444244_D
                txt = IO.Path.GetFileNameWithoutExtension(_dataFile)
                If IsNumeric(txt) AndAlso txt.Length >= 5 Then
                    _otherNumber = Convert.ToUInt32(txt)
                End If
            ' Nothing is taken from the path; GetSelf and GetOther(self) list the numbers and
            ' GetMsg(selfNumber, otherNumber) sets them.
            Case MsgFileType.SQLite_A

            ' The file name is the self number; the other numbers are the suffixes of the
            ' mr_friend_ tables.
            Case MsgFileType.SQLite_B
                txt = IO.Path.GetFileNameWithoutExtension(_dataFile)
                If IsNumeric(txt) AndAlso txt.Length >= 5 Then
                    _selfNumber = Convert.ToUInt32(txt)
                End If
            Case MsgFileType.SQLite_C
                txt = IO.Path.GetFileNameWithoutExtension(_dataFile)
                If IsNumeric(txt) AndAlso txt.Length >= 5 Then
                    _selfNumber = Convert.ToUInt32(txt)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Unmasks UTF-16LE text by XORing only the even, low byte of each 2-byte character and copying
    ''' the odd byte. The key index moves one per character and wraps after the last Xorkeys byte,
    ''' so with a 15-byte key characters 0 to 14 use keys 0 to 14 and character 15 uses key 0 again.
    ''' XOR undoes itself, so the same call also masks. An odd-length input makes the idx + 1 write
    ''' run past the array and throw.
    ''' </summary>
    Public Shared Function DecryptByts(byts() As Byte) As Byte()
        Dim bts(byts.GetUpperBound(0)) As Byte
        Dim ks_idx As Integer = 0
        For idx As Integer = 0 To byts.GetUpperBound(0) Step 2
            bts(idx) = byts(idx) Xor Xorkeys(ks_idx)
            bts(idx + 1) = byts(idx + 1)
            If ks_idx < Xorkeys.GetUpperBound(0) Then
                ks_idx += 1
            Else
                ks_idx = 0
            End If
        Next
        Return bts
    End Function
    ''' <summary>
    ''' Lists each distinct selfUin in an SQLite_A history table, taking the row with the highest
    ''' _ID of each group. Other file types return an empty array, and an SQL error is swallowed, so
    ''' the result may be partial instead of an exception.
    ''' </summary>
    Public Function GetSelf() As String()
        Dim cn As SQLiteConnection = Nothing, cm As SQLiteCommand
        Dim sqlText As String = "select selfUin from qq_msgHistory where _ID in (select max(_ID) from qq_msgHistory group by selfUin)"
        Dim lst As List(Of String) = New List(Of String)
        If _fileType = MsgFileType.SQLite_A Then
            Try
                cn = New SQLiteConnection("Data Source=" & _dataFile)
                cm = New SQLiteCommand(sqlText, cn)
                cn.Open()
                Using dr As SQLiteDataReader = cm.ExecuteReader
                    Do While dr.Read
                        lst.Add(dr(0).ToString)
                    Loop
                End Using
            Catch ex As Exception
            Finally
                If Not cn Is Nothing AndAlso cn.State = ConnectionState.Open Then
                    cn.Close()
                    cn.Dispose()
                End If
            End Try
        End If
        Return lst.ToArray
    End Function
    ''' <summary>
    ''' For SQLite_B the table suffixes are the other numbers themselves. For SQLite_C the suffixes
    ''' are MD5 hashes, so this tries to map each one back to a number. A suffix left unresolved is
    ''' still a valid argument for GetMsg(tb_name).
    ''' </summary>
    Public Function GetOther() As String()
        Dim cn As SQLiteConnection = Nothing, cm As SQLiteCommand
        Dim sqlText As String
        Dim lst As List(Of String) = New List(Of String)
        If _fileType = MsgFileType.SQLite_B Then
            sqlText = "select name from sqlite_master where type='table'and tbl_name like 'mr_friend_%'"
            Try
                cn = New SQLiteConnection("Data Source=" & _dataFile)
                cm = New SQLiteCommand(sqlText, cn)
                cn.Open()
                Using dr As SQLiteDataReader = cm.ExecuteReader
                    Do While dr.Read
                        lst.Add(dr(0).ToString.Replace("mr_friend_", ""))
                    Loop
                End Using
            Catch ex As Exception
            Finally
                If Not cn Is Nothing AndAlso cn.State = ConnectionState.Open Then
                    cn.Close()
                    cn.Dispose()
                End If
            End Try
        End If
        If _fileType = MsgFileType.SQLite_C Then
            Try
                cn = New SQLiteConnection("Data Source=" & _dataFile)
                cm = New SQLiteCommand("", cn)
                cn.Open()
                sqlText = "select tbl_name from sqlite_master where type='table' and tbl_name like 'mr_friend_%'"
                cm.CommandText = sqlText
                Dim lst_tb As List(Of String) = New List(Of String)
                Using dr As SQLiteDataReader = cm.ExecuteReader
                    Do While dr.Read
                        lst_tb.Add(dr(0).ToString.Replace("mr_friend_", ""))
                    Loop
                End Using
                Dim md5 As Security.Cryptography.MD5CryptoServiceProvider
                Dim bts(), bys() As Byte
                Dim idx, idx2 As Integer
                Dim tmp_txt As String
                md5 = New Security.Cryptography.MD5CryptoServiceProvider
                sqlText = "select uin from Friends"
                cm.CommandText = sqlText
                ' Friends.uin is stored masked. After DecryptByts its text is hashed as ASCII and
                ' written out with Hex, two uppercase digits per byte (10 becomes "0A"), which is
                ' the same form get_SQLite_C builds. IndexOf compares case-sensitively, so only
                ' suffixes in that exact form are matched.
                Using dr As Common.DbDataReader = cm.ExecuteReader
                    Do While dr.Read
                        bts = Encoding.Unicode.GetBytes(dr.GetString(0))
                        bts = DecryptByts(bts)
                        bys = md5.ComputeHash(Encoding.ASCII.GetBytes(Encoding.Unicode.GetString(bts)))
                        tmp_txt = ""
                        For idx = 0 To bys.GetUpperBound(0)
                            tmp_txt &= Hex(bys(idx)).PadLeft(2, "0"c)
                        Next
                        idx2 = lst_tb.IndexOf(tmp_txt)
                        If idx2 >= 0 Then
                            tmp_txt = Encoding.Unicode.GetString(bts)
                            ' A uin that unmasks to empty text leaves the hash in the list.
                            If tmp_txt.Length > 0 Then lst_tb(idx2) = tmp_txt
                        End If
                    Loop
                End Using
                ' The second source of numbers is qCenter.db in the same folder, used only when
                ' the file name supplied a self number. Its entries are hashed as they stand,
                ' without DecryptByts, and replace any hashes still unresolved.
                Dim qcenter_db As String = IO.Directory.GetParent(_dataFile).FullName & "\qCenter.db"
                If IO.File.Exists(qcenter_db) AndAlso _selfNumber > 0 Then
                    Dim qcb_lst As List(Of String) = CommonFunction.Get_QCenter_Friends(qcenter_db, _selfNumber.ToString)
                    For idx = 0 To qcb_lst.Count - 1
                        bys = md5.ComputeHash(Encoding.ASCII.GetBytes(qcb_lst(idx)))
                        tmp_txt = ""
                        For idx2 = 0 To bys.GetUpperBound(0)
                            tmp_txt &= Hex(bys(idx2)).PadLeft(2, "0"c)
                        Next
                        idx2 = lst_tb.IndexOf(tmp_txt)
                        If idx2 >= 0 Then
                            lst_tb(idx2) = qcb_lst(idx)
                        End If
                    Next
                End If
                ' Returns from inside the Try; on any exception control falls through to the final
                ' Return, so a failure gives the empty lst.
                Return lst_tb.ToArray
            Catch ex As Exception
            Finally
                If Not cn Is Nothing AndAlso cn.State = ConnectionState.Open Then
                    cn.Close()
                    cn.Dispose()
                End If
            End Try
        End If
        Return lst.ToArray
    End Function
    ''' <summary>
    ''' Lists each distinct peer Uin with history for the given selfUin in SQLite_A, one per peer
    ''' through its lowest _ID. self is passed as a parameter rather than spliced into the SQL text.
    ''' </summary>
    Public Function GetOther(self As String) As String()
        Dim cn As SQLiteConnection = Nothing, cm As SQLiteCommand
        Dim sqlText As String = "select Uin from qq_msgHistory where _ID in (select min(_ID) from qq_msgHistory where selfUin=@self group by Uin)"
        Dim lst As List(Of String) = New List(Of String)
        If _fileType = MsgFileType.SQLite_A Then
            Try
                cn = New SQLiteConnection("Data Source=" & _dataFile)
                cm = New SQLiteCommand(sqlText, cn)
                cm.Parameters.AddWithValue("@self", self)
                cn.Open()
                Using dr As SQLiteDataReader = cm.ExecuteReader
                    Do While dr.Read
                        lst.Add(dr(0).ToString)
                    Loop
                End Using
            Catch ex As Exception
            Finally
                If Not cn Is Nothing AndAlso cn.State = ConnectionState.Open Then
                    cn.Close()
                    cn.Dispose()
                End If
            End Try
        End If
        Return lst.ToArray
    End Function
    ''' <summary>
    ''' Returns the live list the background reader appends to; a later GetMsg swaps in a new list,
    ''' so a reference taken earlier keeps the old messages.
    ''' </summary>
    Public ReadOnly Property MsgLst() As List(Of MsgItem)
        Get
            Return _msgLst
        End Get
    End Property
    Public ReadOnly Property FileType As MsgFileType
        Get
            Return _fileType
        End Get
    End Property
    Public ReadOnly Property SelfNumber() As UInteger
        Get
            Return _selfNumber
        End Get
    End Property
    Public ReadOnly Property SelfName() As String
        Get
            Return _selfName
        End Get
    End Property
    Public ReadOnly Property OtherNumber() As UInteger
        Get
            Return _otherNumber
        End Get
    End Property
    Public ReadOnly Property OtherName() As String
        Get
            Return _otherName
        End Get
    End Property
    ''' <summary>
    ''' Starts the reader for the binary layouts that need no arguments. A call made while a reader
    ''' is still running is ignored. The SQLite types, Hex_53444244 and Unknown start nothing here.
    ''' </summary>
    Public Sub GetMsg()
        If _bgThread Is Nothing OrElse _bgThread.ThreadState = Threading.ThreadState.Stopped Then
            Select Case _fileType
                Case MsgFileType.Hex_A_
                    _bgThread = New Threading.Thread(AddressOf get_A_)
                Case MsgFileType.Rec
                    _bgThread = New Threading.Thread(AddressOf get_Rec)
                Case MsgFileType.Hex_2508
                    _bgThread = New Threading.Thread(AddressOf get_2508)
                Case MsgFileType.Hex_52444244_A
                    _bgThread = New Threading.Thread(AddressOf get_52444244_A)
                Case MsgFileType.Hex_52444244_B
                    _bgThread = New Threading.Thread(AddressOf get_52444244_B)
                Case MsgFileType.Hex_52444244_C
                    _bgThread = New Threading.Thread(AddressOf get_52444244_C)
                Case MsgFileType.Hex_52444244_D
                    _bgThread = New Threading.Thread(AddressOf get_52444244_D)
                Case MsgFileType.Hex_00000000
                    _bgThread = New Threading.Thread(AddressOf get_00000000)
                Case MsgFileType.Hex_FFFFFF50
                    _bgThread = New Threading.Thread(AddressOf get_FFFFFF50)
                Case MsgFileType.Hex_53444244
                    Exit Sub
                Case Else
                    Exit Sub
            End Select
            ' The list is replaced only when a thread is about to start, so a reader never appends
            ' to the list from an earlier run.
            _msgLst = New List(Of MsgItem)
            _bgThread.Start()
        End If
    End Sub
    ''' <summary>
    ''' Sets the peer before checking for a running reader, so a call that is ignored because a
    ''' reader is busy still changes _otherNumber and clears _chattb. Clearing _chattb makes
    ''' get_SQLite_C find its table by hashing the number.
    ''' </summary>
    Public Sub GetMsg(otherNumber As UInteger)
        _otherNumber = otherNumber
        _chattb = ""
        If _bgThread Is Nothing OrElse _bgThread.ThreadState = Threading.ThreadState.Stopped Then
            Select Case _fileType
                Case MsgFileType.SQLite_B
                    _bgThread = New Threading.Thread(AddressOf get_SQLite_B)
                Case MsgFileType.SQLite_C
                    _bgThread = New Threading.Thread(AddressOf get_SQLite_C)
                Case Else
                    Exit Sub
            End Select
            _msgLst = New List(Of MsgItem)
            _bgThread.Start()
        End If
    End Sub
    ''' <summary>
    ''' For SQLite_C peers whose number is unknown: tb_name is the bare suffix after mr_friend_, as
    ''' returned by GetOther. _otherNumber is reset to 0 before the busy check.
    ''' </summary>
    Public Sub GetMsg(tb_name As String)
        _otherNumber = 0
        _chattb = tb_name
        If _bgThread Is Nothing OrElse _bgThread.ThreadState = Threading.ThreadState.Stopped Then
            Select Case _fileType
                Case MsgFileType.SQLite_C
                    _bgThread = New Threading.Thread(AddressOf get_SQLite_C)
                Case Else
                    Exit Sub
            End Select
            _msgLst = New List(Of MsgItem)
            _bgThread.Start()
        End If
    End Sub
    ''' <summary>
    ''' SQLite_A keeps many accounts in one table, so get_SQLite_A filters rows by both numbers;
    ''' they normally come from GetSelf and GetOther(self).
    ''' </summary>
    Public Sub GetMsg(selfNumber As UInteger, otherNumber As UInteger)
        _selfNumber = selfNumber
        _otherNumber = otherNumber
        If _bgThread Is Nothing OrElse _bgThread.ThreadState = Threading.ThreadState.Stopped Then
            Select Case _fileType
                Case MsgFileType.SQLite_A
                    _bgThread = New Threading.Thread(AddressOf get_SQLite_A)
                Case Else
                    Exit Sub
            End Select
            _msgLst = New List(Of MsgItem)
            _bgThread.Start()
        End If
    End Sub
    ''' <summary>
    ''' Runs on the background thread. A count query sizes the progress: percountnum is the number
    ''' of whole hundreds of rows and progressflag counts the hundreds read so far, so 1,250 rows
    ''' report 0, 1, … 12 out of 12. Progress is raised for every row, and its handlers run on this
    ''' thread.
    ''' </summary>
    Private Sub get_SQLite_A()
        Dim cn As SQLiteConnection, cm As SQLiteCommand
        Try
            cn = New SQLiteConnection("Data Source=" & _dataFile)
            cn.Open()
            cm = New SQLiteCommand("", cn)
            Dim countSql, sqlText As String
            ' SelfNumber and OtherNumber are UInteger, so only digits are spliced into the SQL
            ' text.
            countSql = "select count(*) from qq_msgHistory where SelfUin=" & SelfNumber.ToString & " and uin=" & OtherNumber.ToString & " order by _ID"
            sqlText = "select * from qq_msgHistory where SelfUin=" & SelfNumber.ToString & " and uin=" & OtherNumber.ToString & " order by _ID"
            cm.CommandText = countSql
            Dim reccount As Integer = cm.ExecuteScalar
            Dim percountnum As Integer = Int(reccount / 100)
            cm.CommandText = sqlText
            Dim item As MsgItem
            Dim countflag As Integer = 0, progressflag As Integer = 0
            Using dr As SQLiteDataReader = cm.ExecuteReader
                Do While dr.Read
                    item = New MsgItem
                    ' timeflag is in milliseconds. The base date is the Unix epoch shifted to
                    ' UTC+8, so a value of 0 shows as 08:00 on 1 Jan 1970.
                    item.SendDate = New Date(1970, 1, 1, 8, 0, 0).AddSeconds(dr("timeflag") / 1000)
                    item.SendNumber = dr("senderUin")
                    If item.SendNumber = SelfNumber Then
                        item.SendName = SelfName
                    Else
                        item.SendName = OtherName
                    End If
                    ' Body types 3 and 4 put a tag before the picture parameter, and types 5 and 6
                    ' put a video tag before the body; any other type uses the body text
                    ' unchanged.
                    Select Case dr("msgBodyType")
                        Case 3 '图片
                            item.SendText = "[发送图片]" & dr("olPicParam")
                        Case 4 '图片
                            item.SendText = "[接收图片]" & dr("olPicParam")
                        Case 5 '录像
                            item.SendText = "[视频消息]" & dr("msgBody")
                        Case 6 '对方发的录像
                            item.SendText = "[视频消息]" & dr("msgBody")
                        Case Else
                            item.SendText = dr("msgBody")
                    End Select
                    item.SendText = Emotion.ReplaceEmo(item.SendText)
                    _msgLst.Add(item)
                    countflag += 1
                    If countflag = 100 Then
                        countflag = 0
                        progressflag += 1
                    End If
                    RaiseEvent Progress(progressflag, percountnum)
                Loop
            End Using
            ' This closing call reports a full bar even when the row count is not a multiple of
            ' 100.
            RaiseEvent Progress(percountnum, percountnum)
            RaiseEvent Complete()
        Catch ex As Exception
            RaiseEvent Fail()
        Finally
            If Not cn Is Nothing Then
                If cn.State = ConnectionState.Open Then
                    cn.Close()
                End If
                cn.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Each peer has its own table named after its number. time is in whole seconds here rather
    ''' than milliseconds as in SQLite_A. Progress follows the same hundreds scheme as get_SQLite_A.
    ''' </summary>
    Private Sub get_SQLite_B()
        Dim cn As SQLiteConnection, cm As SQLiteCommand
        Try
            cn = New SQLiteConnection("Data Source=" & _dataFile)
            cn.Open()
            cm = New SQLiteCommand("", cn)
            Dim countSql, sqlText As String
            countSql = "select count(*) from [mr_friend_" & OtherNumber.ToString & "]"
            sqlText = "select * from [mr_friend_" & OtherNumber.ToString & "] order by _id"
            cm.CommandText = countSql
            Dim reccount As Integer = cm.ExecuteScalar
            Dim percountnum As Integer = Int(reccount / 100)
            cm.CommandText = sqlText
            Dim item As MsgItem
            Dim countflag As Integer = 0, progressflag As Integer = 0
            Using dr As SQLiteDataReader = cm.ExecuteReader
                Do While dr.Read
                    item = New MsgItem
                    item.SendDate = New Date(1970, 1, 1, 8, 0, 0).AddSeconds(dr("time"))
                    item.SendNumber = dr("senderuin")
                    If item.SendNumber = SelfNumber Then
                        item.SendName = SelfName
                    Else
                        item.SendName = OtherName
                    End If
                    item.SendText = dr("msg")
                    item.SendText = Emotion.ReplaceEmo(item.SendText)
                    _msgLst.Add(item)
                    countflag += 1
                    If countflag = 100 Then
                        countflag = 0
                        progressflag += 1
                    End If
                    RaiseEvent Progress(progressflag, percountnum)
                Loop
            End Using
            RaiseEvent Progress(percountnum, percountnum)
            RaiseEvent Complete()
        Catch ex As Exception
            RaiseEvent Fail()
        Finally
            If Not cn Is Nothing Then
                If cn.State = ConnectionState.Open Then
                    cn.Close()
                End If
                cn.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' The table suffix is either _chattb or the MD5 of OtherNumber's decimal text in uppercase
    ''' two-digit hex, which is the same form GetOther matches against. The hash is computed before
    ''' the Try even when _chattb is used.
    ''' </summary>
    Private Sub get_SQLite_C()
        Dim cn As SQLiteConnection, cm As SQLiteCommand
        Dim bts(), bts2() As Byte
        Dim md5 As Security.Cryptography.MD5CryptoServiceProvider
        md5 = New Security.Cryptography.MD5CryptoServiceProvider
        bts = Encoding.ASCII.GetBytes(OtherNumber.ToString)
        bts2 = md5.ComputeHash(bts)
        Dim idx As Integer
        Dim tbname As String = "mr_friend_"
        If _chattb = "" Then
            For idx = 0 To bts2.GetUpperBound(0)
                tbname &= Hex(bts2(idx)).PadLeft(2, "0"c)
            Next
        Else
            tbname &= _chattb
        End If
        Try
            cn = New SQLiteConnection("Data Source=" & _dataFile)
            cn.Open()
            cm = New SQLiteCommand("", cn)
            Dim sqlText As String
            ' Any ] in the name is doubled so the bracket-quoted identifier stays intact; a table
            ' that does not exist makes the count query throw, and the run ends in Fail.
            sqlText = "select count(*) from [" & tbname.Replace("]", "]]") & "]"
            cm.CommandText = sqlText
            Dim reccount As Integer = cm.ExecuteScalar
            Dim percountnum As Integer = Int(reccount / 100)
            ' An empty table skips the row reader but still raises Progress(0, 0) and Complete.
            If reccount > 0 Then
                sqlText = "select senderuin,msg,time from [" & tbname.Replace("]", "]]") & "]"
                cm.CommandText = sqlText
                Dim item As MsgItem
                Dim countflag As Integer = 0, progressflag As Integer = 0
                Using dr As SQLiteDataReader = cm.ExecuteReader
                    Dim temp_txt As String
                    Do While dr.Read
                        item = New MsgItem
                        ' Column 2 is time in seconds, read as Int32.
                        item.SendDate = New Date(1970, 1, 1, 8, 0, 0).AddSeconds(dr.GetInt32(2))
                        ' Both sender and text are stored as masked UTF-16 and go through
                        ' DecryptByts before decoding. A sender that isn't numeric after unmasking
                        ' leaves SendNumber at its default.
                        bts = Encoding.Unicode.GetBytes(dr(0).ToString)
                        bts = DecryptByts(bts)
                        temp_txt = Encoding.Unicode.GetString(bts)
                        If IsNumeric(temp_txt) Then item.SendNumber = Convert.ToUInt32(temp_txt)
                        If item.SendNumber = SelfNumber Then
                            item.SendName = SelfName
                        Else
                            item.SendName = OtherName
                        End If
                        bts = Encoding.Unicode.GetBytes(dr(1).ToString)
                        bts = DecryptByts(bts)
                        item.SendText = Encoding.Unicode.GetString(bts)
                        ' Character &H16 in the unmasked text marks a picture and is replaced by a
                        ' tag.
                        item.SendText = item.SendText.Replace(Chr(&H16), "[图片]")
                        item.SendText = Emotion.ReplaceEmo(item.SendText)
                        _msgLst.Add(item)
                        countflag += 1
                        If countflag = 100 Then
                            countflag = 0
                            progressflag += 1
                        End If
                        RaiseEvent Progress(progressflag, percountnum)
                    Loop
                End Using
            End If
            RaiseEvent Progress(percountnum, percountnum)
            RaiseEvent Complete()
        Catch ex As Exception
            RaiseEvent Fail()
        Finally
            If Not cn Is Nothing Then
                If cn.State = ConnectionState.Open Then
                    cn.Close()
                End If
                cn.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Each record starts with a 2-byte length whose first byte carries an offset of 168, so A8 20
    ''' gives 32 and A9 05 gives 261. Next come 4 big-endian bytes of seconds, 6 skipped bytes and a
    ''' type byte, which are the 13 header bytes added to tlv_offset. Then follow the UTF-16 text
    ''' and 2 closing bytes. The type byte decides the sender: &amp;H90, &amp;H80 and unlisted types
    ''' count as self, and &amp;H50, &amp;H10 and 0 as the peer.
    ''' </summary>
    Private Sub get_A_()
        Dim byts() As Byte
        Dim freeNum As Integer
        Dim fileSize As Long = FileLen(_dataFile)
        Dim item As MsgItem
        Dim tlv_type As Byte
        Dim stepflag As Integer = 0, tlv_offset As Long = 0
        Dim stepsize As Integer = 1024 * 50, tlv_length As Short
        ' Progress steps are 50 KB of file, so a 204,800-byte file gives totalnum 4; tlv_offset
        ' tracks how far parsing has got.
        Dim totalnum As Integer = Int(fileSize / stepsize)
        freeNum = FreeFile()
        Try
            FileOpen(freeNum, _dataFile, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            Do While Not EOF(freeNum)
                item = New MsgItem


                ReDim byts(1)
                FileGet(freeNum, byts)
                tlv_length = (byts(0) - 168) * 256 + byts(1)


                ReDim byts(3)
                FileGet(freeNum, byts)
                ' Big-endian seconds: 00 00 01 00 is 256 seconds after the UTC+8 epoch base.
                item.SendDate = New Date(1970, 1, 1, 8, 0, 0).AddSeconds(byts(0) * 256 ^ 3 + byts(1) * 256 ^ 2 + byts(2) * 256 + byts(3))
                Seek(freeNum, Seek(freeNum) + 6)

                FileGet(freeNum, tlv_type)
                tlv_offset += 13

                If tlv_type = 144 Then
                    ' For type 144 the length includes 2 extra bytes that are skipped before the
                    ' text: a length of 34 leaves 32 bytes, 16 characters.
                    ReDim byts(tlv_length - 3)
                    Seek(freeNum, Seek(freeNum) + 2)
                    tlv_offset += tlv_length - 2
                Else
                    ReDim byts(tlv_length - 1)
                    tlv_offset += tlv_length

                End If

                FileGet(freeNum, byts)
                item.SendText = Encoding.Unicode.GetString(byts)
                item.SendText = Emotion.ReplaceEmo(item.SendText)


                Select Case tlv_type
                    Case &H90
                        item.SendNumber = _selfNumber
                        item.SendText = "[文件传输]" & item.SendText
                    Case &H80
                        item.SendNumber = _selfNumber
                    Case &H50
                        item.SendNumber = _otherNumber
                        item.SendText = "[自动回复]" & item.SendText
                    Case &H10
                        item.SendNumber = _otherNumber
                        item.SendText = "[视频信息]" & item.SendText
                    Case &H0
                        item.SendNumber = _otherNumber
                    Case Else
                        item.SendNumber = _selfNumber
                        item.SendText = "[未知消息类型]" & item.SendText

                End Select
                item.SendText = Emotion.ReplaceEmo(item.SendText)


                ' Reads and discards the 2 bytes that close each record so the next iteration
                ' starts on a length field.
                ReDim byts(1)
                FileGet(freeNum, byts)

                _msgLst.Add(item)
                tlv_offset += 2

                ' Progress is raised only when parsing crosses into a new 50 KB step, not once per
                ' record.
                If Int(tlv_offset / stepsize) > stepflag Then
                    stepflag = Int(tlv_offset / stepsize)
                    RaiseEvent Progress(stepflag, totalnum)
                End If

            Loop
            RaiseEvent Progress(totalnum, totalnum)
            RaiseEvent Complete()
        Catch ex As Exception
            RaiseEvent Fail()
        Finally
            FileClose(freeNum)
        End Try
    End Sub
    ''' <summary>
    ''' Each record holds 2 skipped bytes, a little-endian Short length, a signed Int32 sender and 2
    ''' skipped bytes. These are followed by 34 bytes of date text (17 UTF-16 characters), 2 skipped
    ''' bytes, 32 bytes of NUL-padded name, and then the text. The text takes tlv_length − 78 bytes,
    ''' so a length of 100 leaves 22 bytes, 11 characters.
    ''' </summary>
    Private Sub get_2508()
        Dim byts() As Byte
        Dim tlv_length As Short
        Dim item As MsgItem
        Dim freeNum As Integer
        Dim fileSize As Long = FileLen(_dataFile)
        freeNum = FreeFile()
        Dim tlv_offset As Long = 0, stepsize As Integer, stepflag As Integer, number As Integer
        stepsize = 1024 * 50
        Dim totalnum As Integer = Int(fileSize / stepsize)
        Try
            FileOpen(freeNum, _dataFile, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            Do While Not EOF(freeNum)
                item = New MsgItem


                Seek(freeNum, Seek(freeNum) + 2)
                FileGet(freeNum, tlv_length)


                FileGet(freeNum, number)
                ' FileGet fills a signed Integer, so negative values are moved back into the
                ' unsigned range: -1 becomes 4294967295.
                If number < 0 Then
                    item.SendNumber = number + 4294967296
                Else
                    item.SendNumber = number
                End If


                Seek(freeNum, Seek(freeNum) + 2)

                ReDim byts(33)
                FileGet(freeNum, byts)
                ' The date text has a two-digit year; prefixing "20" makes it four digits before
                ' CDate parses it with the current culture.
                item.SendDate = CDate("20" & Encoding.Unicode.GetString(byts))

                Seek(freeNum, Seek(freeNum) + 2)
                ReDim byts(31)
                FileGet(freeNum, byts)
                item.SendName = Encoding.Unicode.GetString(byts)
                ' The name ends at its first NUL; a name with no NUL makes Remove throw, and the
                ' run ends in Fail.
                item.SendName = item.SendName.Remove(item.SendName.IndexOf(Chr(0)))

                ReDim byts(tlv_length - 79)
                FileGet(freeNum, byts)
                item.SendText = Encoding.Unicode.GetString(byts)
                item.SendText = Emotion.ReplaceEmo(item.SendText)

                _msgLst.Add(item)
                tlv_offset += tlv_length + 2

                If Int(tlv_offset / stepsize) > stepflag Then
                    stepflag = Int(tlv_offset / stepsize)
                    RaiseEvent Progress(stepflag, totalnum)
                End If
            Loop
            RaiseEvent Progress(totalnum, totalnum)
            RaiseEvent Complete()
        Catch ex As Exception
            RaiseEvent Fail()
        Finally
            FileClose(freeNum)
        End Try
    End Sub
    ''' <summary>
    ''' The header holds the little-endian self number at offset 4 and the record count at offset 8;
    ''' records start at offset 16, which is Seek 17 because Seek is 1-based. A record is an Int32
    ''' size, a signed Int32 sender, a 26-byte NUL-padded name, Int32 seconds and 1 skipped byte.
    ''' These are followed by tlv_type − 38 bytes of UTF-16LE text and 7 closing bytes, so a size of
    ''' 60 gives 22 bytes, 11 characters.
    ''' </summary>
    Private Sub get_52444244_A()
        Dim byts() As Byte
        Dim freeNum As Integer = FreeFile()
        Dim const_date As Date = New Date(1970, 1, 1, 8, 0, 0)
        Dim rec_num As Integer
        Dim item As MsgItem
        Dim tlv_type, time As Integer, number As Integer
        Try
            FileOpen(freeNum, _dataFile, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)


            Seek(freeNum, 5)
            ReDim byts(3)
            FileGet(freeNum, byts)
            _selfNumber = byts(3) * 256 ^ 3 + byts(2) * 256 ^ 2 + byts(1) * 256 + byts(0)

            FileGet(freeNum, rec_num)
            Seek(freeNum, 17)
            For idx As Integer = 1 To rec_num
                item = New MsgItem


                FileGet(freeNum, tlv_type)
                FileGet(freeNum, number)
                If number < 0 Then
                    item.SendNumber = number + 4294967296
                Else
                    item.SendNumber = number
                End If


                ReDim byts(25)
                FileGet(freeNum, byts)
                item.SendName = Encoding.Unicode.GetString(byts).Replace(Chr(0), "")


                FileGet(freeNum, time)
                item.SendDate = const_date.AddSeconds(time)
                Seek(freeNum, Seek(freeNum) + 1)
                ReDim byts(tlv_type - 39)
                FileGet(freeNum, byts)
                item.SendText = Encoding.Unicode.GetString(byts)
                item.SendText = Emotion.ReplaceEmo(item.SendText)


                Seek(freeNum, Seek(freeNum) + 7)

                _msgLst.Add(item)
                ' Progress is raised once per 100 records, with the record count as the total.
                If idx Mod 100 = 0 Then
                    RaiseEvent Progress(idx, rec_num)
                End If
            Next
            RaiseEvent Progress(rec_num, rec_num)
            RaiseEvent Complete()
        Catch ex As Exception
            RaiseEvent Fail()
        Finally
            FileClose(freeNum)
        End Try
    End Sub
    ''' <summary>
    ''' Same layout and sizes as get_52444244_A, except that name and text are big-endian UTF-16, so
    ''' ReversalTxtByts swaps each byte pair before decoding.
    ''' </summary>
    Private Sub get_52444244_B()
        Dim byts() As Byte
        Dim freeNum As Integer = FreeFile()
        Dim const_date As Date = New Date(1970, 1, 1, 8, 0, 0)
        Dim rec_num As Integer
        Dim item As MsgItem
        Dim tlv_type, time As Integer, number As Integer
        Try
            FileOpen(freeNum, _dataFile, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)


            Seek(freeNum, 5)
            ReDim byts(3)
            FileGet(freeNum, byts)
            _selfNumber = byts(3) * 256 ^ 3 + byts(2) * 256 ^ 2 + byts(1) * 256 + byts(0)

            FileGet(freeNum, rec_num)
            Seek(freeNum, 17)
            For idx As Integer = 1 To rec_num
                item = New MsgItem


                FileGet(freeNum, tlv_type)
                FileGet(freeNum, number)
                If number < 0 Then
                    item.SendNumber = number + 4294967296
                Else
                    item.SendNumber = number
                End If


                ReDim byts(25)
                FileGet(freeNum, byts)
                byts = ReversalTxtByts(byts)
                item.SendName = Encoding.Unicode.GetString(byts).Replace(Chr(0), "")


                FileGet(freeNum, time)
                item.SendDate = const_date.AddSeconds(time)
                Seek(freeNum, Seek(freeNum) + 1)
                ReDim byts(tlv_type - 39)
                FileGet(freeNum, byts)
                byts = ReversalTxtByts(byts)
                item.SendText = Encoding.Unicode.GetString(byts)
                item.SendText = Emotion.ReplaceEmo(item.SendText)


                Seek(freeNum, Seek(freeNum) + 7)

                _msgLst.Add(item)
                If idx Mod 100 = 0 Then
                    RaiseEvent Progress(idx, rec_num)
                End If
            Next
            RaiseEvent Progress(rec_num, rec_num)
            RaiseEvent Complete()
        Catch ex As Exception
            RaiseEvent Fail()
        Finally
            FileClose(freeNum)
        End Try
    End Sub
    ''' <summary>
    ''' In this big-endian variant the self number is at offset 4 and the record count at offset 12,
    ''' with a skipped 4-byte field on each side of the count. A record has a 4-byte total size, the
    ''' sender, 4 skipped bytes, seconds, 4 skipped bytes and a 2-byte text length. Then come the
    ''' name, 4 bytes, the text and 4 closing bytes; name and text are byte-swapped before decoding.
    ''' The name takes size − text length − 22 bytes, so a size of 60 with a text length of 20 gives
    ''' an 18-byte name.
    ''' </summary>
    Private Sub get_52444244_C()
        Dim byts(3) As Byte
        Dim freeNum As Integer = FreeFile()
        Dim rec_num, idx, tlv_typelength As Integer
        Dim item As MsgItem
        Dim tlv_typelength_rec As Short
        ' Opened with LockWrite, so other processes cannot write the file while it is read.
        FileOpen(freeNum, _dataFile, OpenMode.Binary, OpenAccess.Read, OpenShare.LockWrite)
        Try
            Seek(freeNum, 5)
            FileGet(freeNum, byts)
            _selfNumber = byts(0) * 256 ^ 3 + byts(1) * 256 ^ 2 + byts(2) * 256 + byts(3)
            FileGet(freeNum, byts)
            FileGet(freeNum, byts)
            rec_num = byts(0) * 256 ^ 3 + byts(1) * 256 ^ 2 + byts(2) * 256 + byts(3)
            FileGet(freeNum, byts)
            For idx = 1 To rec_num
                ReDim byts(3)
                item = New MsgItem


                FileGet(freeNum, byts)
                tlv_typelength = byts(0) * 256 ^ 3 + byts(1) * 256 ^ 2 + byts(2) * 256 + byts(3)


                FileGet(freeNum, byts)
                item.SendNumber = byts(0) * 256 ^ 3 + byts(1) * 256 ^ 2 + byts(2) * 256 + byts(3)


                FileGet(freeNum, byts)
                FileGet(freeNum, byts)
                item.SendDate = New Date(1970, 1, 1, 8, 0, 0).AddSeconds(byts(0) * 256 ^ 3 + byts(1) * 256 ^ 2 + byts(2) * 256 + byts(3))


                ReDim byts(3)
                FileGet(freeNum, byts)
                ReDim byts(1)
                FileGet(freeNum, byts)
                ' A text length above 32767 doesn't fit the Short, so the conversion throws and
                ' the run ends in Fail.
                tlv_typelength_rec = byts(0) * &H100 + byts(1)

                ReDim byts(tlv_typelength - tlv_typelength_rec - 22 - 1)
                FileGet(freeNum, byts)
                byts = ReversalTxtByts(byts)
                item.SendName = Encoding.Unicode.GetString(byts).Replace(Chr(0), "")


                ReDim byts(3)
                FileGet(freeNum, byts)
                ReDim byts(tlv_typelength_rec - 1)
                FileGet(freeNum, byts)
                byts = ReversalTxtByts(byts)
                item.SendText = Encoding.Unicode.GetString(byts).Replace(Chr(0), "")
                item.SendText = Emotion.ReplaceEmo(item.SendText)
                ReDim byts(3)
                FileGet(freeNum, byts)
                _msgLst.Add(item)
                If idx Mod 100 = 0 Then
                    RaiseEvent Progress(idx, rec_num)
                End If
            Next
            RaiseEvent Progress(rec_num, rec_num)
            RaiseEvent Complete()
        Catch ex As Exception
            RaiseEvent Fail()
        Finally
            FileClose(freeNum)
        End Try
    End Sub
    ''' <summary>
    ''' The little-endian counterpart of get_52444244_C, with the same field order and name-size
    ''' rule. Numbers are read directly as Int32, with negatives shifted into the unsigned range,
    ''' and name and text are decoded without byte swapping.
    ''' </summary>
    Private Sub get_52444244_D()
        Dim byts(3) As Byte
        Dim freeNum As Integer = FreeFile(), number, idx, tlv_typelength, time As Integer
        FileOpen(freeNum, _dataFile, OpenMode.Binary, OpenAccess.Read, OpenShare.LockWrite)
        Dim item As MsgItem
        Dim rec_num As Integer
        Dim tlv_typelength_rec As Short
        Try
            Seek(freeNum, 5)
            FileGet(freeNum, number)
            If number < 0 Then
                _selfNumber = number + 4294967296
            Else
                _selfNumber = number
            End If

            ReDim byts(3)
            FileGet(freeNum, byts)
            FileGet(freeNum, rec_num)
            FileGet(freeNum, byts)
            For idx = 1 To rec_num
                ReDim byts(3)
                item = New MsgItem
                FileGet(freeNum, tlv_typelength)
                FileGet(freeNum, number)
                If number < 0 Then
                    item.SendNumber = number + 4294967296
                Else
                    item.SendNumber = number
                End If


                FileGet(freeNum, byts)
                FileGet(freeNum, time)
                item.SendDate = New Date(1970, 1, 1, 8, 0, 0).AddSeconds(time)

                ReDim byts(3)
                FileGet(freeNum, byts)
                ReDim byts(1)
                ' FileGet into the Short reads the 2-byte text length little-endian, replacing the
                ' manual big-endian arithmetic of the _C reader.
                FileGet(freeNum, tlv_typelength_rec)
                ReDim byts(tlv_typelength - tlv_typelength_rec - 22 - 1)
                FileGet(freeNum, byts)
                item.SendName = Encoding.Unicode.GetString(byts).Replace(Chr(0), "")


                ReDim byts(3)
                FileGet(freeNum, byts)
                ReDim byts(tlv_typelength_rec - 1)
                FileGet(freeNum, byts)
                item.SendText = Encoding.Unicode.GetString(byts).Replace(Chr(0), "")
                item.SendText = Emotion.ReplaceEmo(item.SendText)


                ReDim byts(3)
                FileGet(freeNum, byts)
                _msgLst.Add(item)
                If idx Mod 100 = 0 Then
                    RaiseEvent Progress(idx, rec_num)
                End If
            Next
            RaiseEvent Progress(rec_num, rec_num)
            RaiseEvent Complete()
        Catch ex As Exception
            RaiseEvent Fail()
        Finally
            FileClose(freeNum)
        End Try
    End Sub
    ''' <summary>
    ''' Each record has 4 skipped bytes, an Int32 size and an Int32 text length that counts 2 extra
    ''' bytes. These are followed by an Int32 speaker flag, 2 skipped bytes, big-endian UTF-16 text
    ''' and 4 closing bytes. Speaker 1 is the peer and any other value is self.
    ''' </summary>
    Private Sub get_00000000()
        Dim byts() As Byte
        Dim freeNum As Integer
        Dim fileSize As Long = FileLen(_dataFile)
        freeNum = FreeFile()
        Dim item As MsgItem
        Dim tlv_type As Integer
        Dim stepflag As Integer = 0, tlv_offset As Long = 0, tlv_typelength As Integer, speaker As Integer
        Dim stepsize As Integer = 1024 * 50
        Dim totalnum As Integer = Int(fileSize / stepsize)
        Try
            FileOpen(freeNum, _dataFile, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            Do While Not EOF(freeNum)
                item = New MsgItem


                Seek(freeNum, Seek(freeNum) + 4)
                FileGet(freeNum, tlv_type)
                FileGet(freeNum, tlv_typelength)
                tlv_typelength -= 2
                FileGet(freeNum, speaker)
                Seek(freeNum, Seek(freeNum) + 2)

                ReDim byts(tlv_typelength - 1)
                FileGet(freeNum, byts)
                byts = ReversalTxtByts(byts)
                item.SendText = Encoding.Unicode.GetString(byts)
                item.SendText = Emotion.ReplaceEmo(item.SendText)

                ' Records carry no timestamp, so SendDate is left at the default Date.
                item.SendDate = New Date
                If speaker = 1 Then
                    item.SendNumber = OtherNumber
                    item.SendName = OtherName
                Else
                    item.SendNumber = SelfNumber
                    item.SendName = SelfName
                End If


                Seek(freeNum, Seek(freeNum) + 4)


                _msgLst.Add(item)

                ' The progress position grows by the size field plus 4 per record and is measured
                ' in 50 KB steps, as in get_A_.
                tlv_offset += tlv_type + 4
                If Int(tlv_offset / stepsize) > stepflag Then
                    stepflag = Int(tlv_offset / stepsize)
                    RaiseEvent Progress(stepflag, totalnum)
                End If
            Loop
            RaiseEvent Progress(totalnum, totalnum)
            RaiseEvent Complete()
        Catch ex As Exception
            RaiseEvent Fail()
        Finally
            FileClose(freeNum)
        End Try
    End Sub
    ''' <summary>
    ''' Checks the first 1, 2, 4 and then 8 bytes, each read again from position 1, and takes the
    ''' first prefix that matches; a first byte from &amp;HA0 to &amp;HB0 wins before any longer
    ''' check. That result is only a candidate: check_filetype parses further and can still return
    ''' Unknown. A .rec extension, in any letter case, is considered only after the content checks
    ''' give Unknown, and it too must pass its test.
    ''' </summary>
    Public Shared Function GetFileType(fileName As String) As MsgFileType
        Dim hexType_2508() As Byte = {&H25, &H8}
        Dim hexType_00000000(3) As Byte, hexType_52444244 As Byte() = {&H52, &H44, &H42, &H44}, hexType_FFFFFF50 As Byte() = {&HFF, &HFF, &HFF, &H50}
        Dim SQLiteHeader As Byte() = {&H53, &H51, &H4C, &H69, &H74, &H65, &H20, &H66}
        Dim fileLength As Long = FileLen(fileName), freeNum As Integer = FreeFile(), head As Byte(), Result As MsgFileType
        FileOpen(freeNum, fileName, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        If fileLength >= 1 Then
            ReDim head(0)
            FileGet(freeNum, head, 1)
            If head(0) >= &HA0 AndAlso head(0) <= &HB0 Then
                Result = MsgFileType.Hex_A_
            Else
                If fileLength >= 2 Then
                    ReDim head(1)
                    FileGet(freeNum, head, 1)
                    If Compare(head, hexType_2508) Then
                        Result = MsgFileType.Hex_2508
                    Else
                        If fileLength >= 4 Then
                            ReDim head(3)
                            FileGet(freeNum, head, 1)
                            If Compare(head, hexType_00000000) Then
                                Result = MsgFileType.Hex_00000000
                            ElseIf Compare(head, hexType_52444244) Then
                                ' This header is returned as Hex_53444244; check_filetype then
                                ' turns it into one of the four 52444244 variants or Unknown.
                                Result = MsgFileType.Hex_53444244
                            ElseIf Compare(head, hexType_FFFFFF50) Then
                                Result = MsgFileType.Hex_FFFFFF50
                            Else
                                If fileLength >= 8 Then
                                    ReDim head(7)
                                    FileGet(freeNum, head, 1)
                                    If Compare(head, SQLiteHeader) Then
                                        Result = MsgFileType.SQLite
                                    Else
                                        Result = MsgFileType.Unknown
                                    End If
                                Else
                                    Result = MsgFileType.Unknown
                                End If
                            End If
                        Else
                            Result = MsgFileType.Unknown
                        End If
                    End If
                Else
                    Result = MsgFileType.Unknown
                End If
            End If
        Else
            Result = MsgFileType.Unknown
        End If
        FileClose(freeNum)
        If Result <> MsgFileType.Unknown Then
            Result = check_filetype(fileName, Result)
        End If

        '先按文件内容类型判断，如果无法判断，则按文件名后缀判断
        'rec类型文件，文件头无法和其他文件区分，只能依靠后缀判断
        If Result = MsgFileType.Unknown Then
            If fileName.EndsWith(".rec", StringComparison.CurrentCultureIgnoreCase) Then
                Result = MsgFileType.Rec
            Else
                Result = MsgFileType.Unknown
            End If
            If Result <> MsgFileType.Unknown Then
                Result = check_filetype(fileName, Result)
            End If
        End If

        Return Result
    End Function
    ''' <summary>
    ''' Maps each header-based candidate to its test_ function, which opens the file again and
    ''' returns the confirmed type, a more specific variant, or Unknown.
    ''' </summary>
    Private Shared Function check_filetype(fileName As String, type As MsgFileType) As MsgFileType
        Select Case type
            Case MsgFileType.Hex_A_
                Return test_A(fileName)
            Case MsgFileType.Hex_2508
                Return test_2508(fileName)
            Case MsgFileType.Hex_53444244
                Return test_52444244(fileName)
            Case MsgFileType.SQLite
                Return test_SQLite(fileName)
            Case MsgFileType.Rec
                Return test_Rec(fileName)
            Case MsgFileType.Hex_00000000
                Return test_00000000(fileName)
            Case MsgFileType.Hex_FFFFFF50
                Return test_FFFFFF50(fileName)
        End Select
    End Function
    ''' <summary>
    ''' True only for arrays of the same length with equal bytes at every index; two empty arrays
    ''' compare equal.
    ''' </summary>
    Public Shared Function Compare(byt1() As Byte, byt2() As Byte) As Boolean
        Dim len_ As Integer = byt1.Length
        Dim idx As Integer
        If len_ = byt2.Length Then
            For idx = 0 To len_ - 1
                If byt1(idx) <> byt2(idx) Then
                    Return False
                End If
            Next
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Swaps each byte pair to convert UTF-16 between byte orders: 00 41 becomes 41 00, the letter
    ''' A in little-endian. The input must have an even length, or the idx + 1 read runs past the
    ''' end and throws.
    ''' </summary>
    Public Shared Function ReversalTxtByts(byts() As Byte) As Byte()
        Dim bts(byts.GetUpperBound(0)) As Byte
        For idx As Integer = 0 To byts.GetUpperBound(0) Step 2
            bts(idx) = byts(idx + 1)
            bts(idx + 1) = byts(idx)
        Next
        Return bts
    End Function
    ''' <summary>
    ''' Any NUL character counts as binary data; the test_ functions use this to reject a layout
    ''' whose trial parse produced text that doesn't fit.
    ''' </summary>
    Public Shared Function IsText(str As String) As Boolean
        If str.IndexOf(Chr(0)) >= 0 Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Parses the first record as get_A_ does. It accepts the file only if the first byte has the
    ''' &amp;HA0 bits set, the 6 bytes after the timestamp are all zero, the date is not before 1
    ''' Jan 2005 and the text has no NUL. Any exception while reading means Unknown.
    ''' </summary>
    Private Shared Function test_A(fileName As String) As MsgFileType
        Dim byts(1) As Byte, freeNum As Integer = FreeFile(), result As MsgFileType, tlv_length As Short, tlv_type As Byte, item As New MsgItem
        Dim test As Byte() = {0, 0, 0, 0, 0, 0}
        FileOpen(freeNum, fileName, OpenMode.Binary, OpenAccess.Read, OpenShare.Default)
        Try
            ReDim byts(1)
            FileGet(freeNum, byts)
            If (byts(0) And &HA0) <> &HA0 Then
                result = MsgFileType.Unknown
                Exit Try
            Else
                tlv_length = (byts(0) - 168) * 256 + byts(1)
            End If

            ReDim byts(3)
            FileGet(freeNum, byts)
            item.SendDate = New Date(1970, 1, 1, 8, 0, 0).AddSeconds(byts(0) * 256 ^ 3 + byts(1) * 256 ^ 2 + byts(2) * 256 + byts(3))

            ReDim byts(5)
            FileGet(freeNum, byts)
            If Compare(byts, test) = False Then
                result = MsgFileType.Unknown
                Exit Try
            End If

            FileGet(freeNum, tlv_type)
            If tlv_type = 144 Then
                ReDim byts(tlv_length - 3)
                Seek(freeNum, Seek(freeNum) + 2)
            Else
                ReDim byts(tlv_length - 1)
            End If
            FileGet(freeNum, byts)
            item.SendText = Encoding.Unicode.GetString(byts)
            Select Case tlv_type
                Case &H90
                    item.SendText = "[文件传输]" & item.SendText
                Case &H50
                    item.SendText = "[自动回复]" & item.SendText
                Case &H10
                    item.SendText = "[视频消息]" & item.SendText
            End Select
            item.SendText = Emotion.ReplaceEmo(item.SendText)

            If item.SendDate < #1/1/2005# Then
                result = MsgFileType.Unknown
                Exit Try
            End If

            If IsText(item.SendText) = False Then
                result = MsgFileType.Unknown
                Exit Try
            End If

            result = MsgFileType.Hex_A_
        Catch ex As Exception
            result = MsgFileType.Unknown
        End Try
        FileClose(freeNum)
        Return result
    End Function
    ''' <summary>
    ''' Uses the same record shape as get_2508, starting at Seek 3 to skip the two marker bytes. It
    ''' rejects a negative text length, a sender below _minNum, a date before 2005 or text
    ''' containing NUL. The file is closed on every exit path before returning.
    ''' </summary>
    Private Shared Function test_2508(fileName As String) As MsgFileType
        Dim freeNum As Integer = FreeFile
        Dim testnum_1 As Integer, msg_length As Short, date_txt() As Byte = New Byte(33) {}, name_txt() As Byte = New Byte(31) {}
        Dim msgtxt() As Byte, item As New MsgItem

        Try
            FileOpen(freeNum, fileName, OpenMode.Binary, OpenAccess.Read, OpenShare.Default)
            Seek(freeNum, 3)
            FileGet(freeNum, msg_length)
            msg_length -= 78
            If msg_length < 0 Then
                FileClose(freeNum)
                Return MsgFileType.Unknown
            End If
            FileGet(freeNum, testnum_1)
            If testnum_1 < _minNum Then
                FileClose(freeNum)
                Return MsgFileType.Unknown
            End If
            Seek(freeNum, Seek(freeNum) + 2)
            FileGet(freeNum, date_txt)
            Seek(freeNum, Seek(freeNum) + 2)
            FileGet(freeNum, name_txt)
            ReDim msgtxt(msg_length - 1)
            FileGet(freeNum, msgtxt)
            FileClose(freeNum)

            item.SendNumber = testnum_1
            item.SendName = Encoding.Unicode.GetString(name_txt)
            item.SendName = item.SendName.Remove(item.SendName.IndexOf(Chr(0)))
            item.SendDate = CDate("20" & Encoding.Unicode.GetString(date_txt))
            item.SendText = Encoding.Unicode.GetString(msgtxt)
            item.SendText = Emotion.ReplaceEmo(item.SendText)

            If item.SendDate < #1/1/2005# Then Return MsgFileType.Unknown

            If IsText(item.SendText) = False Then Return MsgFileType.Unknown

            Return MsgFileType.Hex_2508
        Catch ex As Exception
            FileClose(freeNum)
            Return MsgFileType.Unknown
        End Try
    End Function
    ''' <summary>
    ''' Chooses among four layouts. If the Int32 at offset 16 lies between 0 and 65535, sizes are
    ''' little-endian and the text byte order is settled by scoring a sample. Otherwise the 4 bytes
    ''' at offset 20 are read as a length in whichever byte order leaves two high-order bytes zero,
    ''' and that length must appear again further on for the file to be accepted.
    ''' </summary>
    Private Shared Function test_52444244(fileName As String) As MsgFileType
        Dim freeNum As Integer = FreeFile(), type As MsgFileType = MsgFileType.Unknown, fileSize As Long = FileLen(fileName)
        Try
            Dim tmpTxt As String, tlv_size As Integer, pos As Long, cn1 As Integer, cn2 As Integer
            FileOpen(freeNum, fileName, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            Seek(freeNum, 17)
            FileGet(freeNum, tlv_size)
            If tlv_size > 0 And tlv_size < 65535 Then
                Seek(freeNum, 9)
                FileGet(freeNum, cn1)

                Seek(freeNum, 17)
                Dim flagpos As Long = 0, cn3 As Integer = 0
                ' Walks up to cn1 records (the count at offset 8) and stops at end of file or on a
                ' size above &HFFFF. It remembers the largest size and the position just after its
                ' size fields; the three branches decide whether the size comes from the first or
                ' the second Int32 and move the read position back to match.
                For idx As Integer = 1 To cn1
                    If Seek(freeNum) >= fileSize Then Exit For
                    FileGet(freeNum, tlv_size)
                    FileGet(freeNum, cn2)
                    If tlv_size > 0 AndAlso tlv_size < 65535 AndAlso cn2 > 0 AndAlso cn2 < 65535 Then
                        tlv_size = cn2
                    ElseIf tlv_size > _minNum OrElse tlv_size < 0 Then
                        Seek(freeNum, Seek(freeNum) - 12)
                        FileGet(freeNum, tlv_size)
                    Else
                        Seek(freeNum, Seek(freeNum) - 4)
                    End If
                    If tlv_size > &HFFFF Then
                        pos = Seek(freeNum)
                        Exit For
                    End If
                    If tlv_size > cn3 Then cn3 = tlv_size : flagpos = Seek(freeNum)
                    Seek(freeNum, Seek(freeNum) + tlv_size)
                    FileGet(freeNum, cn2)
                Next

                ' The largest record gives the longest text sample. Its text starts 35 bytes past
                ' the remembered position and is cn3 − 38 bytes long, the same size rule
                ' get_52444244_A uses.
                Seek(freeNum, flagpos + 35)
                Dim tmpByts() As Byte
                ReDim tmpByts(cn3 - 39)
                FileGet(freeNum, tmpByts)
                tmpTxt = Encoding.Unicode.GetString(tmpByts)
                ' HighFreChar.MatchCount scores the sample as read and again byte-swapped; a tie
                ' goes to the unswapped reading, _A, and a higher swapped score gives _B.
                cn1 = HighFreChar.MatchCount(tmpTxt)
                Dim tmpByt As Byte
                For idx As Integer = 0 To tmpByts.GetUpperBound(0) Step 2
                    tmpByt = tmpByts(idx)
                    tmpByts(idx) = tmpByts(idx + 1)
                    tmpByts(idx + 1) = tmpByt
                Next
                tmpTxt = Encoding.Unicode.GetString(tmpByts)
                cn2 = HighFreChar.MatchCount(tmpTxt)
                If cn1 >= cn2 Then
                    type = MsgFileType.Hex_52444244_A
                Else : type = MsgFileType.Hex_52444244_B
                End If
            Else
                Dim tmpByts(3) As Byte, cn3 As Integer
                FileGet(freeNum, tmpByts)
                ' Two leading zero bytes mean a big-endian length: 00 00 00 3C gives 60, and those
                ' same four bytes must appear again at 1-based position 85 (60 + 25) for the file
                ' to be _C.
                If tmpByts(0) = 0 AndAlso tmpByts(1) = 0 Then
                    cn3 = tmpByts(0) * 256 ^ 3 + tmpByts(1) * 256 ^ 2 + tmpByts(2) * 256 + tmpByts(3)
                    If cn3 + 28 < fileSize Then
                        Seek(freeNum, cn3 + 25)
                        FileGet(freeNum, tmpByts)
                        If cn3 = tmpByts(0) * 256 ^ 3 + tmpByts(1) * 256 ^ 2 + tmpByts(2) * 256 + tmpByts(3) Then
                            type = MsgFileType.Hex_52444244_C
                        Else : type = MsgFileType.Unknown
                        End If
                    Else : type = MsgFileType.Unknown
                    End If
                ElseIf tmpByts(2) = 0 AndAlso tmpByts(3) = 0 Then
                    ' Two trailing zero bytes mean little-endian: 3C 00 00 00 gives 60, checked
                    ' again at position 85 in the same way before the file is called _D.
                    cn3 = tmpByts(3) * 256 ^ 3 + tmpByts(2) * 256 ^ 2 + tmpByts(1) * 256 + tmpByts(0)
                    If cn3 + 24 < fileSize Then
                        Seek(freeNum, cn3 + 25)
                        FileGet(freeNum, tmpByts)
                        If cn3 = tmpByts(3) * 256 ^ 3 + tmpByts(2) * 256 ^ 2 + tmpByts(1) * 256 + tmpByts(0) Then
                            type = MsgFileType.Hex_52444244_D
                        Else : type = MsgFileType.Unknown
                        End If
                    Else : type = MsgFileType.Unknown
                    End If
                Else : type = MsgFileType.Unknown
                End If
            End If
        Catch ex As Exception
            type = MsgFileType.Unknown
        Finally
            FileClose(freeNum)
        End Try
        Return type
    End Function
    ''' <summary>
    ''' Parses the first record as get_00000000 does, starting after the 4 marker bytes, and accepts
    ''' the file only if the Int32 right after the text is 0; any read failure gives Unknown.
    ''' </summary>
    Private Shared Function test_00000000(fileName As String) As MsgFileType
        Dim freeNum As Integer = FreeFile()
        Dim item As New MsgItem
        Try
            Dim byts() As Byte
            Dim tlv_type As Integer, tlv_length As Integer, speaker As Integer, test_num As Integer
            FileOpen(freeNum, fileName, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            Seek(freeNum, 5)
            FileGet(freeNum, tlv_type)
            FileGet(freeNum, tlv_length)
            tlv_length -= 2
            FileGet(freeNum, speaker)
            Seek(freeNum, Seek(freeNum) + 2)
            ReDim byts(tlv_length - 1)
            FileGet(freeNum, byts)
            byts = ReversalTxtByts(byts)
            item.SendDate = Nothing
            item.SendText = Encoding.Unicode.GetString(byts)
            item.SendText = Emotion.ReplaceEmo(item.SendText)

            FileGet(freeNum, test_num)
            If test_num <> 0 Then
                Return MsgFileType.Unknown
            Else
                Return MsgFileType.Hex_00000000
            End If
        Catch ex As Exception
            Return MsgFileType.Unknown
        Finally
            FileClose(freeNum)
        End Try
    End Function
    ''' <summary>
    ''' Requires a sqlite_sequence table, then picks SQLite_A when a qq_msgHistory table exists.
    ''' Otherwise it checks one mr_friend_ table name: a numeric suffix means SQLite_B and anything
    ''' else SQLite_C. With no such table ExecuteScalar returns Nothing, ToString throws, and the
    ''' result is Unknown.
    ''' </summary>
    Private Shared Function test_SQLite(fileName As String) As MsgFileType
        Dim cn As SQLiteConnection = New SQLiteConnection("Data Source=" & fileName)
        Dim cm As SQLiteCommand = New SQLiteCommand("", cn)
        Dim result As MsgFileType
        Try
            cn.Open()
            cm.CommandText = "select count(*) from sqlite_master where type='table' and tbl_name='sqlite_sequence'"
            If Not cm.ExecuteScalar = 1 Then
                result = MsgFileType.Unknown
                Exit Try
            End If
            cm.CommandText = "select count(*) from sqlite_master where type='table' and tbl_name='qq_msgHistory'"
            If cm.ExecuteScalar = 1 Then
                result = MsgFileType.SQLite_A
            Else
                cm.CommandText = "select name from sqlite_master where type='table'and tbl_name like 'mr_friend_%'"
                Dim tmp As String = cm.ExecuteScalar.ToString.Replace("mr_friend_", "")
                If IsNumeric(tmp) Then
                    result = MsgFileType.SQLite_B
                Else
                    result = MsgFileType.SQLite_C
                End If
            End If
        Catch ex As Exception
            result = MsgFileType.Unknown
        End Try
        If cn.State = ConnectionState.Open Then
            cn.Close()
        End If
        Return result
    End Function
    ''' <summary>
    ''' All three events are raised on the background reader thread, so a handler that touches UI
    ''' has to marshal to the UI thread. Each run ends with either Complete or Fail. The unit of
    ''' Progress depends on the reader: hundreds of rows, records, or 50 KB steps.
    ''' </summary>
    Public Event Complete()
    Public Event Progress(stepNum As Integer, totalNum As Integer)
    Public Event Fail()
End Class
