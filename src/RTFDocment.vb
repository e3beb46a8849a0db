Public Class RTFDocment
    Public sb As New Text.StringBuilder

    Sub New()
        ' The header sets code page 936 and a GB2312 font, so each \'xx pair below is one byte in
        ' that code page.
        sb.AppendLine("{\rtf1\ansi\ansicpg936\deff0\deflang1033\deflangfe2052{\fonttbl{\f0\fnil\fcharset134 \'cb\'ce\'cc\'e5;}}")
        sb.AppendLine("{\colortbl ;\red255\green0\blue0;\red0\green128\blue0;\red0\green0\blue0;}")
        sb.Append("{\*\generator Msftedit 5.41.15.1515;}\viewkind4\uc1\pard\lang2052\b\f0\fs24")
    End Sub

    Public Sub AppendText(text As String, cf As String)
        ' Text is split on CR only, so the LF of a CRLF starts the next line and is written as is.
        Dim blines = text.Split(Chr(13))
        Dim d As Integer
        For Each line As String In blines
            Dim chars() As Char = line.ToCharArray
            ' cf holds RTF control words that format each line.
            sb.Append(cf & " ")

            For Each c As Char In chars
                d = AscW(c)
                ' Zero characters are dropped.
                If d < 128 AndAlso d > 0 Then
                    ' Braces and backslashes are RTF control characters and must be escaped.
                    If c = "{"c Or c = "}"c Or c = "\" Then
                        sb.Append("\")
                    End If
                    sb.Append(c)
                ElseIf d <> 0 Then
                    ' Any other character is written as \uN? with N the signed 16-bit Unicode
                    ' value, whatever the system code page, so 中 (&H4E2D) gives \u20013? and 马
                    ' (&H9A6C) gives \u-25940?; \uc1 in the header makes readers skip the "?".
                    If d > 32767 Then d -= 65536
                    sb.Append("\u" & d.ToString & "?") 'Unicode字符，处理Rtf编码
                End If
            Next
            sb.AppendLine("\par")
        Next
    End Sub

    ''' <summary>
    ''' This closes the group opened in the header; call it once, after the last AppendText.
    ''' </summary>
    Public Sub Complete()
        sb.Append("}")
    End Sub

End Class
