''' <summary>
''' 搜索指定目录. Lists the chat record files under a folder; a double-click opens one in the
''' owner, the main window that shows this form with Show(Me).
''' </summary>
Public Class frmFile

    Private Sub btnBrowse_Click() Handles btnBrowse.Click
        If FolderBrowserDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SearchFolder(FolderBrowserDialog1.SelectedPath)
        End If
    End Sub

    ''' <summary>
    ''' Lists every file under folder, subfolders included, whose layout is known. A file that
    ''' GetFileType cannot read (in use, no access) is skipped.
    ''' </summary>
    Public Sub SearchFolder(ByVal folder As String)
        txtFolder.Text = folder
        lstFiles.Items.Clear()
        Me.Cursor = Cursors.WaitCursor
        lstFiles.BeginUpdate()
        For Each fName As String In IO.Directory.GetFiles(folder, "*", IO.SearchOption.AllDirectories)
            Dim type As MsgFileType
            Try
                type = PhoneQQMsg.GetFileType(fName)
            Catch ex As Exception
                type = MsgFileType.Unknown
            End Try
            If type <> MsgFileType.Unknown Then
                lstFiles.Items.Add(fName).SubItems.Add(type.ToString)
            End If
        Next
        lstFiles.EndUpdate()
        Me.Cursor = Cursors.Default
        lblInfo.Text = "找到" & lstFiles.Items.Count.ToString & "个聊天记录文件，双击打开。"
    End Sub

    Private Sub lstFiles_DoubleClick() Handles lstFiles.DoubleClick
        If lstFiles.SelectedItems.Count = 1 Then
            CType(Owner, frmMain1_2).LoadChatFile(lstFiles.SelectedItems(0).Text)
        End If
    End Sub
End Class
