Imports System.Drawing

''' <summary>
''' Drives frmMain1_2 end to end on files built on disk. OpenRecord writes 45 Hex_00000000 records,
''' opens them through LoadChatFile and pumps the message loop through WaitFor until the first page
''' is drawn. The paging, show-all, colour and culture tests all start from that form. The contact
''' test instead builds a SQLite_B file with two friend tables, and the text-size test needs no file
''' at all. Each test closes its form at the end.
''' </summary>
Public Class MainWindowTests

    ''' <summary>
    ''' Opens a Hex_00000000 record of 45 messages (self 10001, other 20002; even ones from the
    ''' other party, the first with Chinese text and an emotion code) and waits for page 1.
    ''' </summary>
    Private Shared Function OpenRecord() As frmMain1_2
        LoadDataFiles()
        ' The folder "10001" and the file name "20002" give the self and other numbers, because
        ' the records carry none.
        Dim file As String = IO.Path.Combine(NewFolder("10001", "db"), "20002.db")
        Dim data As New List(Of Byte)
        For i As Integer = 0 To 44
            Dim body() As Byte = System.Text.Encoding.BigEndianUnicode.GetBytes(If(i = 0, "你好" & ChrW(20) & ChrW(14), "消息" & i))
            data.AddRange({0, 0, 0, 0})
            data.AddRange(BitConverter.GetBytes(body.Length + 18))
            data.AddRange(BitConverter.GetBytes(body.Length + 2))
            ' Speaker flag 1 on even i makes messages 0, 2, 4 and so on come from the other party,
            ' so the box opens with "20002".
            data.AddRange(BitConverter.GetBytes(If(i Mod 2 = 0, 1, 0)))
            data.AddRange({0, 0})
            data.AddRange(body)
            data.AddRange({0, 0, 0, 0})
        Next
        IO.File.WriteAllBytes(file, data.ToArray)
        Dim f As New frmMain1_2
        f.Show()
        f.LoadChatFile(file)
        ' Both the count label and the drawn text must be set before the form is handed back;
        ' either one alone can show up first.
        WaitFor(Function() f.sLbl2.Text = "总记录数=45条" AndAlso f.RichTextBox1.Text <> "")
        Return f
    End Function

    Private Shared Sub WaitFor(condition As Func(Of Boolean))
        Dim limit As Date = Date.Now.AddSeconds(20)
        ' The condition is polled about every 10 ms for up to 20 seconds, and DoEvents lets queued
        ' UI work run in between.
        Do Until condition() OrElse Date.Now > limit
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        ' Rechecking after the loop turns a timeout into a failed assertion instead of a silent
        ' return.
        Assert.True(condition())
    End Sub

    <Fact>
    Public Sub RecordIsPagedAndButtonsLeadOnlyWhereThereIsAPage()
        Dim f As frmMain1_2 = OpenRecord()
        ' 45 messages give three pages, and message 20 first appears on page 2.
        Assert.Equal(3, f.tCbo页码.Items.Count)
        Assert.Equal(1, f.PageIndex)
        Assert.False(f.tBtn上一页.Enabled)
        f.mnu下一页.PerformClick()
        Assert.Equal(2, f.PageIndex)
        Assert.True(f.tBtn上一页.Enabled And f.mnu下一页.Enabled)
        Assert.Contains("消息20", f.RichTextBox1.Text)
        f.mnu末页.PerformClick()
        ' SelectedIndex counts from 0, so index 2 is the third and last page.
        Assert.Equal(2, f.tCbo页码.SelectedIndex)
        Assert.False(f.tBtn下一页.Enabled Or f.mnu下一页.Enabled)
        f.tBtn上一页.PerformClick()
        ' Setting the combo directly moves pages just as the buttons do, and PageIndex counts from
        ' 1.
        f.tCbo页码.SelectedIndex = 2
        Assert.Equal(3, f.PageIndex)
        f.mnu首页.PerformClick()
        Assert.Equal(1, f.PageIndex)
        Assert.DoesNotContain("消息20", f.RichTextBox1.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub ShowsAllThenByPagesAgainWithTheMenuTicked()
        Dim f As frmMain1_2 = OpenRecord()
        Assert.True(f.mnu分页显示.Checked)
        Assert.False(f.mnu全部显示.Checked)
        f.mnu全部显示.PerformClick()
        WaitFor(Function() f.RichTextBox1.Text.Contains("消息44"))
        Assert.True(f.mnu全部显示.Checked)
        ' In show-all mode every paging control is disabled.
        Assert.False(f.tCbo页码.Enabled Or f.tBtn下一页.Enabled Or f.mnu首页.Enabled)
        f.tBtn分页切换.PerformClick()
        Assert.True(f.mnu分页显示.Checked)
        ' The toggle button's caption names the mode it switches to.
        Assert.Equal("全部显示", f.tBtn分页切换.Text)
        Assert.True(f.tCbo页码.Enabled And f.tBtn下一页.Enabled)
        Assert.DoesNotContain("消息44", f.RichTextBox1.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub ShowsChineseTextInTheSendersColours()
        Dim f As frmMain1_2 = OpenRecord()
        Dim box As RichTextBox = f.RichTextBox1
        Assert.StartsWith("20002 " & vbLf & "你好[表情=微笑]" & vbLf, box.Text)
        box.Select(box.Text.IndexOf("你好"), 2)
        ' The other party's text is green; message 1 has odd i and so comes from self, drawn in
        ' red.
        Assert.Equal(Color.FromArgb(0, 128, 0).ToArgb, box.SelectionColor.ToArgb)
        box.Select(box.Text.IndexOf("消息1"), 3)
        Assert.Equal(Color.FromArgb(255, 0, 0).ToArgb, box.SelectionColor.ToArgb)
        ' Page 1 again where the ANSI code page is not 936.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' Page 1 is redrawn under en-US, and the Chinese text must still come through intact.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        Try
            f.mnu下一页.PerformClick()
            f.mnu首页.PerformClick()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.StartsWith("20002 " & vbLf & "你好[表情=微笑]" & vbLf, box.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub ContactWithNoMessagesLeavesNoPageOfTheLastOne()
        LoadDataFiles()
        Dim file As String = IO.Path.Combine(NewFolder(), "10001.db")
        Using cn As New Data.SQLite.SQLiteConnection("Data Source=" & file), cm As New Data.SQLite.SQLiteCommand("", cn)
            cn.Open()
            For Each other As String In {"20002", "30003"}
                cm.CommandText = "create table mr_friend_" & other & "(_id integer primary key autoincrement, senderuin integer, msg text, time integer)"
                cm.ExecuteNonQuery()
            Next
            cm.CommandText = "insert into mr_friend_20002(senderuin, msg, time) values(20002, '你好', 0)"
            cm.ExecuteNonQuery()
        End Using
        Dim f As New frmMain1_2
        f.Show()
        f.LoadChatFile(file)
        f.tCboOther.SelectedIndex = 0
        WaitFor(Function() f.RichTextBox1.Text.Contains("你好"))
        ' JoinRead waits, through the private _QQMsg field, until the first contact's read
        ' finishes, so reopening cannot race it.
        JoinRead(GetType(frmMain1_2).GetField("_QQMsg", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
        ' Opened again, nothing is picked yet, so the export holds none of the last messages.
        f.LoadChatFile(file)
        Dim rtf As RTFDocment = GetType(frmMain1_2).GetField("rtf", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
        Assert.DoesNotContain("\u20320?", rtf.sb.ToString)
        f.tCboOther.SelectedIndex = 1
        ' A friend table with no rows gives a count of zero and an empty box.
        WaitFor(Function() f.sLbl2.Text = "总记录数=0条" AndAlso f.RichTextBox1.Text = "")
        f.Close()
    End Sub

    <Fact>
    Public Sub TextSizeItemsTickAsChosen()
        Dim f As New frmMain1_2
        f.Show()
        ' After each click, only the clicked size item is ticked.
        For Each item As ToolStripMenuItem In {f.mnu最大, f.mnu较大, f.mnu较小, f.mnu正常}
            item.PerformClick()
            For Each other As ToolStripMenuItem In f.mnu字号.DropDownItems
                Assert.Equal(other Is item, other.Checked)
            Next
        Next
        f.Close()
    End Sub

End Class
