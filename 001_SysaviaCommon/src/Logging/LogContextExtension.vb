' Wraps exceptions in a CheckedException whose generic argument is the exception's runtime type,
' and unwraps them again with GetSourceException. The wrapper forwards Message, StackTrace and
' Data to the wrapped exception.
Namespace Logging
Public Module LogContextExtension
    <System.Runtime.CompilerServices.Extension>
    Public Function CreateCheckedException(Of T As Exception)(logCtx As LogContext, ex As T) As CheckedException
        Dim genericType As Type = GetType(CheckedException(Of ))
        ' Uses ex.GetType rather than T, so passing an InvalidOperationException typed as
        ' Exception yields CheckedException(Of InvalidOperationException); a Nothing ex throws
        ' here.
        Dim target As Type = genericType.MakeGenericType(New Type() {ex.GetType})
        ' The constructor's parameter is T, which now equals ex.GetType, so this lookup finds
        ' New(rawException As T).
        Dim ci As System.Reflection.ConstructorInfo = target.GetConstructor(New Type() {ex.GetType})
        Return DirectCast(ci.Invoke(New Object() {ex}), CheckedException)
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function GetSourceException(ex As Exception) As Exception
        Dim ce As CheckedException = TryCast(ex, CheckedException)
        ' Unwraps one level only; any other exception comes back unchanged.
        If ce IsNot Nothing Then
            Return ce.SourceException
        Else
            Return ex
        End If
    End Function
End Module
Public MustInherit Class CheckedException
    Inherits Exception


    Protected _rawException As Exception
    Protected Sub New()

    End Sub
    Public ReadOnly Property SourceException As Exception
        Get
            Return _rawException
        End Get
    End Property
End Class
Public Class CheckedException(Of T As Exception)
    Inherits CheckedException
    Public Sub New(rawException As T)


        MyBase.New()
        _rawException = rawException

    End Sub
    Public Overrides ReadOnly Property Message As String
        Get
            Return _rawException.Message
        End Get
    End Property
    Public Overrides ReadOnly Property StackTrace As String
        Get
            Return _rawException.StackTrace
        End Get
    End Property

    Public Overrides ReadOnly Property Data As IDictionary
        Get
            Return _rawException.Data
        End Get
    End Property
End Class
End Namespace
