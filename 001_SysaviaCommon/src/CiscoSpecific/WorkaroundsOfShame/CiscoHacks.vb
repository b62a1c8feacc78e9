' Reads an element's text from raw XML by string search: for key "name", <name uuid="x">abc</name>
' yields "abc" and True, while a missing tag throws inside and returns False.
Imports System.Runtime.CompilerServices


Namespace CiscoSpecific.WorkaroundsOfShame
Public Class CiscoHacks
    Public Shared Function TryGetXMLValue(ByVal xml As String, ByVal key As String, ByRef value As String) As Boolean
        Try
            Dim StartToken As String = "<" & key & " uuid="
            Dim valueStart As Integer = xml.LastIndexOf(StartToken)
            valueStart = xml.IndexOf(">", valueStart) + 1
            Dim valueEnd As Integer = xml.IndexOf("</" & key & ">", valueStart)
            Dim result As String = xml.Substring(valueStart, valueEnd - valueStart)
            value = result
            ' Empty content still sets value but returns False.
            Return result.Length > 0
        Catch e As Exception
            Return False
        End Try
    End Function

End Class

End Namespace
