' Main window of a chat-record viewer. A file is opened into a PhoneQQMsg, which reads its
' messages and reports back through the Complete, Fail and Progress events. Each handler hands the
' work to the UI thread with Invoke. Complete splits MsgLst into pages and renders either one page
' or every message into RichTextBox1 through an RTFDocment. The PageIndex and PageView setters
' hold the display state: they keep buttons, menu items and the page combo in step and trigger
' rendering. The rtf field is shared by every render and by export, so export saves whatever was
' built last. The expected order is LoadChatFile, then GetMsg (called directly or through the
' contact combos), then Complete, CreatePage and a render.
Imports System.Text
Imports System.Threading

Public Class frmMain1_2

    ''' <summary>
    ''' Each ShowMsg replaces this with a new document, and LoadChatFile resets it, so it always
    ''' reflects the last render.
    ''' </summary>
    Private rtf As New RTFDocment
    ''' <summary>
    ''' 保存QQ号码在内部聊天记录
    ''' </summary>
    Private WithEvents QQMsg As PhoneQQMsg

    ''' <summary>
    ''' Messages per page; with 45 messages there are pages 1 to 3, and page 3 holds indexes 40 to
    ''' 44.
    ''' </summary>
    Private _pageRecords As Integer = 20
    Private _pageIndex As Integer
    Private _pageCount As Integer
    ''' <summary>
    ''' True means one page is shown at a time; False means all messages are shown in one document.
    ''' </summary>
    Private _pageview As Boolean = True

    ''' <summary>
    ''' 当前页码
    ''' </summary>
    Public Property PageIndex() As Integer
        Get
            Return _pageIndex
        End Get
        Set(ByVal value As Integer)
            ' Only a real change renders and syncs the combo. The enabled-state updates below run
            ' on every assignment, so assigning the current value just refreshes the buttons.
            If value <> _pageIndex Then
                _pageIndex = value
                If _pageview = True Then
                    ShowMsg(_pageIndex)
                End If
                ' Setting SelectedIndex raises tCbo页码_SelectedIndexChanged, which calls back into
                ' this setter with the same value and so stops at the check above; a PageIndex of
                ' 0 gives index -1, which clears the selection.
                If tCbo页码.SelectedIndex <> _pageIndex - 1 Then
                    tCbo页码.SelectedIndex = _pageIndex - 1
                End If
            End If
            If _pageIndex <= 1 Then
                tBtn上一页.Enabled = False
                mnu上一页.Enabled = False
            Else
                tBtn上一页.Enabled = True
                mnu上一页.Enabled = True
            End If
            ' With no pages (PageCount 0, PageIndex 0) both the previous and next controls end up
            ' disabled.
            If _pageIndex >= PageCount Then
                tBtn下一页.Enabled = False
                mnu下一页.Enabled = False
            Else
                tBtn下一页.Enabled = True
                mnu下一页.Enabled = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' 总页数
    ''' </summary>
    Public ReadOnly Property PageCount() As Integer
        Get
            Return _pageCount
        End Get
    End Property

    Public Property PageView() As Boolean
        Get
            Return _pageview
        End Get
        Set(ByVal value As Boolean)
            If value <> _pageview Then
                _pageview = value
                If _pageview = True Then
                    mnu分页显示.Checked = True
                    mnu全部显示.Checked = False
                    tBtn分页切换.Text = "全部显示"
                    tCbo页码.Enabled = True
                    mnu首页.Enabled = True
                    mnu末页.Enabled = True
                    ' Reassigning the same value does not render, but it recomputes the
                    ' previous/next enabled states that the other branch switched off; the ShowMsg
                    ' call below does the rendering.
                    PageIndex = PageIndex
                    ShowMsg(_pageIndex)
                Else
                    mnu分页显示.Checked = False
                    mnu全部显示.Checked = True
                    tBtn分页切换.Text = "分页显示"
                    tCbo页码.Enabled = False
                    tBtn上一页.Enabled = False
                    tBtn下一页.Enabled = False
                    mnu首页.Enabled = False
                    mnu末页.Enabled = False
                    mnu上一页.Enabled = False
                    mnu下一页.Enabled = False
                    ShowMsg()
                End If
            End If
        End Set
    End Property

    Private Sub mnu导出当前记录_Click() Handles mnu导出当前记录.Click, tBtn导出.Click
        If Not QQMsg Is Nothing Then
            Dim fName As String
            ' Numbers below 10000 on either side fall back to the placeholder file name.
            If QQMsg.SelfNumber >= 10000 AndAlso QQMsg.OtherNumber >= 10000 Then
                fName = QQMsg.SelfNumber.ToString & "_" & QQMsg.OtherNumber.ToString & ".rtf"
            Else
                fName = "未命名.rtf"
            End If

            Using sfd As New SaveFileDialog
                sfd.Title = "导出当前记录"
                sfd.Filter = "RTF文件|*.rtf"
                sfd.FileName = fName
                If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' Saves the document last put in the box, so in paged mode only the current
                    ' page is exported. Mono's SaveFile writes Chinese as broken \'hhhh escapes.
                    IO.File.WriteAllText(sfd.FileName, rtf.sb.ToString)
                End If
            End Using
        End If
    End Sub

    Private Sub mnu退出程序_Click() Handles mnu退出程序.Click
        Application.Exit()
    End Sub

    Private Sub mnu打开聊天记录文件_Click() Handles mnu打开聊天记录文件.Click, tBtn打开.Click
        Using ofd As New OpenFileDialog
            ofd.Title = "打开聊天记录文件"
            ofd.Filter = "所有文件|*"
            If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
                LoadChatFile(ofd.FileName)
            End If
        End Using
    End Sub


    ''' <summary>
    ''' 打开聊天记录文件
    ''' </summary>
    Public Sub LoadChatFile(ByVal fileName As String)
        ' The new reader stays local until the type check passes, so an unrecognised file leaves
        ' the current record and display untouched.
        Dim newMsg As PhoneQQMsg = New PhoneQQMsg(fileName)

        If newMsg.FileType = MsgFileType.Unknown Then
            frmFail.ShowDialog(Me)
            Exit Sub
        End If

        ' Assigning the WithEvents field moves the event handlers to the new reader; events from
        ' the previous reader no longer reach this form.
        QQMsg = newMsg

        RichTextBox1.Clear()
        ' The export writes rtf, so the last file's document is emptied with the box.
        rtf = New RTFDocment
        rtf.Complete()
        tCbo页码.Items.Clear()
        tCboSelf.Items.Clear()
        tCboOther.Items.Clear()

        ' Re-enables the controls that a cancelled SQLite_C load turns off, but only in paged
        ' mode.
        If _pageview = True Then
            mnu文档.Enabled = True
            tBtn上一页.Enabled = True
            tBtn下一页.Enabled = True
            tCbo页码.Enabled = True
        End If

        ' File types up to Hex_52444244_D are read at once. Higher types wait for a contact to
        ' be picked in tCboOther.
        If QQMsg.FileType <= MsgFileType.Hex_52444244_D Then
            tLbl3.Visible = False
            tCboSelf.Visible = False
            tLbl4.Visible = False
            tCboOther.Visible = False
            ' Results arrive later through the Complete or Fail event rather than from this call.
            QQMsg.GetMsg()
        Else
            Select Case QQMsg.FileType
                Case MsgFileType.SQLite_A
                    ' SQLite_A needs the own number picked first; that choice fills tCboOther
                    ' through tCboSelf_SelectedIndexChanged.
                    tCboSelf.Items.AddRange(QQMsg.GetSelf)
                    tLbl3.Visible = True
                    tCboSelf.Visible = True
                Case MsgFileType.SQLite_B
                    tCboOther.Items.AddRange(QQMsg.GetOther)
                Case MsgFileType.SQLite_C
                    ' SQLite_C lists contacts only after frmIMEI returns OK; on cancel the
                    ' document controls are disabled and the contact combo stays hidden.
                    frmIMEI.FileName = fileName
                    If frmIMEI.ShowDialog = Windows.Forms.DialogResult.OK Then
                        tCboOther.Items.AddRange(QQMsg.GetOther)
                    Else
                        mnu文档.Enabled = False
                        tBtn上一页.Enabled = False
                        tBtn下一页.Enabled = False
                        tCbo页码.Enabled = False
                        Exit Sub
                    End If
            End Select
            tLbl4.Visible = True
            tCboOther.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' 分页
    ''' </summary>
    Public Sub CreatePage()
        ' Resetting the fields directly skips the PageIndex setter, so nothing renders here, and
        ' the later selection of page 1 counts as a change and does render.
        _pageCount = 0
        _pageIndex = 0
        tCbo页码.Items.Clear()
        If QQMsg.MsgLst.Count > 0 Then
            ' One page per step of _pageRecords: for 45 messages i takes the values 0, 20 and 40,
            ' giving 3 pages.
            For i As Integer = 0 To QQMsg.MsgLst.Count - 1 Step _pageRecords
                _pageCount += 1
                tCbo页码.Items.Add(_pageCount.ToString)
            Next
        End If
    End Sub

    ''' <summary>
    ''' 分页显示
    ''' </summary>
    ''' <param name="page">页码</param>
    Public Sub ShowMsg(ByVal page As Integer)

        If QQMsg Is Nothing Then
            Exit Sub
        Else
            rtf = New RTFDocment
            ' A page outside 1..PageCount, including 0 when there are no pages, leaves the box as
            ' it was.
            If page >= 1 And page <= PageCount Then
                Dim firstIndex As Integer = (page - 1) * _pageRecords
                ' For page 3 of 45 messages, firstIndex is 40 and lastIndex 59 is clamped to 44.
                Dim lastIndex As Integer = page * _pageRecords - 1
                If lastIndex > QQMsg.MsgLst.Count - 1 Then
                    lastIndex = QQMsg.MsgLst.Count - 1
                End If
                Dim rtfColor As String
                For i As Integer = firstIndex To lastIndex
                    With QQMsg.MsgLst(i)
                        ' The first matching case wins: the own number gets colour 1, the contact
                        ' gets 2 and any other sender gets 3, so if both numbers are equal every
                        ' message gets colour 1.
                        Select Case .SendNumber
                            Case QQMsg.SelfNumber
                                rtfColor = "\cf1"
                            Case QQMsg.OtherNumber
                                rtfColor = "\cf2"
                            Case Else
                                rtfColor = "\cf3"
                        End Select
                        rtf.AppendText(.ToString, rtfColor)
                    End With
                Next

                rtf.Complete()
                RichTextBox1.Rtf = rtf.sb.ToString
                RichTextBox1.SelectionStart = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' 全部显示
    ''' </summary>
    Public Sub ShowMsg()
        If QQMsg Is Nothing Then
            Exit Sub
        Else

            sPgb1.Value = 0

            ' The whole document is built here on the UI thread; only the handoff to RichTextBox1
            ' goes through the worker thread.
            rtf = New RTFDocment
            Dim rtfColor As String
            For i As Integer = 0 To QQMsg.MsgLst.Count - 1
                With QQMsg.MsgLst(i)
                    Select Case .SendNumber
                        Case QQMsg.SelfNumber
                            rtfColor = "\cf1"
                        Case QQMsg.OtherNumber
                            rtfColor = "\cf2"
                        Case Else
                            rtfColor = "\cf3"
                    End Select
                    rtf.AppendText(.ToString, rtfColor)
                End With
            Next
            rtf.Complete()

            ' The worker only calls Invoke, so the Rtf assignment still runs on the UI thread,
            ' while ShowMsg itself returns without waiting for it.
            Dim th As New Threading.Thread(AddressOf bgShowMsg)
            th.Start(rtf.sb)

        End If
    End Sub

    Public Delegate Sub dSetRTF(ByVal sb As StringBuilder)

    Private Sub bgShowMsg(ByVal sb As StringBuilder)
        Dim dSR As New dSetRTF(AddressOf SetRTF)
        ' Invoke blocks this worker until SetRTF has finished on the UI thread.
        Invoke(dSR, sb)
    End Sub

    Private Sub SetRTF(ByVal sb As StringBuilder)
        RichTextBox1.Rtf = sb.ToString
        RichTextBox1.SelectionStart = 0
    End Sub

    Private Sub frmMain_Load() Handles MyBase.Load
        ' The emotion and character tables are read from files next to the executable before any
        ' record is opened.
        Emotion.ReadEmotion(Application.StartupPath & "\表情代码.txt")
        HighFreChar.ReadChars(Application.StartupPath & "\2500.txt")

        RichTextBox1.AllowDrop = True
        PageView = True

        Dim bAutoShowSupport As Boolean = True
        Try
            ' An unparseable stored value is rewritten as "True", and because the local default
            ' stays True, the support window is shown.
            bAutoShowSupport = Convert.ToBoolean(GetSetting(My.Application.Info.ProductName, "Config", "AutoShowSupport", "True"))
        Catch ex As Exception
            SaveSetting(My.Application.Info.ProductName, "Config", "AutoShowSupport", "True")
        End Try

        If bAutoShowSupport = True Then
            frmSupport.Show(Me)
        End If
    End Sub

    Private Sub mnu关于_Click() Handles mnu关于软件.Click
        frmAbout.ShowDialog()
    End Sub

    Private Sub tCbo页码_SelectedIndexChanged() Handles tCbo页码.SelectedIndexChanged
        ' After the items are cleared SelectedIndex is -1, which gives p = 0.
        Dim p As Integer = tCbo页码.SelectedIndex + 1
        If PageIndex <> p Then
            PageIndex = p
        End If
    End Sub

    Private Sub tBtn分页切换_Click() Handles tBtn分页切换.Click
        PageView = Not (PageView)
    End Sub

    Private Sub mnu全部显示_Click() Handles mnu全部显示.Click
        PageView = False
    End Sub

    Private Sub mnu分页显示_Click() Handles mnu分页显示.Click
        PageView = True
    End Sub

    Private Sub mnu首页_Click() Handles mnu首页.Click
        If PageCount > 0 Then
            PageIndex = 1
        End If
    End Sub

    Private Sub mnu上一页_Click() Handles mnu上一页.Click, tBtn上一页.Click
        If PageIndex > 1 Then
            PageIndex -= 1
        End If
    End Sub

    Private Sub mnu下一页_Click() Handles mnu下一页.Click, tBtn下一页.Click
        If PageIndex < PageCount Then
            PageIndex += 1
        End If
    End Sub

    Private Sub mnu末页_Click() Handles mnu末页.Click
        ' With no pages this sets PageIndex to 0, which clears the combo selection and disables
        ' both previous and next.
        PageIndex = PageCount
    End Sub

    Private Sub mnu使用帮助_Click() Handles mnu使用帮助.Click
        Dim fName As String = IO.Path.Combine(Application.StartupPath, "使用帮助.pdf")
        If FileIO.FileSystem.FileExists(fName) Then
            CommonFunction.OpenWithShell(fName)
        Else
            MsgBox("找不到 使用帮助.pdf", MsgBoxStyle.Information)
        End If

    End Sub

    Private Sub mnu较小_Click() Handles mnu较小.Click
        RichTextBox1.ZoomFactor = 0.8
        mnu较小.Checked = True
        mnu正常.Checked = False
        mnu较大.Checked = False
        mnu最大.Checked = False
    End Sub

    Private Sub mnu正常_Click() Handles mnu正常.Click
        RichTextBox1.ZoomFactor = 1
        mnu较小.Checked = False
        mnu正常.Checked = True
        mnu较大.Checked = False
        mnu最大.Checked = False
    End Sub

    Private Sub mnu较大_Click() Handles mnu较大.Click
        RichTextBox1.ZoomFactor = 1.5
        mnu较小.Checked = False
        mnu正常.Checked = False
        mnu较大.Checked = True
        mnu最大.Checked = False
    End Sub

    Private Sub mnu最大_Click() Handles mnu最大.Click
        RichTextBox1.ZoomFactor = 2
        mnu较小.Checked = False
        mnu正常.Checked = False
        mnu较大.Checked = False
        mnu最大.Checked = True
    End Sub

    Private Sub RichTextBox1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles RichTextBox1.DragDrop
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) Then

            Dim fs() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())

            ' Only a single dropped file is accepted; several files at once only produce a
            ' message.
            If fs.GetLength(0) = 1 Then
                LoadChatFile(fs(0))
            Else
                MsgBox("一次只能接受一个文件！", MsgBoxStyle.Information)
            End If
        End If
    End Sub

    Private Sub RichTextBox1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles RichTextBox1.DragEnter
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) Then
            ' Without this effect the box would not receive a DragDrop for files.
            e.Effect = DragDropEffects.All
        End If
    End Sub

    Private Sub mnu搜索指定目录_Click() Handles mnu搜索指定目录.Click
        frmFile.Show(Me)
    End Sub

    Private Sub QQMsg_Complete() Handles QQMsg.Complete
        Dim dlg As New dComplete(AddressOf Complete)
        ' The reader may raise events from another thread; Invoke runs Complete on the UI thread
        ' and holds the raiser until it returns.
        Invoke(dlg)
    End Sub

    Private Sub Complete()
        sLbl2.Text = "总记录数=" & QQMsg.MsgLst.Count.ToString & "条"
        sPgb1.Value = 0

        ' Paged mode renders by selecting index 0. That raises tCbo页码_SelectedIndexChanged,
        ' which sets PageIndex = 1. With no pages the empty list is rendered whole, which clears
        ' the last contact's page from the box and from the export.
        CreatePage()
        If PageView = True AndAlso PageCount > 0 Then
            tCbo页码.SelectedIndex = 0
        Else
            ShowMsg()
        End If
    End Sub

    Private Sub QQMsg_Fail() Handles QQMsg.Fail
        MsgBox("读取时发现未知数据，不能继续向后读取！", MsgBoxStyle.Exclamation, "读取中止")

        ' After a read error, whatever was read before the stop is still paged and shown as on a
        ' normal finish.
        Dim dlg As New dComplete(AddressOf Complete)
        Invoke(dlg)
    End Sub

    Private Sub QQMsg_Progress(ByVal stepNum As Integer, ByVal totalNum As Integer) Handles QQMsg.Progress
        Dim dlg As New dSetProgress(AddressOf setProgress)
        Invoke(dlg, New Object() {stepNum, totalNum})
    End Sub

    Public Delegate Sub dComplete()

    Public Delegate Sub dSetProgress(ByVal stepNum As Integer, ByVal totalNum As Integer)

    Private Sub setProgress(ByVal stepNum As Integer, ByVal totalNum As Integer)
        sPgb1.Maximum = totalNum
        sPgb1.Value = stepNum
        ' Shown as a whole percentage, for example 1 of 4 steps gives "25%".
        sLbl2.Text = (stepNum / totalNum).ToString("#%")
    End Sub


    Private Sub tCboOther_SelectedIndexChanged() Handles tCboOther.SelectedIndexChanged
        If Not QQMsg Is Nothing Then
            Dim o As String = tCboOther.Text
            ' Numeric text is read as a UInt32 contact number. SQLite_A also needs the number in
            ' tCboSelf, and any other text goes to the string overload of GetMsg.
            If IsNumeric(o) Then
                If QQMsg.FileType = MsgFileType.SQLite_A Then
                    QQMsg.GetMsg(Convert.ToUInt32(tCboSelf.Text), Convert.ToUInt32(o))
                ElseIf QQMsg.FileType = MsgFileType.SQLite_B OrElse QQMsg.FileType = MsgFileType.SQLite_C Then
                    QQMsg.GetMsg(Convert.ToUInt32(o))
                End If
            Else
                QQMsg.GetMsg(o)
            End If
        End If
    End Sub

    Private Sub tCboSelf_SelectedIndexChanged() Handles tCboSelf.SelectedIndexChanged
        If Not QQMsg Is Nothing Then
            Dim s As String = tCboSelf.Text
            If IsNumeric(s) Then
                ' Changing the own number rebuilds the contact list, so a previously picked
                ' contact has to be picked again.
                tCboOther.Items.Clear()
                tCboOther.Items.AddRange(QQMsg.GetOther(s))
            End If
        End If
    End Sub

    Private Sub mnu软件赞助_Click() Handles mnu软件赞助.Click
        frmSupport.Show(Me)
    End Sub

    Private Sub sLbl1_Click() Handles sLbl1.Click
        CommonFunction.OpenWithShell("http://www.syvivel.net")
    End Sub
End Class
