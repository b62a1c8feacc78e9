Imports System.Globalization
Imports System.Runtime.CompilerServices

''' <summary>
''' String helpers that LicensingClient builds its XML and log text with.
''' </summary>
Public Module StringExtensions

    ''' <summary>
    ''' The text followed by a line break.
    ''' </summary>
    <Extension()>
    Public Function NewLine(ByVal text As String) As String
        Return text & vbNewLine
    End Function

    ''' <summary>
    ''' tokensAndValues alternates token and value; each token is replaced by the value after it
    ''' (Nothing gives an empty string).
    ''' </summary>
    <Extension()>
    Public Function ReplaceToken(ByVal text As String, ByVal tokensAndValues As String()) As String
        For i As Integer = 0 To tokensAndValues.Length - 2 Step 2
            text = text.Replace(tokensAndValues(i), If(tokensAndValues(i + 1), ""))
        Next
        Return text
    End Function

    ''' <summary>
    ''' String.Format with the invariant culture.
    ''' </summary>
    <Extension()>
    Public Function CoreInvariant(ByVal format As String, ByVal ParamArray args As Object()) As String
        Return String.Format(CultureInfo.InvariantCulture, format, args)
    End Function

End Module
