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
        Return Nothing
    End Function
End Module
End Namespace
