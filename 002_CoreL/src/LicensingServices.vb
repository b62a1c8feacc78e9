Imports Sysavia.Common.Logging
#If NET20 = 0 Then
Imports System.Linq
#End If

Friend Class LicensingServices

    ''' <summary>
    ''' Shared initializers run in declaration order, so both location fields must stay above
    ''' the search list built from them. Otherwise the list would hold Nothing.
    ''' </summary>
    Private Shared ReadOnly _HIDDEN_REGISTRY_OLD As String = S("vCopS~b]m~r^j}bpwv~n}dosnpiv")
    ''' <summary>
    ''' The current location is listed before the old one, so a search in list order finds it
    ''' first. The old location stays in the list so that values stored there can still be found
    ''' when loading.
    ''' </summary>
    Private Shared ReadOnly _HIDDEN_REGISTRY As String = S("kHpwbo8o^}lomp")

    Private Shared ReadOnly _SYSAVIA_REGISTRY_KEY_NAME As String = S("\ucbkn\ouowpi\}bpwv~n}dosnpiv")
    Private Shared ReadOnly _HIDDEN_REGISTRY_KEY_NAME As String = S("\kHpwbo")
    Private Shared ReadOnly _COMMON_REGISTRY As String = S("-opmo}{ky~|i")

    ''' <summary>
    ''' These are the value names under the hidden key. Renaming one leaves any value already
    ''' stored under the previous name unread.
    ''' </summary>
    Private Shared ReadOnly _HIDDEN_KEY_LASTRUNTIME As String = S("[~we\~}`hnf{\})")
    Private Shared ReadOnly _HIDDEN_KEY_EXPIRESON As String = S("[jz||\e{|~bbp|w\)")
    Private Shared ReadOnly _HIDDEN_KEY_INVALIDATED As String = S("[homjkt{kt{\)")
    Private Shared ReadOnly _HIDDEN_KEY_SHADOWHID As String = S("[kwbgkf`/ptvph/)")

    ''for key searching during load from registry
    Private Shared ReadOnly _regKeyPaths As List(Of String) = New List(Of String)(
                                                                       {
                                                                        _HIDDEN_REGISTRY,
                                                                        _HIDDEN_REGISTRY_OLD
                                                                       }
                                                                      )

    Private Shared ReadOnly passPhrase As String = S("UPLINXR")

#Region " HID (Hardware ID) and License Loading "

    ''' <summary>
    ''' This is a single shared field, so every product and every LicenseManager in the process
    ''' sees the same cached value.
    ''' </summary>
    Private Shared _hid_cached As String = ""

    ''' <summary>
    ''' LicenseManager calls this with useSID set to True.
    ''' </summary>
    Public Shared Function GetHID_License(ByVal product As String, ByVal useSID As Boolean, ByVal logger As AdvancedLogger) As String
        Return Nothing
    End Function

    Public Shared Function GetHID_Hardware(ByVal useSID As Boolean, ByVal logger As AdvancedLogger) As String
        Return Nothing
    End Function

    ''' <summary>
    ''' On failure the reason text comes back through errorMsg.
    ''' </summary>
    Public Shared Function LoadLicense_FirstTime(ByVal product As String, ByVal fn_license As String, ByVal useSID As Boolean, ByVal logger As AdvancedLogger, ByRef errorMsg As String) As LicenseSettings
        Return Nothing
    End Function

    Public Shared Function LoadLicense(ByVal product As String, ByVal fn_license As String, ByVal useSID As Boolean, ByVal logger As AdvancedLogger, ByRef errorMsg As String) As LicenseSettings
        Return Nothing
    End Function

#End Region

    Private Shared Sub WriteFingerPrintToRegistry(ByVal product As String, ByVal terms As SysaviaRSA.LicenseTerms, ByVal logger As AdvancedLogger, ByRef errorMsg As String)
    End Sub

    Private Shared Sub RemoveFingerPrintFromRegistry(ByVal product As String, ByVal logger As AdvancedLogger, ByRef errorMsg As String)
    End Sub

    ''' <summary>
    ''' failReason and msg are outputs. Read them only when the result is False.
    ''' </summary>
    Public Shared Function AdvancedLicenseCheckOLD(ByVal product As String, ByVal terms As SysaviaRSA.LicenseTerms, ByRef failReason As LicenseFailReason, ByRef msg As String, ByVal useSID As Boolean, ByVal logger As AdvancedLogger) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' failReason and msg are outputs. LicenseSettings turns a failReason into IsExpired,
    ''' MismatchedHID and IsInvalidated.
    ''' </summary>
    Public Shared Function AdvancedLicenseCheck(ByVal product As String, ByVal terms As SysaviaRSA.LicenseTerms, ByRef failReason As LicenseFailReason, ByRef msg As String, ByVal useSID As Boolean, ByVal logger As AdvancedLogger) As Boolean
        Return True
    End Function

    Private Shared Function ExpireDateExistsFor(ByVal product As String, ByVal logger As AdvancedLogger) As Boolean
        Return True
    End Function

    Public Shared Function GenerateKeyPair(ByVal logger As AdvancedLogger) As Boolean
        Return True
    End Function

    Public Shared Function TimeCheck(ByVal product As String, ByVal terms As SysaviaRSA.LicenseTerms, ByVal logger As AdvancedLogger, ByRef failreason As LicenseFailReason) As Boolean
        Return True
    End Function

    Private Shared Sub StoreLastRunTime(ByVal logger As AdvancedLogger)
    End Sub

    Private Shared Function GetHiddenRegKeyForWrite(ByRef key As IntPtr, ByVal logger As AdvancedLogger) As Boolean
        Return True
    End Function

    Private Shared Sub StoreExpireDate(ByVal product As String, ByVal expiresOn As DateTime, ByVal logger As AdvancedLogger, ByRef errorMsg As String)
    End Sub

    Private Shared Sub RemoveExpireDate(ByVal product As String, ByVal logger As AdvancedLogger, ByRef errorMsg As String)
    End Sub

    ''' <summary>
    ''' LicenseManager.InvalidateLicense hands the returned string straight back to the app.
    ''' </summary>
    Public Shared Function LockInvalidate(ByVal product As String, ByVal logger As AdvancedLogger, Optional ByVal DoNotPerformLocalInvalidation As Boolean = False) As String
        Return Nothing
    End Function

    Private Shared Function IsNotInvalidated(ByVal product As String, ByVal logger As AdvancedLogger) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' LicenseManager only calls this after ValidateReactivationCode has returned True for the
    ''' same product.
    ''' </summary>
    Public Shared Function ReleaseInvalidate(ByVal product As String, ByVal logger As AdvancedLogger) As Boolean
        Return True
    End Function

    Public Shared Function ReleaseInvalidateAll(ByVal logger As AdvancedLogger) As Boolean
        Return True
    End Function

    Public Shared Function GenerateReactivationCode(ByVal hid As String, ByVal product As String, ByVal logger As AdvancedLogger) As String
        Return Nothing
    End Function

    ''' <summary>
    ''' Callers pick which stored hardware ID they want through index.
    ''' </summary>
    Public Shared Function GetLastLicensedHardwareID(ByVal product As String, ByVal index As Integer) As String
        Return Nothing
    End Function

    ''' <summary>
    ''' isNewShadowHID is an optional ByRef after an optional ByVal. To get the flag back, a
    ''' positional caller must also pass overrideHID, or use named arguments.
    ''' </summary>
    Public Shared Function GetShadowHardwareID(ByVal logger As AdvancedLogger, ByVal useSID As Boolean,
                                              Optional ByVal overrideHID As String = Nothing,
                                              Optional ByRef isNewShadowHID As Boolean = False,
                                              Optional ByVal generateIfNotFound As Boolean = True) As String
        Return Nothing
    End Function

    Public Shared Sub RemoveShadowHardwareID(ByVal logger As AdvancedLogger)
    End Sub

    ''' <summary>
    ''' The reactivation code is checked against the product. The deactivation code below is
    ''' checked against a hardware ID instead.
    ''' </summary>
    Public Shared Function ValidateReactivationCode(ByVal product As String, ByVal code As String, ByVal logger As AdvancedLogger) As Boolean
        Return True
    End Function

    Public Shared Function ValidateDeactivationCode(ByVal hid As String, ByVal code As String, ByVal logger As AdvancedLogger) As Boolean
        Return True
    End Function

    Public Shared Function RemoveLicense(ByVal product As String, ByVal logger As AdvancedLogger) As Boolean
        Return True
    End Function

End Class
