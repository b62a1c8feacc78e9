' Generic conversion helpers. Cast and ConvertTo return obj through the language's implicit
' conversion to T, which throws when obj cannot convert. AsType returns Nothing instead.
Namespace Functional
Public Module CastExtensions
    <System.Runtime.CompilerServices.Extension()>
    Public Function Cast(Of T)(obj As Object) As T
        Return obj
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ConvertTo(Of T)(obj As Object) As T
        Return obj
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function AsType(Of T As Class)(obj As Object) As T
        Return TryCast(obj, T)
    End Function
End Module
End Namespace
