' Supplies constant predicates that always return True or False and actions that do nothing, plus
' To variants that take a function only to fix its type parameter and return the constant instead.
Namespace Functional

Public Module FunctionConsts

    Public Function Positive(Of T)() As Func(Of T, Boolean)
        Return Function(x) True
    End Function

    Public Function ToPositive(Of T)(func As Func(Of T, Boolean)) As Func(Of T, Boolean)
        ' The argument is ignored; passing an existing predicate only lets T be inferred from it.
        Return Positive(Of T)()
    End Function

    Public Function Negative(Of T)() As Func(Of T, Boolean)
        Return Function(x) False
    End Function

    Public Function ToNegative(Of T)(func As Func(Of T, Boolean)) As Func(Of T, Boolean)
        Return Negative(Of T)()
    End Function

    Public Function ByPass(Of T)() As Action(Of T)
        Return Sub(x)
               End Sub
    End Function

    Public Function ByPass() As Action
        Return Sub()
               End Sub
    End Function

    Public Function ToByPass(Of T)(action As Action(Of T)) As Action(Of T)
        Return ByPass(Of T)()
    End Function

    Public Function ToByPass(action As Action) As Action
        Return ByPass()
    End Function

End Module
End Namespace
