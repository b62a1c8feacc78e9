Imports System.Runtime.CompilerServices

Namespace CiscoSpecific.AXL
Public Module AXLTypeExtension
    <Extension>
    Public Function AsValueOrNone(ByVal str As String) As String
        'a bug in AXL: cm.execute and like to return zeroed UUIDs instead of 'none'
        Return If(str = "00000000-0000-0000-0000-000000000000", "none", str)
    End Function

    <Extension>
    Public Function AsBool(ByVal DBbool As String) As String
        ' a bug in AXL: http/https booleans are returned as "f" and "t"
        If DBbool = "f" Then Return "false"
        If DBbool = "t" Then Return "true"

        Return DBbool
    End Function

    ''' <summary>
    ''' Translate UUID representational differences between DMA and AXL.
    ''' </summary>
    <Extension>
    Public Function AXL2SQL_UUID(ByVal AXL_uuid As String) As String
        Dim SQL_uuid As String = AXL_uuid
        ' 36 characters is the bare hyphenated form; it gets braces and becomes 38 characters. Any
        ' other length is returned unchanged.
        If SQL_uuid.Length = 36 Then
            With SQL_uuid
                ' Inside the With block, .Length is read before the assignment, so it is 36; after
                ' the first Insert the string is 37 long, and inserting at 37 appends the closing
                ' brace.
                SQL_uuid = SQL_uuid.Insert(0, "{").Insert(.Length + 1, "}")
            End With
        End If
        Return SQL_uuid
    End Function

    ''' <summary>
    ''' Translate UUID representational differences between DMA and AXL.
    ''' </summary>
    <Extension>
    Public Function SQL2AXL_UUID(ByVal SQL_uuid As String) As String
        Dim AXL_uuid As String = SQL_uuid
        If AXL_uuid.Length = 38 Then
            ' AXL_uuid still holds the 38-character input here, so the index is 36, which is the
            ' last character once the first is removed. For example, "{x...}" becomes "x...".
            AXL_uuid = AXL_uuid.Remove(0, 1).Remove(AXL_uuid.Length - 2, 1)
        End If
        Return AXL_uuid
    End Function
End Module
End Namespace
