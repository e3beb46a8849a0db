''' <summary>
''' 关于软件. Name and version come from the assembly, so they follow the project's Product and
''' Version. btnClose closes it through its DialogResult.
''' </summary>
Public Class frmAbout

    Private Sub frmAbout_Load() Handles MyBase.Load
        lblProduct.Text = My.Application.Info.ProductName
        lblVersion.Text = "版本 " & My.Application.Info.Version.ToString
    End Sub
End Class
