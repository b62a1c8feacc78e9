' The file and HTML helpers AdvancedLogger offers its callers as sg_IO and sg_HTML.
Partial Public Class IOHelpers
    Public Function File_Exists(path As String) As Boolean
        Return IO.File.Exists(path)
    End Function
End Class

Partial Public Class HtmlFuncs
    ''' <summary>A first-level heading in the "bad" (error) style, to append further HTML to.</summary>
    Public Function H1_Bad(text As String) As Text.StringBuilder
        Return New Text.StringBuilder("<H1 CLASS=""bad"">" & text & "</H1>" & vbCrLf)
    End Function
End Class
