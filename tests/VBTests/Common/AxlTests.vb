Imports Sysavia.Common.CiscoSpecific.AXL
Imports Sysavia.Common.CiscoSpecific.WorkaroundsOfShame
Imports Xunit

Namespace CommonTests

    ' AXL SQL results, UUIDs, XML values and type copies.
    Public Class AxlTests

        ''' <summary>
        ''' RPhone and XPhone have matching property names, and XPool is the type argument the copy
        ''' treats as a foreign key.
        ''' </summary>
        Public Class RPhone
            Public Property Name As String
            Public Property Pool As XPool
        End Class
        Public Class XPhone
            Public Property Name As String
            Public Property Pool As XPool
        End Class
        Public Class XPool
            Public Property Uuid As String
        End Class

        <Fact>
        Public Sub SQLResult_ReadIntoRowsAndFields()
            ' The Hashtable maps a column name to its index in each row array. So rows(1)("name")
            ' is index 0 of the second row, "p2", and "id" is index 1, "20".
            Dim rows = SQLResultReader.GetRows({{"p1", "10"}, {"p2", "20"}}, New Hashtable From {{"name", 0}, {"id", 1}}).ToList()
            Assert.Equal(2, rows.Count)
            Assert.Equal("p2", rows(1)("name"))
            Assert.Equal("20", rows(1).KeyValues.Single(Function(kv) kv.Key = "id").Value)
            ' Fields are sorted before comparing because the test does not rely on their order.
            Assert.Equal({"10", "p1"}, rows(0).Fields.OrderBy(Function(f) f))
            ' The message gets a full stop after the given text.
            Assert.Equal("Bad row.", New AXLSQLQueryException(3, "Bad row").Message)
        End Sub

        <Fact>
        Public Sub Uuid_BothWays_AndAxlQuirks()
            Dim axl = "0a1b2c3d-0000-1111-2222-333344445555"
            ' An AXL UUID gains braces for SQL and loses them again on the way back. A string that
            ' is not a UUID, such as "abc", is left as it is.
            Assert.Equal("{" & axl & "}", axl.AXL2SQL_UUID())
            Assert.Equal(axl, axl.AXL2SQL_UUID().SQL2AXL_UUID())
            Assert.Equal("abc", "abc".AXL2SQL_UUID())
            Assert.Equal("none", "00000000-0000-0000-0000-000000000000".AsValueOrNone())
            Assert.Equal("true", "t".AsBool())

            Dim value As String = Nothing
            ' The value is the element's text, "Main", not its uuid attribute. A document without
            ' the element gives False.
            Assert.True(CiscoHacks.TryGetXMLValue("<x><pool uuid=""{1}"">Main</pool></x>", "pool", value))
            Assert.Equal("Main", value)
            Assert.False(CiscoHacks.TryGetXMLValue("<x/>", "pool", value))
        End Sub

        <Fact>
        Public Sub TypeCopies_CopyForeignKeysIntoNewInstances()
            Dim r As New RPhone With {.Name = "SEP01", .Pool = New XPool With {.Uuid = "u1"}}
            Dim x = AXLTypeHelpers.RObjectToXObject(Of RPhone, XPhone, XPool)(r)
            Assert.Equal("SEP01", x.Name)
            Assert.Equal("u1", x.Pool.Uuid)
            ' The pool is copied into a new XPool with the same Uuid, so changing x.Pool leaves r
            ' untouched.
            Assert.NotSame(r.Pool, x.Pool)
            ' Nothing in gives Nothing out.
            Assert.Null(AXLTypeHelpers.RObjectToXObject(Of RPhone, XPhone, XPool)(Nothing))
        End Sub
    End Class
End Namespace
