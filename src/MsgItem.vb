''' <summary>
''' One chat message. ToString gives a header of date, sender number and name, then the text. It
''' leaves out an unset date and a number below 10000, and returns only the text line when the
''' header is empty.
''' </summary>
Public Class MsgItem
    Public SendName As String
    Public SendNumber As UInteger
    Public SendDate As DateTime
    Public SendText As String

    Public Overrides Function ToString() As String
        Dim str As String
        If SendDate <> Nothing Then
            str = SendDate.ToString("yyyy-MM-dd HH:mm:ss ")
        Else
            str = ""
        End If

        If SendNumber >= 10000 Then
            str &= SendNumber.ToString & " "
        End If
        str &= SendName

        If str <> "" Then
            Return str & vbCrLf & SendText & vbCrLf
        Else
            Return SendText & vbCrLf
        End If
    End Function

End Class
