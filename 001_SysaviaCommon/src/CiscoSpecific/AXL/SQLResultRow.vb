' Acts as a lightweight view of one row of an SQLResultReader and holds no cell data itself. Every
' read goes back to the reader, and EmptyList gives callers a ready empty sequence of rows.
Namespace CiscoSpecific.AXL
Public Class SQLResultRow
    Private reader As SQLResultReader
    Private rowIndex As Integer

    Public Shared ReadOnly Property EmptyList As IEnumerable(Of SQLResultRow)
        Get
            Return Enumerable.Empty(Of SQLResultRow)()
        End Get
    End Property

    Public Sub New(ByVal reader As SQLResultReader, ByVal rowIndex As Integer)
        Me.reader = reader
        Me.rowIndex = rowIndex
    End Sub

    Public ReadOnly Property FieldNames As IEnumerable(Of String)
        Get
            Return reader.FieldNames
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal fieldName As String) As String
        Get
            Return reader.GetField(fieldName, rowIndex)
        End Get
    End Property

    Public ReadOnly Property Fields As IEnumerable(Of String)
        Get
            ' Values come in the Hashtable's key enumeration order, not column order; KeyValues
            ' below keeps each value paired with its name.
            Return Me.FieldNames.Select(Function(x) reader.GetField(x, rowIndex))
        End Get
    End Property
    Public ReadOnly Property KeyValues() As IEnumerable(Of KeyValuePair(Of String, String))
        Get
            Return Me.FieldNames.Select(Function(x) New KeyValuePair(Of String, String)(x, reader.GetField(x, rowIndex)))
        End Get
    End Property
End Class

End Namespace
