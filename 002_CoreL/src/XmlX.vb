Imports System.Xml.XPath

''' <summary>
''' A read-only XML document. Enumerating it gives its root element; XPath on a node finds a child
''' element, or else an attribute of that name. A name that is found nowhere reads as an empty
''' string.
''' </summary>
Public Class XmlX
    Implements IEnumerable(Of XmlX.XmlXNode), IDisposable

    Private ReadOnly _doc As XDocument

    ''' <summary>
    ''' XDocument.Load reads the whole reader in one call, so the document stays in memory
    ''' afterwards and the reader remains the caller's to close.
    ''' </summary>
    Public Sub New(ByVal reader As TextReader)
        Me._doc = XDocument.Load(reader)
    End Sub

    Public ReadOnly Property Root As XmlXNode
        Get
            Return New XmlXNode(Me._doc.Root)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator(Of XmlXNode) Implements IEnumerable(Of XmlXNode).GetEnumerator
        ' The only child element of an XDocument is its root, so enumeration yields one node: the
        ' same element that Root wraps.
        Return Me._doc.Elements().Select(Function(e) New XmlXNode(e)).GetEnumerator()
    End Function

    Private Function GetEnumerator1() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
        Return Me.GetEnumerator()
    End Function

    ''' <summary>
    ''' There is nothing to release, because the constructor read the document fully and did not
    ''' take ownership of the reader.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

    Public Class XmlXNode

        Private ReadOnly _node As XObject

        Friend Sub New(ByVal node As XObject)
            Me._node = node
        End Sub

        Public Function XPath(ByVal path As String) As XmlXNode
            Dim el As XElement = TryCast(Me._node, XElement)
            ' An attribute or Nothing has no children, so this returns an empty node; chained
            ' XPath calls then still end in an empty String.
            If el Is Nothing Then Return New XmlXNode(Nothing)
            Dim found As XObject = CType(el.XPathEvaluate(path), IEnumerable).Cast(Of XObject)().FirstOrDefault()
            ' This is the attribute fallback. On <pool uuid="x"/>, XPath("uuid") finds no child
            ' element, so "@uuid" is tried and returns the attribute.
            If found Is Nothing Then found = CType(el.XPathEvaluate("@" & path), IEnumerable).Cast(Of XObject)().FirstOrDefault()
            Return New XmlXNode(found)
        End Function

        Public ReadOnly Property [String] As String
            Get
                If TypeOf Me._node Is XElement Then Return DirectCast(Me._node, XElement).Value
                If TypeOf Me._node Is XAttribute Then Return DirectCast(Me._node, XAttribute).Value
                Return ""
            End Get
        End Property

        Public ReadOnly Property Bool As Boolean
            Get
                Dim b As Boolean
                ' On failure TryParse leaves b False, so "", "1" or "yes" read as False, while
                ' "true" parses in any letter case.
                Boolean.TryParse(Me.String, b)
                Return b
            End Get
        End Property

    End Class

End Class
