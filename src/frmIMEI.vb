''' <summary>
''' Asks for the IMEI that a SQLite_C file is scrambled with. OK makes it the key of every
''' following read; Cancel returns through btnCancel's DialogResult and changes nothing.
''' </summary>
Public Class frmIMEI

    ''' <summary>
    ''' 聊天记录文件名, shown so the user sees which file the IMEI is for.
    ''' </summary>
    Public Property FileName() As String
        Get
            Return lblFileName.Text
        End Get
        Set(ByVal value As String)
            lblFileName.Text = value
        End Set
    End Property

    Private Sub btnOK_Click() Handles btnOK.Click
        PhoneQQMsg.IMEI = txtIMEI.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
