Imports System.Web.HttpContext
Imports system.Security.Cryptography
''' <summary>
''' Source and target share the type T, so both must be of the same declared type.
''' </summary>
Public Class ObjectFuncs
    Public Shared Sub CloneProperties(Of T)(ByVal source As T, target As T, Optional ignoreCondition As Func(Of String, Boolean) = Nothing, Optional cloneAssociated As Boolean = False)
    End Sub

End Class
