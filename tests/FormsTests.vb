Imports System.Data.SQLite

Public Class FormsTests

    <Fact>
    Public Sub FileSearchListsOnlyChatRecordFiles()
        Dim root As String = NewFolder(), d As String = IO.Path.Combine(root, "10001")
        IO.Directory.CreateDirectory(d)
        ' Four zero bytes, then one Hex_00000000 record (2 bytes of text) and a zero end mark.
        Dim rec(23) As Byte
        rec(8) = 4
        IO.File.WriteAllBytes(IO.Path.Combine(d, "20002.dat"), rec)
        IO.File.WriteAllBytes(IO.Path.Combine(d, "busy.dat"), rec)
        IO.File.WriteAllText(IO.Path.Combine(root, "readme.txt"), "not a chat record")
        Dim f As New frmFile
        f.Show()
        ' A file held open without sharing can't be read by GetFileType and is skipped.
        Using IO.File.Open(IO.Path.Combine(d, "busy.dat"), IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
            f.SearchFolder(root)
        End Using
        Assert.Equal(1, f.lstFiles.Items.Count)
        Assert.Equal(IO.Path.Combine(d, "20002.dat"), f.lstFiles.Items(0).Text)
        Assert.Equal("Hex_00000000", f.lstFiles.Items(0).SubItems(1).Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub IMEIOkKeysTheSQLiteCRead()
        Dim db As String = IO.Path.Combine(NewFolder(), "10001.db")
        Using cn As New SQLiteConnection("Data Source=" & db)
            cn.Open()
            Dim cm As New SQLiteCommand("create table t(id integer primary key autoincrement);create table mr_friend_abc(senderuin,msg,time);insert into mr_friend_abc(msg,time) values(@m,0)", cn)
            ' IMEI "12" gives the keys &H31 and &H32, which turn "pq" into "AC".
            cm.Parameters.AddWithValue("@m", "pq")
            cm.ExecuteNonQuery()
        End Using
        Dim d As New frmIMEI
        d.FileName = db
        d.Show()
        d.txtIMEI.Text = "12"
        d.btnOK.PerformClick()
        Assert.Equal(DialogResult.OK, d.DialogResult)
        d.Close()
        Dim m As New PhoneQQMsg(db)
        Assert.Equal(MsgFileType.SQLite_C, m.FileType)
        Dim failed As Boolean = Read(m, Sub() m.GetMsg("abc"))
        PhoneQQMsg.IMEI = "111111111111111"
        Assert.False(failed)
        Assert.Equal("AC", m.MsgLst(0).SendText)
    End Sub

    <Fact>
    Public Sub SupportCheckBoxTurnsOffShowingAtStart()
        Dim s As New frmSupport
        s.Show()
        s.chkAutoShow.Checked = False
        s.Close()
        ' Opened again (帮助 menu), the window shows the setting and leaves it off.
        s = New frmSupport
        s.Show()
        Try
            Assert.False(s.chkAutoShow.Checked)
            Dim f As New frmMain1_2
            f.Show()
            Application.DoEvents()
            Assert.Empty(f.OwnedForms)
            f.Close()
        Finally
            s.chkAutoShow.Checked = True
            s.Close()
        End Try
    End Sub

End Class
