Imports System.Data.SqlClient
Imports System.Reflection

Partial Public Class ADOHelper
    ''' <summary>
    ''' Limits the columns a reader shows (its VisibleFieldCount) to fieldCount. The reader has no
    ''' setter for it, so the count kept in its column metadata is set.
    ''' </summary>
    Friend Shared Sub SetDataReaderFieldCount(reader As SqlDataReader, fieldCount As Integer)
        Dim metaData = GetType(SqlDataReader).GetField("_metaData", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(reader)
        metaData.GetType.GetField("visibleColumns", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(metaData, fieldCount)
    End Sub
End Class

''' <summary>
''' The command behind a SqlDataReader, which the reader keeps but does not make public.
''' </summary>
Public Module SqlDataReaderExtension
    <System.Runtime.CompilerServices.Extension>
    Public Function Command(reader As SqlDataReader) As SqlCommand
        Return DirectCast(GetType(SqlDataReader).GetProperty("Command", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(reader, Nothing), SqlCommand)
    End Function
End Module
