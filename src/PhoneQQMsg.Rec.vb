Imports System.Text

Partial Public Class PhoneQQMsg
    ''' <summary>
    ''' Rec has no header: records run from the first byte to the end of the file, numbers
    ''' big-endian. Each record is 4 bytes time (Unix seconds), 1 byte speaker (1 the other party,
    ''' any other value self), 2 bytes text length in bytes, then the text in UTF-16 big-endian.
    ''' </summary>
    Private Sub get_Rec()
        Dim byts() As Byte
        Dim freeNum As Integer = FreeFile()
        Dim fileSize As Long = FileLen(_dataFile)
        Dim item As MsgItem
        Dim speaker As Byte, tlv_length As Integer
        Dim stepflag As Integer = 0, tlv_offset As Long = 0
        Dim stepsize As Integer = 1024 * 50
        Dim totalnum As Integer = Int(fileSize / stepsize)
        Try
            FileOpen(freeNum, _dataFile, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            Do While Not EOF(freeNum)
                item = New MsgItem

                ReDim byts(3)
                FileGet(freeNum, byts)
                item.SendDate = New Date(1970, 1, 1, 8, 0, 0).AddSeconds(byts(0) * 256 ^ 3 + byts(1) * 256 ^ 2 + byts(2) * 256 + byts(3))
                FileGet(freeNum, speaker)
                ReDim byts(1)
                FileGet(freeNum, byts)
                tlv_length = byts(0) * 256 + byts(1)

                ' A record cut off inside its text makes FileGet throw, so the parse ends in Fail
                ' with the records before it kept.
                ReDim byts(tlv_length - 1)
                FileGet(freeNum, byts)
                byts = ReversalTxtByts(byts)
                item.SendText = Encoding.Unicode.GetString(byts)
                item.SendText = Emotion.ReplaceEmo(item.SendText)

                ' The numbers come from the path (get_chatinfo); the file holds no names.
                If speaker = 1 Then
                    item.SendNumber = OtherNumber
                    item.SendName = OtherName
                Else
                    item.SendNumber = SelfNumber
                    item.SendName = SelfName
                End If

                _msgLst.Add(item)
                ' 7 bytes of fixed fields come before the text.
                tlv_offset += 7 + tlv_length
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
    ''' Hex_FFFFFF50, numbers little-endian. The 12-byte header is the signature FF FF FF 50, the
    ''' self number and the other party's number. Records follow to the end of the file: 4 bytes
    ''' sender number, 4 bytes time (Unix seconds), 2 bytes name length and 2 bytes text length in
    ''' bytes, then the name and the text in UTF-16LE.
    ''' </summary>
    Private Sub get_FFFFFF50()
        Dim byts() As Byte
        Dim freeNum As Integer = FreeFile()
        Dim fileSize As Long = FileLen(_dataFile)
        Dim item As MsgItem
        Dim number, time As Integer, name_length, txt_length As Short
        Dim stepflag As Integer = 0, tlv_offset As Long = 12
        Dim stepsize As Integer = 1024 * 50
        Dim totalnum As Integer = Int(fileSize / stepsize)
        Try
            FileOpen(freeNum, _dataFile, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)

            ' get_chatinfo takes no number from this file's name; both come from the header.
            Seek(freeNum, 5)
            FileGet(freeNum, number)
            If number < 0 Then
                _selfNumber = number + 4294967296
            Else
                _selfNumber = number
            End If
            FileGet(freeNum, number)
            If number < 0 Then
                _otherNumber = number + 4294967296
            Else
                _otherNumber = number
            End If

            Do While Not EOF(freeNum)
                item = New MsgItem

                FileGet(freeNum, number)
                If number < 0 Then
                    item.SendNumber = number + 4294967296
                Else
                    item.SendNumber = number
                End If
                FileGet(freeNum, time)
                item.SendDate = New Date(1970, 1, 1, 8, 0, 0).AddSeconds(time)
                FileGet(freeNum, name_length)
                FileGet(freeNum, txt_length)

                ReDim byts(name_length - 1)
                FileGet(freeNum, byts)
                item.SendName = Encoding.Unicode.GetString(byts).Replace(Chr(0), "")
                ReDim byts(txt_length - 1)
                FileGet(freeNum, byts)
                item.SendText = Encoding.Unicode.GetString(byts)
                item.SendText = Emotion.ReplaceEmo(item.SendText)

                _msgLst.Add(item)
                tlv_offset += 12 + name_length + txt_length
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
    Private Shared Function test_Rec(fileName As String) As MsgFileType
        Dim freeNum As Integer = FreeFile()
        Dim byts() As Byte, speaker As Byte, tlv_length As Integer, item As New MsgItem
        Try
            FileOpen(freeNum, fileName, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            ReDim byts(3)
            FileGet(freeNum, byts)
            item.SendDate = New Date(1970, 1, 1, 8, 0, 0).AddSeconds(byts(0) * 256 ^ 3 + byts(1) * 256 ^ 2 + byts(2) * 256 + byts(3))
            FileGet(freeNum, speaker)
            ReDim byts(1)
            FileGet(freeNum, byts)
            tlv_length = byts(0) * 256 + byts(1)
            ReDim byts(tlv_length - 1)
            FileGet(freeNum, byts)
            byts = ReversalTxtByts(byts)
            item.SendText = Encoding.Unicode.GetString(byts)
            item.SendText = Emotion.ReplaceEmo(item.SendText)

            ' A decoded date before 2005, or a NUL in the text, rejects the layout.
            If item.SendDate < #1/1/2005# Then Return MsgFileType.Unknown

            If IsText(item.SendText) = False Then Return MsgFileType.Unknown

            Return MsgFileType.Rec
        Catch ex As Exception
            Return MsgFileType.Unknown
        Finally
            FileClose(freeNum)
        End Try
    End Function
    Private Shared Function test_FFFFFF50(fileName As String) As MsgFileType
        Dim freeNum As Integer = FreeFile()
        Dim byts() As Byte, time As Integer, name_length, txt_length As Short, item As New MsgItem
        Try
            FileOpen(freeNum, fileName, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            ' Position 17 (1-based) skips the 12-byte header and the first sender number.
            Seek(freeNum, 17)
            FileGet(freeNum, time)
            item.SendDate = New Date(1970, 1, 1, 8, 0, 0).AddSeconds(time)
            FileGet(freeNum, name_length)
            FileGet(freeNum, txt_length)
            ReDim byts(name_length - 1)
            FileGet(freeNum, byts)
            ReDim byts(txt_length - 1)
            FileGet(freeNum, byts)
            item.SendText = Encoding.Unicode.GetString(byts)
            item.SendText = Emotion.ReplaceEmo(item.SendText)

            If item.SendDate < #1/1/2005# Then Return MsgFileType.Unknown

            If IsText(item.SendText) = False Then Return MsgFileType.Unknown

            Return MsgFileType.Hex_FFFFFF50
        Catch ex As Exception
            Return MsgFileType.Unknown
        Finally
            FileClose(freeNum)
        End Try
    End Function
End Class
