' Views a two-dimensional string array as rows. The reader holds the array plus a Hashtable of
' field name to column index, and each SQLResultRow keeps only the reader and a row number,
' reading cells through GetField when asked.
Namespace CiscoSpecific.AXL
Public Class SQLResultReader

    Private dataTable As String(,)
    Private columns As Hashtable
    Private maxRowIndex As Integer
    ''' <summary>
    ''' table is indexed (row, column); columnIndexes maps each field name to its column index.
    ''' </summary>
    Public Sub New(ByVal table As String(,), ByVal columnIndexes As Hashtable)
        dataTable = table
        columns = columnIndexes
        maxRowIndex = table.GetUpperBound(0)
    End Sub

    Public Shared Function GetRows(ByVal table As String(,), ByVal columnIndexes As Hashtable) As IEnumerable(Of SQLResultRow)
        Return New SQLResultReader(table, columnIndexes).Rows
    End Function
    Public ReadOnly Property Rows As IEnumerable(Of SQLResultRow)
        Get
            ' This is lazy, and each enumeration builds new row views. Three rows give upper bound
            ' 2, so Range(0, 3) yields 0 to 2, while zero rows give -1 and nothing.
            Return Enumerable.Range(0, maxRowIndex + 1).Select(Function(rowIndex) New SQLResultRow(Me, rowIndex))
        End Get

    End Property
    Public ReadOnly Property FieldNames As IEnumerable(Of String)
        Get
            Return columns.Keys.OfType(Of String)
        End Get
    End Property
    Public Function ContainsField(ByVal key As String) As Boolean
        Return columns.ContainsKey(key)
    End Function
    Public Function GetField(ByVal fieldName As String, ByVal rowIndex As Integer) As String
        Return dataTable(rowIndex, columns.Item(fieldName))
    End Function
End Class

End Namespace
