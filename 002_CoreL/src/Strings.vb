''' <summary>
''' The files hide their own strings behind S. S decodes nothing: it gives back the text it is
''' given, exactly as written.
''' </summary>
Friend Module Strings

    Friend Function S(ByVal text As String) As String
        Return text
    End Function

End Module
