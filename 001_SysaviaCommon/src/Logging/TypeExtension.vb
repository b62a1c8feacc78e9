Imports System.Runtime.CompilerServices

Namespace Logging
''' <summary>
''' Extension on System.Type, called as GetType(Foo).ToLogFriendlyName().
''' </summary>
Public Module TypeExtension
    ''' <summary>
    ''' Naam van een type optimized voor logging
    ''' </summary>
    ''' <param name="type"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()> _
    Public Function ToLogFriendlyName(type As Type) As String
        ' Generic types read as in VB: List`1 of Integer gives "List(Of Int32)".
        If Not type.IsGenericType Then Return type.Name
        Return type.Name.Substring(0, type.Name.IndexOf("`"c)) & "(Of " & String.Join(", ", type.GetGenericArguments.Select(Function(a) a.ToLogFriendlyName)) & ")"
    End Function
End Module
End Namespace
