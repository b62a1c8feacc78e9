Imports System.Web.HttpContext
Imports system.Security.Cryptography
''' <summary>
''' Source and target share the type T, so both must be of the same declared type.
''' </summary>
Public Class ObjectFuncs
    Public Shared Sub CloneProperties(Of T)(ByVal source As T, target As T, Optional ignoreCondition As Func(Of String, Boolean) = Nothing, Optional cloneAssociated As Boolean = False)
        ' Copies each public readable and writable property, except those ignoreCondition names.
        ' Associated objects (class-typed properties other than String) are copied only with
        ' cloneAssociated, and then as the same reference.
        For Each p In GetType(T).GetProperties().Where(Function(x) x.CanRead AndAlso x.CanWrite AndAlso x.GetIndexParameters().Length = 0)
            If ignoreCondition IsNot Nothing AndAlso ignoreCondition(p.Name) Then Continue For
            If Not cloneAssociated AndAlso Not p.PropertyType.IsValueType AndAlso p.PropertyType IsNot GetType(String) Then Continue For
            p.SetValue(target, p.GetValue(source, Nothing), Nothing)
        Next
    End Sub

End Class
