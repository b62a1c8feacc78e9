Imports CoreL
Imports Xunit

Namespace CoreLTests

    ' Request and response documents out and back in.
    Public Class LicensingXmlTests

        ''' <summary>
        ''' A minimal server response. lic_request must name a known request type, and success is
        ''' read from "True".
        ''' </summary>
        Private Const Response As String = "<response lic_request=""TestNetwork"" success=""True"" result=""OK"" message=""""><LicenseStatus>VALID</LicenseStatus></response>"

        <Fact>
        Public Sub Request_WrittenAndReadBack_PasswordMasked()
            Dim r As New LicensingRequest With {.RequestType = LicensingRequestType.RequestNewLicenseNoTicket, .ContractID = "C-1", .SysaviaRsaCapable = True,
                .Product = "P", .HardwareID = "H", .CUCM_IP = "cucm.example", .OwnerEmail = "o@example.com", .IsAutoApproval = True, .ApproverPassword = "secret"}

            ' ToXml followed by FromXml must keep every field that ToString shows.
            Dim back As LicensingRequest = LicensingRequest.FromXml(r.ToXml())

            Assert.Equal(r.ToString(), back.ToString())
            Assert.Equal("secret", back.ApproverPassword)
            ' ToString leaves the password out, so comparing ToString alone would not catch its
            ' loss; the assert above checks it directly.
            Assert.DoesNotContain("secret", r.ToString())
        End Sub

        <Fact>
        Public Sub Response_WrittenAndReadBack()
            Dim r As New LicensingResponse With {.Contract_ID = "C-1", .TicketID = "T-9", .LicenseStatus = "VALID", .ReactivationCode = "R", .Contract_Product = "P", .Contract_LicenseType = "Basic"}
            ' SetError adds error data to the response, so that data is part of the round trip as
            ' well.
            r.SetError("E1", "denied")

            ' ToXml leaves out lic_request, which the server's documents carry.
            Dim back As LicensingResponse = LicensingResponse.FromXml(r.ToXml().Replace("<response ", "<response lic_request=""None"" "))

            Assert.Equal(r.ToString(), back.ToString())
        End Sub

        <Fact>
        Public Sub Response_BadSuccessIsFalse_BadLicRequestThrows()
            ' A success value other than "True" reads as False rather than failing. An unknown
            ' lic_request value throws ArgumentException.
            Assert.True(LicensingResponse.FromXml(Response).Success)
            Assert.False(LicensingResponse.FromXml(Response.Replace("""True""", """yes""")).Success)
            Assert.Throws(Of ArgumentException)(Function() LicensingResponse.FromXml(Response.Replace("TestNetwork", "Nonsense")))
        End Sub

    End Class

End Namespace
