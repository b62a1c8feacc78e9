' Builds an object of one type from another by passing both to
' DataAccessResultExtension.CopyProps. The three-type overload then replaces each property of
' exactly type TXfkType with a new copy of the source's same-named value, so the result does not
' reuse those instances.
Imports System.Reflection

Namespace CiscoSpecific.AXL
Public Class AXLTypeHelpers
    Public Shared Function RObjectToXObject(Of TRObj As New, TXObj As New)(ByVal robj As TRObj) As TXObj
        Dim XOb As TXObj = New TXObj
        DataAccessResultExtension.CopyProps(robj, XOb)
        Return XOb
    End Function
    Public Shared Function RObjectToXObject(Of TRObj As New, TXObj As New, TXfkType As New)(ByVal robj As TRObj) As TXObj
        If robj Is Nothing Then Return Nothing 'FK check

        Dim XOb As TXObj = RObjectToXObject(Of TRObj, TXObj)(robj)
        ' Exact type match: a property declared as a subclass or base of TXfkType is left as the
        ' first copy set it.
        Dim fDestinations() As PropertyInfo = XOb.GetType().GetProperties().Where(Function(pXFkType) pXFkType.PropertyType Is GetType(TXfkType)).ToArray
        For Each fDestination As PropertyInfo In fDestinations
            Dim value As TXfkType = XFkType_Copy(Of TXfkType)(DataAccessResultExtension.GetValueByName(robj, fDestination.Name))
            fDestination.SetValue(XOb, value, Nothing)
        Next

        Return XOb

    End Function

    Public Shared Function XFkType_Copy(Of TXFkType As New)(ByVal source As TXFkType) As TXFkType
        If IsNothing(source) Then Return Nothing
        Dim dest As TXFkType = New TXFkType
        DataAccessResultExtension.CopyProps(source, dest)
        Return dest
    End Function


End Class

End Namespace
