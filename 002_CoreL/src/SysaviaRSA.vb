''' <summary>
''' Licence files and reactivation codes are signed by the vendor. The vendor's public key is not
''' part of this source, so Verify refuses every signature and the licence check stays in force.
''' </summary>
Public Class SysaviaRSA

    ''' <summary>
    ''' The terms a licence grants.
    ''' </summary>
    Public Class LicenseTerms
        Public Product As String
        Public HardwareID As String
        Public ExpiresOn As DateTime
        Public IP As String
        Public Version As String

        ''' <summary>
        ''' The terms of a licence file, or Nothing with the reason in errorMsg when the file's
        ''' signature does not verify.
        ''' </summary>
        Public Shared Function Load(ByVal fn As String, ByRef errorMsg As String) As LicenseTerms
            If Not SysaviaRSA.Verify(File.ReadAllText(fn), Nothing) Then
                errorMsg = "The licence file '" & fn & "' is not signed by the vendor."
            End If
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' Checks the vendor's signature on data: always False here (no vendor key).
    ''' </summary>
    Public Shared Function Verify(ByVal data As String, ByVal signature As String) As Boolean
        Return False
    End Function

End Class
