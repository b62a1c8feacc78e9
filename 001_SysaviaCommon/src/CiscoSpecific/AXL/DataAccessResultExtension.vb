Imports System.Reflection
Imports System.Runtime.CompilerServices

Namespace CiscoSpecific.AXL
''' <summary>
''' Property copies between the AXL result types and their counterparts, matched by property name.
''' </summary>
Public Module DataAccessResultExtension
    ''' <summary>
    ''' Copies each readable property of source to the writable property of the same name and
    ''' type on target; properties the other side lacks are skipped.
    ''' </summary>
    <Extension>
    Public Sub CopyProps(source As Object, target As Object)
        For Each sp In source.GetType.GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(Function(p) p.CanRead AndAlso p.GetIndexParameters.Length = 0)
            Dim tp = target.GetType.GetProperty(sp.Name, BindingFlags.Public Or BindingFlags.Instance)
            If tp IsNot Nothing AndAlso tp.CanWrite AndAlso tp.PropertyType.IsAssignableFrom(sp.PropertyType) Then tp.SetValue(target, sp.GetValue(source, Nothing), Nothing)
        Next
    End Sub

    ''' <summary>The value of the named public property of obj, Nothing when obj has none.</summary>
    <Extension>
    Public Function GetValueByName(obj As Object, propertyName As String) As Object
        Dim p = obj.GetType.GetProperty(propertyName, BindingFlags.Public Or BindingFlags.Instance)
        Return If(p Is Nothing, Nothing, p.GetValue(obj, Nothing))
    End Function
End Module
End Namespace
