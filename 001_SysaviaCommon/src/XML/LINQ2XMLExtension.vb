Imports System
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Linq
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Linq
Imports System.Reflection

Namespace XML
''' <summary>
''' Extension pour LINQ2XML
''' </summary>
''' <remarks></remarks>
Public Module LINQ2XMLExtension
    ''' <summary>
    ''' Récupère le contenu d'un élement  une position donnée par xPathStr dans 'xElem'.
    ''' </summary>
    ''' <param name="xElem"></param>
    ''' <param name="ns"></param>
    ''' <param name="xPathStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension> _
    Public Function XPathElement(xElem As XElement, ns As XNamespace, xPathStr As String) As XElement
        ' The path is split on "/" only. Each segment is a child element name in ns; attributes,
        ' predicates and wildcards are not supported. The path starts below xElem, so it must not
        ' include xElem's own name.
        Dim subItemsBreaks As String() = xPathStr.Split(CChar("/"))

        Dim subElem As XElement = xElem

        For Each subItem As String In subItemsBreaks

            ' At each level the first matching child is taken. The same namespace is applied to
            ' every segment.
            subElem = subElem.Elements(ns + subItem).FirstOrDefault()
            If subElem Is Nothing Then
                ' A missing step returns Nothing instead of throwing.
                Return Nothing
            End If
        Next

        Return subElem

    End Function
    ''' <summary>
    ''' Retourne une collection d'éléments 'XElement' à une position donnée par xPathStr dans 'xElem'.
    ''' </summary>
    ''' <param name="xElem"></param>
    ''' <param name="ns"></param>
    ''' <param name="xPathStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension> _
    Public Function XPathElements(xElem As XElement, ns As XNamespace, xPathStr As String) As IEnumerable(Of XElement)
        Dim subItemsBreaks As String() = xPathStr.Split(CChar("/"))

        Dim subElem As XElement = xElem
        ' Every segment except the last is walked taking the first match. The last segment returns
        ' all matches, e.g. "a/b/c" gives every c under the first b of the first a.
        For Each subItem As String In subItemsBreaks.Take(subItemsBreaks.Count - 1)
            subElem = subElem.Elements(ns + subItem).FirstOrDefault() 'On laisse en FirstOrDefault parce que présumément si deux branches ont le même label XElem ils ont le même nodeValue
            If subElem Is Nothing Then
                ' Returns Nothing, not an empty sequence, when an intermediate step is missing.
                ' Callers must check before enumerating.
                Return Nothing
            End If
        Next

        Return subElem.Elements(ns + subItemsBreaks.Last())

    End Function

    ''' <summary>
    ''' Extension, retourne la valeur du noeud, OU le nullStr=string.empty par défaut (null)
    ''' </summary>
    ''' <param name="xElem"></param>
    ''' <param name="ns"></param>
    ''' <param name="xPathStr"></param>
    ''' <param name="nullStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension> _
    Public Function XPathValue(xElem As XElement, ns As XNamespace, xPathStr As String, Optional nullStr As String = "") As String


        Dim subElem As XElement = xElem.XPathElement(ns, xPathStr)

        If subElem Is Nothing Then
            ' A missing element gives nullStr. An element that is present but empty gives "", not
            ' nullStr.
            Return nullStr
        Else
            If subElem.Value Is Nothing Then 'c'est possible et arrive
                Return nullStr
            End If
            Return subElem.Value
        End If

    End Function

End Module
End Namespace
