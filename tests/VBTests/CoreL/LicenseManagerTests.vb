Imports CoreL
Imports Sysavia.Common.Logging
Imports Xunit

Namespace CoreLTests

    ' The licence check stays in force; only its refusals are reached.
    Public Class LicenseManagerTests

        Private ReadOnly logger As New AdvancedLogger("CoreLTests")

        ''' <summary>
        ''' The status loader returns Nothing and the saver throws the XML away, so no status
        ''' carries over between tests.
        ''' </summary>
        Private Function Manager(product As String) As LicenseManager
            Return New LicenseManager(product, logger, Function() Nothing, Sub(x)
                                                                          End Sub)
        End Function

        <Fact>
        Public Sub NoLicence_IsNotLicensed_WithReasonAndMessage()
            Dim m As LicenseManager = Manager("CoreLTests.NoLicence")
            ' expired and mismatch start as True, which shows that IsLicensed sets them to False
            ' rather than leaving them unchanged.
            Dim err As String = Nothing, expired As Boolean = True, mismatch As Boolean = True

            Assert.False(m.IsLicensed(err, expired, mismatch))
            Assert.Contains("No license file", err)
            Assert.False(expired)
            Assert.False(mismatch)
            ' With no licence file, FailReason is NotFound and ExpiresDate gives
            ' DateTime.MinValue.
            Assert.Equal(LicenseFailReason.NotFound, m.Settings.FailReason)
            Assert.Equal(DateTime.MinValue, m.ExpiresDate())
        End Sub

        <Fact>
        Public Sub LicenceFileNotSignedByTheVendor_IsRefused()
            ' The licence file is looked up as ApplicationData\Sysavia\product\product.lic. The
            ' error asserted below is about the signature, not a missing file, so the file written
            ' here is found.
            Dim dir As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Sysavia", "CoreLTests.Forged")
            IO.Directory.CreateDirectory(dir)
            ' The content has no vendor signature, so it must be refused even with a distant
            ' expiry.
            IO.File.WriteAllText(IO.Path.Combine(dir, "CoreLTests.Forged.lic"), "<license expires=""2099-12-31"" />")
            Try
                Dim err As String = Nothing
                Assert.False(Manager("CoreLTests.Forged").IsLicensed(err))
                Assert.Contains("not signed by the vendor", err)
            Finally
                ' Cleanup removes the product folder, and the Sysavia folder only if nothing else
                ' is left in it.
                IO.Directory.Delete(dir, True)
                Dim parent As String = IO.Path.GetDirectoryName(dir)
                If Not IO.Directory.EnumerateFileSystemEntries(parent).Any() Then IO.Directory.Delete(parent)
            End Try
        End Sub

        <Fact>
        Public Sub StatusXml_SavedAndLoadedThroughDelegates()
            Dim status As New LicenseStatus With {.Method = LicensingMethod.LMS_SingleLicense, .LMS_State = LicenseState_LMS.Invalidated, .Product = "P", .CcmTokenMax = 5}
            Dim stored As String = Nothing
            ' The loader and saver delegates are the manager's only route to stored status, which
            ' lets the test watch both directions.
            Dim m As New LicenseManager("CoreLTests.Status", logger, Function() status.ToXml(), Sub(x) stored = x)

            ' SaveStatus before LoadStatus does not reach the saver, so stored is still Nothing.
            m.SaveStatus()
            Assert.Null(stored)
            m.LoadStatus()
            m.SaveStatus()

            ' After loading and saving, the XML that reaches the saver equals the XML that was
            ' loaded.
            Assert.Equal(status.ToXml(), stored)
            ' UseLMS and IsInvalidated are expected to be True for the LMS method and Invalidated
            ' state set above.
            Assert.True(m.Status.UseLMS)
            Assert.True(m.Status.IsInvalidated)
            Assert.Equal(5, m.Status.CcmTokenMax)
            ' Clear resets the status, including Product back to Nothing.
            m.Status.Clear()
            Assert.False(m.Status.UseLMS)
            Assert.Null(m.Status.Product)
        End Sub

        <Fact>
        Public Sub Invalidation_Locks_AndWrongReactivationCodeIsRefused()
            Dim m As LicenseManager = Manager("CoreLTests.Invalidated")
            Dim remoteOnly As LicenseManager = Manager("CoreLTests.RemoteOnly")

            ' InvalidateLicense(True) still returns a code, while FailReason stays NotFound for a
            ' product with no licence.
            Assert.False(String.IsNullOrEmpty(remoteOnly.InvalidateLicense(True)))
            Assert.Equal(LicenseFailReason.NotFound, remoteOnly.Settings.FailReason)

            ' The code returned by invalidation does not reactivate the licence, and neither does
            ' an empty code. RemoveLicense succeeds, and the invalidated flag stays set.
            Dim code As String = m.InvalidateLicense()
            Assert.True(m.Settings.IsInvalidated)
            Assert.False(m.ReactivateLicense(code))
            Assert.False(m.ReactivateLicense(""))
            Assert.True(m.RemoveLicense())
            Assert.True(m.Settings.IsInvalidated)
        End Sub

    End Class

End Namespace
