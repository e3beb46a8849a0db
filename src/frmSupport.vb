''' <summary>
''' 赞助窗口. Shown modeless at start and from 帮助 > 我要赞助此软件. chkAutoShow is the only place
''' that writes Config/AutoShowSupport, which frmMain_Load reads.
''' </summary>
Public Class frmSupport

    Private Sub frmSupport_Load() Handles MyBase.Load
        ' frmMain_Load has already replaced a value that does not parse with "True".
        chkAutoShow.Checked = Convert.ToBoolean(GetSetting(My.Application.Info.ProductName, "Config", "AutoShowSupport", "True"))
    End Sub

    Private Sub chkAutoShow_CheckedChanged() Handles chkAutoShow.CheckedChanged
        SaveSetting(My.Application.Info.ProductName, "Config", "AutoShowSupport", chkAutoShow.Checked.ToString)
    End Sub

    Private Sub btnClose_Click() Handles btnClose.Click
        Me.Close()
    End Sub
End Class
