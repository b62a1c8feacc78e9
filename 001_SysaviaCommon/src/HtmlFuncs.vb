' Removes HTML-like tags with a regex, including an unclosed trailing tag.
Imports System.Text.RegularExpressions

Public Class HtmlFuncs
    Public Shared Function StripHTMLTags(ByVal html As String) As String
        Return Regex.Replace(html, "<[^>]*(>|$)", "")
    End Function
End Class
