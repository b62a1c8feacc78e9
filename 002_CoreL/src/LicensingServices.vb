' Computes this machine's hardware ID, loads and checks license files, and records per-product
' invalidation markers in the current user's registry. LoadLicense checks for an invalidation
' marker first, then that the file exists, then the signature through SysaviaRSA, and then
' AdvancedLicenseCheck (marker, hardware ID, expiry); the first check that fails sets the one fail
' reason. LockInvalidate writes a marker holding a deactivation code derived from the hardware ID,
' and ReleaseInvalidate deletes it. The hardware ID is cached in shared state for the whole
' process.
Imports Sysavia.Common.Logging
Imports Microsoft.Win32
Imports System.Security.Cryptography
#If NET20 = 0 Then
Imports System.Linq
#End If

Friend Class LicensingServices

    ''' <summary>
    ''' Both paths sit under HKEY_CURRENT_USER and are listed current first. Reads search them in
    ''' that order, writes go only to the current path, and deletes clear both.
    ''' </summary>
    Private Shared ReadOnly _HIDDEN_REGISTRY_OLD As String = S("vCopS~b]m~r^j}bpwv~n}dosnpiv")
    Private Shared ReadOnly _HIDDEN_REGISTRY As String = S("kHpwbo8o^}lomp")

    Private Shared ReadOnly _SYSAVIA_REGISTRY_KEY_NAME As String = S("\ucbkn\ouowpi\}bpwv~n}dosnpiv")
    Private Shared ReadOnly _HIDDEN_REGISTRY_KEY_NAME As String = S("\kHpwbo")
    Private Shared ReadOnly _COMMON_REGISTRY As String = S("-opmo}{ky~|i")

    ''' <summary>
    ''' These are prefixes. The product name is appended, so each product gets its own registry
    ''' value.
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

    ''' <summary>
    ''' Added to the hardware ID before hashing, so a deactivation code never equals the plain hash
    ''' of the ID.
    ''' </summary>
    Private Shared ReadOnly passPhrase As String = S("UPLINXR")

#Region " HID (Hardware ID) and License Loading "

    ''' <summary>
    ''' The first caller's useSID decides the cached value; later calls return it whatever useSID
    ''' they pass.
    ''' </summary>
    Private Shared _hid_cached As String = ""

    ''' <summary>
    ''' The product argument is unused, so every product on a machine shares the same ID.
    ''' </summary>
    Public Shared Function GetHID_License(ByVal product As String, ByVal useSID As Boolean, ByVal logger As AdvancedLogger) As String
        'a license is bound to the hardware ID of this machine
        Return GetHID_Hardware(useSID, logger)
    End Function

    Public Shared Function GetHID_Hardware(ByVal useSID As Boolean, ByVal logger As AdvancedLogger) As String
        If _hid_cached = "" Then
            ' For example, "PC01|8|Win32NT", or "PC01|8|Win32NT|name" when the user name is
            ' included, is hashed to 16 hex digits.
            Dim machine As String = Environment.MachineName & "|" & Environment.ProcessorCount & "|" & Environment.OSVersion.Platform.ToString()
            If useSID Then machine &= "|" & Environment.UserName
            _hid_cached = Hash(machine, 16)
            logger.Debug("Hardware ID: " & _hid_cached)
        End If
        Return _hid_cached
    End Function

    ''' <summary>
    ''' The first hex digits of the SHA-256 of value, in groups of four.
    ''' </summary>
    Private Shared Function Hash(ByVal value As String, ByVal digits As Integer) As String
        Using sha As SHA256 = SHA256.Create()
            ' Uppercase hex with the dashes removed. digits must not exceed 64, the length of a
            ' SHA-256 in hex, or Substring throws.
            Dim hex As String = BitConverter.ToString(sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(value))).Replace("-", "").Substring(0, digits)
            ' digits \ 4 groups of four: 16 gives four groups, e.g. "1A2B-3C4D-5E6F-7A8B". Any
            ' digits beyond a multiple of four are dropped.
            Return String.Join("-", Enumerable.Range(0, digits \ 4).Select(Function(i) hex.Substring(i * 4, 4)))
        End Using
    End Function

    Public Shared Function LoadLicense_FirstTime(ByVal product As String, ByVal fn_license As String, ByVal useSID As Boolean, ByVal logger As AdvancedLogger, ByRef errorMsg As String) As LicenseSettings
        Return Nothing
    End Function

    Public Shared Function LoadLicense(ByVal product As String, ByVal fn_license As String, ByVal useSID As Boolean, ByVal logger As AdvancedLogger, ByRef errorMsg As String) As LicenseSettings
        ' These placeholder terms carry the product and the current hardware ID, so a failed load
        ' still reports a HardwareID.
        Dim terms As New SysaviaRSA.LicenseTerms With {.Product = product, .HardwareID = GetHID_License(product, useSID, logger)}
        Dim failReason As LicenseFailReason = LicenseFailReason.None
        errorMsg = ""
        ' The marker is checked before the file, so an invalidated machine reports Invalidated
        ' even when it has no license file.
        If Not IsNotInvalidated(product, logger) Then
            failReason = LicenseFailReason.Invalidated
            errorMsg = "The license of " & product & " has been invalidated on this machine."
        ElseIf Not File.Exists(fn_license) Then
            failReason = LicenseFailReason.NotFound
            errorMsg = "No license file for " & product & " at '" & fn_license & "'."
        Else
            Dim signed As SysaviaRSA.LicenseTerms = SysaviaRSA.LicenseTerms.Load(fn_license, errorMsg)
            ' When Load returns Nothing, NotVerified is kept along with whatever message Load left
            ' in errorMsg.
            If signed Is Nothing Then
                failReason = LicenseFailReason.NotVerified
            Else
                terms = signed
                ' The outcome comes back through the ByRef failReason and errorMsg; the Boolean
                ' result is not used here.
                AdvancedLicenseCheck(product, terms, failReason, errorMsg, useSID, logger)
            End If
        End If
        If failReason <> LicenseFailReason.None Then logger.Warn(errorMsg)
        Return New LicenseSettings(terms, logger, failReason, errorMsg)
    End Function

#End Region

    Private Shared Sub WriteFingerPrintToRegistry(ByVal product As String, ByVal terms As SysaviaRSA.LicenseTerms, ByVal logger As AdvancedLogger, ByRef errorMsg As String)
    End Sub

    Private Shared Sub RemoveFingerPrintFromRegistry(ByVal product As String, ByVal logger As AdvancedLogger, ByRef errorMsg As String)
        DeleteHiddenValue(_HIDDEN_KEY_SHADOWHID & product, logger, errorMsg)
    End Sub

    Public Shared Function AdvancedLicenseCheckOLD(ByVal product As String, ByVal terms As SysaviaRSA.LicenseTerms, ByRef failReason As LicenseFailReason, ByRef msg As String, ByVal useSID As Boolean, ByVal logger As AdvancedLogger) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Checks run in order and the first failure wins: an expired license issued for another
    ''' machine reports HID_Mismatch, not Expired.
    ''' </summary>
    Public Shared Function AdvancedLicenseCheck(ByVal product As String, ByVal terms As SysaviaRSA.LicenseTerms, ByRef failReason As LicenseFailReason, ByRef msg As String, ByVal useSID As Boolean, ByVal logger As AdvancedLogger) As Boolean
        If Not IsNotInvalidated(product, logger) Then
            failReason = LicenseFailReason.Invalidated
            msg = "The license of " & product & " has been invalidated on this machine."
        ElseIf terms.HardwareID <> GetHID_License(product, useSID, logger) Then
            failReason = LicenseFailReason.HID_Mismatch
            msg = "The license of " & product & " was issued for hardware ID " & terms.HardwareID & "."
        ElseIf terms.ExpiresOn < DateTime.Now Then
            failReason = LicenseFailReason.Expired
            msg = "The license of " & product & " expired on " & terms.ExpiresOn.ToString("d") & "."
        Else
            failReason = LicenseFailReason.None
            msg = ""
            Return True
        End If
        Return False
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
        DeleteHiddenValue(_HIDDEN_KEY_EXPIRESON & product, logger, errorMsg)
    End Sub

    ''' <summary>
    ''' The value under the hidden key of the current user, current location first; Nothing if none.
    ''' </summary>
    Private Shared Function ReadHiddenValue(ByVal name As String) As String
        For Each keyPath As String In _regKeyPaths
            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(keyPath)
                ' A missing key is treated like a missing value, and the search moves on to the
                ' next path.
                Dim value As Object = If(key Is Nothing, Nothing, key.GetValue(name))
                If value IsNot Nothing Then Return value.ToString()
            End Using
        Next
        Return Nothing
    End Function

    Private Shared Sub WriteHiddenValue(ByVal name As String, ByVal value As String)
        ' CreateSubKey creates the key if it is absent.
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(_HIDDEN_REGISTRY)
            key.SetValue(name, value)
        End Using
    End Sub

    ''' <summary>
    ''' Deletes the value from every location; a failure comes back through errorMsg.
    ''' </summary>
    Private Shared Function DeleteHiddenValue(ByVal name As String, ByVal logger As AdvancedLogger, ByRef errorMsg As String) As Boolean
        Try
            For Each keyPath As String In _regKeyPaths
                ' The key is opened writable. DeleteValue with False does not throw when the value
                ' is absent.
                Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(keyPath, True)
                    If key IsNot Nothing Then key.DeleteValue(name, False)
                End Using
            Next
            Return True
        Catch ex As Exception
            errorMsg = ex.Message
            logger.Warn(errorMsg)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The code that proves the license was invalidated on the machine with this hardware ID.
    ''' </summary>
    Private Shared Function DeactivationCode(ByVal hid As String) As String
        ' Same format as the hardware ID: 16 hex digits in four dash-separated groups.
        Return Hash(hid & passPhrase, 16)
    End Function

    Public Shared Function LockInvalidate(ByVal product As String, ByVal logger As AdvancedLogger, Optional ByVal DoNotPerformLocalInvalidation As Boolean = False) As String
        Dim code As String = DeactivationCode(GetHID_License(product, True, logger))
        ' With DoNotPerformLocalInvalidation the code is still computed and returned, but no
        ' marker is written.
        If Not DoNotPerformLocalInvalidation Then WriteHiddenValue(_HIDDEN_KEY_INVALIDATED & product, code)
        logger.Info("License of " & product & " invalidated, deactivation code " & code)
        Return code
    End Function

    Private Shared Function IsNotInvalidated(ByVal product As String, ByVal logger As AdvancedLogger) As Boolean
        ' Any value under the name counts as invalidated; its content is not compared with the
        ' deactivation code.
        Return ReadHiddenValue(_HIDDEN_KEY_INVALIDATED & product) Is Nothing
    End Function

    Public Shared Function ReleaseInvalidate(ByVal product As String, ByVal logger As AdvancedLogger) As Boolean
        ' The "" argument means any failure message is dropped; only the Boolean reports the
        ' outcome.
        Return DeleteHiddenValue(_HIDDEN_KEY_INVALIDATED & product, logger, "")
    End Function

    Public Shared Function ReleaseInvalidateAll(ByVal logger As AdvancedLogger) As Boolean
        Return True
    End Function

    Public Shared Function GenerateReactivationCode(ByVal hid As String, ByVal product As String, ByVal logger As AdvancedLogger) As String
        Return Nothing
    End Function

    Public Shared Function GetLastLicensedHardwareID(ByVal product As String, ByVal index As Integer) As String
        Return Nothing
    End Function

    Public Shared Function GetShadowHardwareID(ByVal logger As AdvancedLogger, ByVal useSID As Boolean,
                                              Optional ByVal overrideHID As String = Nothing,
                                              Optional ByRef isNewShadowHID As Boolean = False,
                                              Optional ByVal generateIfNotFound As Boolean = True) As String
        Return Nothing
    End Function

    Public Shared Sub RemoveShadowHardwareID(ByVal logger As AdvancedLogger)
    End Sub

    Public Shared Function ValidateReactivationCode(ByVal product As String, ByVal code As String, ByVal logger As AdvancedLogger) As Boolean
        'the vendor signs the product and hardware ID
        Dim valid As Boolean = Not String.IsNullOrEmpty(code) AndAlso SysaviaRSA.Verify(product & GetHID_License(product, True, logger), code)
        If Not valid Then logger.Warn("Reactivation code for " & product & " refused.")
        Return valid
    End Function

    Public Shared Function ValidateDeactivationCode(ByVal hid As String, ByVal code As String, ByVal logger As AdvancedLogger) As Boolean
        ' The code is recomputed from the hid argument, so a code from any machine can be checked
        ' given that machine's ID.
        Return Not String.IsNullOrEmpty(code) AndAlso code = DeactivationCode(hid)
    End Function

    Public Shared Function RemoveLicense(ByVal product As String, ByVal logger As AdvancedLogger) As Boolean
        Dim errorMsg As String = ""
        RemoveFingerPrintFromRegistry(product, logger, errorMsg)
        RemoveExpireDate(product, logger, errorMsg)
        ' errorMsg is set only when a deletion fails, so True means both removals succeeded.
        Return errorMsg = ""
    End Function

End Class
