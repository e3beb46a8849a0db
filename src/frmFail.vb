''' <summary>
''' Shown by LoadChatFile for a file of no known layout. btnOK closes it through its DialogResult,
''' and the file already open stays loaded.
''' </summary>
Public Class frmFail

End Class
