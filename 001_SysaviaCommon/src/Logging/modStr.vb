Imports System.Text

Namespace Logging
''' <summary>String helpers that build the HTML of the log reports.</summary>
Public Module modStr
    ''' <summary>
    ''' A one-column HTML table: the header (if any), a title row, then one row per entry of rows
    ''' (shown as the matching entry of links when given). rowCount gets the number of rows,
    ''' typeCount the number of distinct ones.
    ''' </summary>
    Public Function HTML_single_column_table(rows As Collection, title As String, logger As AdvancedLogger,
                                             ByRef rowCount As Integer, ByRef typeCount As Integer,
                                             links As Collection, header As StringBuilder) As String
        Dim html As New StringBuilder(If(header Is Nothing, "", header.ToString))
        html.AppendLine("<TABLE CLASS=""errors_aggr"">")
        html.AppendLine("<TR><TH>" & Web.HttpUtility.HtmlEncode(title) & "</TH></TR>")
        Dim texts = If(rows Is Nothing, New List(Of String), rows.Cast(Of Object).Select(Function(r) CStr(r)).ToList)
        For i = 1 To texts.Count
            html.AppendLine("<TR><TD>" & If(links Is Nothing, Web.HttpUtility.HtmlEncode(texts(i - 1)), CStr(links(i))) & "</TD></TR>")
        Next
        html.AppendLine("</TABLE>")
        rowCount = texts.Count
        typeCount = texts.Distinct.Count
        Return html.ToString
    End Function

    ''' <summary>One error text as HTML: encoded, its line breaks kept, shown in the error style.</summary>
    Public Function HTML_Text_error(text As String) As String
        Return "<SPAN CLASS=""error"">" & Web.HttpUtility.HtmlEncode(text).Replace(vbCrLf, "<BR />").Replace(vbLf, "<BR />") & "</SPAN>"
    End Function
End Module
End Namespace
