Imports System.Net
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.IO
Imports CoreR.Networking
Imports Sysavia.Common.Logging

''' <summary>
''' Every call to the license server goes through LMS_Query, so each public request method returns
''' Nothing when the server can't be reached and a LicensingResponse otherwise.
''' </summary>
Public Class LicensingClient

    Private LMS_BaseURL As String

    Private _licStatus As LicenseStatus
    Private _isViaProxy As Boolean


    ''' <summary>
    ''' The constructor is Friend, so only code in this assembly can create a client; the server URL
    ''' is fixed here and never changes afterwards.
    ''' </summary>
    Friend Sub New()
        getBaseURL()
    End Sub

    Private Sub getBaseURL()
        Me.LMS_BaseURL = "https://license.example/licmgr/li.aspx"
    End Sub


    ''' <summary>
    ''' RequestLicenseInvalidation and RequestLicenseReactivation read product, contract and
    ''' hardware from this context, so it must be set before either of them is called.
    ''' </summary>
    Friend Sub SetStatusContext(licStatus As LicenseStatus)
        Me._licStatus = licStatus
    End Sub


    Public ReadOnly Property URL As String
        Get
            Return LMS_BaseURL
        End Get
    End Property


    ''' <summary>
    ''' Only a query that reaches the server updates this value, so after a failed call it still
    ''' holds the previous result, which is False if no call has succeeded yet.
    ''' </summary>
    Public ReadOnly Property IsViaProxy As Boolean
        Get
            Return Me._isViaProxy
        End Get
    End Property


    ''' <summary>
    ''' There are three outcomes: Nothing means the server wasn't reached and is logged as an error,
    ''' Success returns True, and any other result code is logged as a warning and returns False.
    ''' </summary>
    Public Function Test(logger As AdvancedLogger) As Boolean
        Dim msg As String
        Dim result As LicensingResponse = Me.LMS_Query(New LicensingRequest With {.RequestType = LicensingRequestType.TestNetwork}, logger)

        If result Is Nothing Then
            msg = "Test request returns 'failed' [not reachable]."
            logger.Error(msg)
            Return False
        End If

        If result.Success Then
            msg = "Test request returns 'success'."
            logger.Info(msg)
            Return True
        End If

        msg = "Test request returns '{0}'.".CoreInvariant(result.ResultCode)
        logger.Warn(msg)
        Return False
    End Function


    ''' <summary>
    ''' The last argument is sent as TicketID whether it holds a ticket ID or a license ID.
    ''' </summary>
    Public Function GetLicenseStatus(product As String, contractID As String, firstName As String, lastName As String, email As String, hid As String, ticketIDorLicenseID As String, logger As AdvancedLogger) As LicensingResponse

        Dim request As New LicensingRequest
        request.RequestType = LicensingRequestType.GetLicenseStatus
        request.Product = product
        request.ContractID = contractID
        request.HardwareID = hid
        request.OwnerFirstName = firstName
        request.OwnerLastName = lastName
        request.OwnerEmail = email
        request.TicketID = ticketIDorLicenseID

        ' Output to debug the request to the log file
        logger.Debug(request.ToString())

        Return Me.LMS_Query(request, logger)
    End Function


    Public Function RequestNewLicense(product As String, contractID As String, firstName As String, lastName As String, email As String, comment As String, hid As String, logger As AdvancedLogger) As LicensingResponse
        Dim request As New LicensingRequest
        request.RequestType = LicensingRequestType.RequestLicense
        request.Product = product
        request.ContractID = contractID
        request.HardwareID = hid
        request.OwnerFirstName = firstName
        request.OwnerLastName = lastName
        request.OwnerEmail = email
        request.OwnerComment = comment
        ' Output to debug the request to the log file
        logger.Debug(request.ToString())

        Return Me.LMS_Query(request, logger)
    End Function


    ''' <summary>
    ''' This overload sends RequestNewLicenseNoTicket and leaves the owner fields unset; the
    ''' approver password is masked in the debug log by LicensingRequest.ToString.
    ''' </summary>
    Public Function RequestNewLicense(product As String, contractID As String, cucmIP As String, approverEmail As String, approverPassword As String, hid As String, logger As AdvancedLogger) As LicensingResponse
        Dim request As New LicensingRequest
        request.RequestType = LicensingRequestType.RequestNewLicenseNoTicket
        request.Product = product
        request.ContractID = contractID
        request.HardwareID = hid
        request.CUCM_IP = cucmIP
        request.ApproverEmail = approverEmail
        request.ApproverPassword = approverPassword
        ' Output to debug the request to the log file
        logger.Debug(request.ToString())

        Return Me.LMS_Query(request, logger)
    End Function


    ''' <summary>
    ''' A NullReferenceException is thrown here if SetStatusContext hasn't been called, because
    ''' _licStatus is read before the query is sent and outside any Try.
    ''' </summary>
    Public Function RequestLicenseInvalidation(logger As AdvancedLogger, Optional ByVal isManualResend As Boolean = False) As LicensingResponse
        '  At this point active licensing status = "VALID" and we are making
        '  a smart call to invalidate the license. e.g. from Admin. starter kit

        Dim request As New LicensingRequest
        request.RequestType = LicensingRequestType.InvalidateLicense
        request.Product = Me._licStatus.Product
        request.ContractID = Me._licStatus.ContractID

        request.HardwareID = Me._licStatus.HardwareID
        request.CUCM_IP = Me._licStatus.ExpectedCucmIP
        Dim result As LicensingResponse = Me.LMS_Query(request, logger)

        If result Is Nothing Then
            ' LMS not reachable
            Return Nothing
        Else
            ' Both branches return the same object, so the caller must check Success and
            ' ResultCode before acting on the local license.
            If result.Success Then
                ' Phone home has succeeded, return result with the code set as 
                ' this lets the client know which action to perform locally
                Return result
            Else
                ' SOMETHING IS UP ****NOT OK****, LOG FAILURE AND DO NOT INVALIDATE
                ' PROMPT CUSTOMER TO CALL HELPDESK
                Return result
            End If
        End If

    End Function


    ''' <summary>
    ''' The approver email and password are always sent, even when they are empty; this also
    ''' requires SetStatusContext first.
    ''' </summary>
    Public Function RequestLicenseReactivation(logger As AdvancedLogger, Optional ByVal approverEmail As String = "", Optional ByVal approverPassword As String = "") As LicensingResponse
        Dim request As New LicensingRequest
        request.RequestType = LicensingRequestType.ReactivateLicense
        request.Product = Me._licStatus.Product
        request.ContractID = Me._licStatus.ContractID
        request.ApproverEmail = approverEmail
        request.ApproverPassword = approverPassword

        Return Me.LMS_Query(request, logger)
    End Function


    Public Function GetContractDetails(contractID As String, logger As AdvancedLogger, Optional ByVal approverEmail As String = "", Optional ByVal approverPassword As String = "", Optional ByVal hid As String = "") As LicensingResponse
        Dim request As New LicensingRequest
        request.RequestType = LicensingRequestType.GetContractDetails
        request.ContractID = contractID
        request.HardwareID = hid
        ' The password is sent only when an email is given; otherwise both approver fields stay
        ' Nothing.
        If Not String.IsNullOrEmpty(approverEmail) Then
            request.ApproverEmail = approverEmail
            request.ApproverPassword = approverPassword
        End If

        Return Me.LMS_Query(request, logger)
    End Function


    Public Function GetLicenseStatusAndData(logger As AdvancedLogger) As LicensingResponse

        Dim request As New LicensingRequest
        request.RequestType = LicensingRequestType.GetLicenseStatusAndData

        Dim result As LicensingResponse = Me.LMS_Query(request, logger)

        If result Is Nothing Then
            ' LMS not reachable
            Return Nothing
        End If

        ' A failed server result is parsed here too, so LicenseData that is missing or malformed
        ' ends up in the Catch below.
        Try
            ' Extract LicenseData from response into new response (Flipped XML)
            Dim licStatus As New LicenseStatus(result.LicenseData, result.TicketID)

            ' responses let us determine token count based on contract type (client side)
            result.Contract_LicenseMax = licStatus.CcmTokenMax
            ' Contract_LicenseMax is never read from or written to the response XML, so this is
            ' the only place it gets a value.
            Return result
        Catch ex As Exception
            ' This overwrites the server's own ResultCode and message, and Success becomes False.
            result.SetError("ZZ999", ex.Message)
            Return result
        End Try

    End Function


    Public Function SubmitFeedback(comment As String, product As String, logger As AdvancedLogger) As LicensingResponse
        Dim request As New LicensingRequest
        request.RequestType = LicensingRequestType.SubmitFeedback
        request.OwnerComment = comment
        request.Product = product
        Return Me.LMS_Query(request, logger)
    End Function


    ''' <summary>
    ''' These ServicePointManager settings are process-wide, so they affect every HTTPS connection
    ''' in the application, not only this client.
    ''' </summary>
    Public Sub SetCipherSuiteAllowAllCerts(logger As AdvancedLogger)
        Dim msg As String = "Modifying ServicePointManager settings (Client validates server certs)..."
        ' The callback set below accepts a server certificate only when SslPolicyErrors is None,
        ' so chain, name or missing-certificate errors reject the connection.
        logger.LLHeader(msg, 2)
        ' Validate Server TLS certs
        ServicePointManager.ServerCertificateValidationCallback = Function(sender, certificate, chain, policyErrors) policyErrors = SslPolicyErrors.None
        ' Revocation lists are not checked, so a revoked certificate with an otherwise valid chain
        ' is accepted.
        ServicePointManager.CheckCertificateRevocationList = False
        ServicePointManager.SetTls12AsDefaultSecurityProtocol(logger)
    End Sub


    ''' <summary>
    ''' Nothing means the server was unreachable. Otherwise the response is either parsed from the
    ''' server or carries ZZ998 (empty body) or ZZ999 (any exception, including a parse failure).
    ''' </summary>
    Private Function LMS_Query(request As LicensingRequest, logger As AdvancedLogger) As LicensingResponse

        ' Apply certificate validation and TLS settings
        SetCipherSuiteAllowAllCerts(logger)

        Dim result As New LicensingResponse
        Dim requestXml As String = request.ToXml()
        logger.Debug($"PRE-CALL LMS REQUEST to '{Me.LMS_BaseURL}' with RequestType='{request.RequestType}'...")

        ' -------------------------------------------------------------------------------------------------------
        ' Internal Web Client - Direct or Default VIA Proxy
        ' 'Default Web Proxy' is also used for the nslookup requirement
        ' Call should only be allowed once (defaultWebPf returns/sets a cache variable)
        Dim webClient As MandatoryWebClient = MandatoryWebClient.Create(Me.LMS_BaseURL, "", logger)

        ' No HTTP request is sent on this path unless MandatoryWebClient has already confirmed the
        ' URL is reachable, directly or through a proxy.
        If webClient.IsSuccessful Then
            Me._isViaProxy = webClient.IsViaProxy
            logger.Info($"MANDATORY URL '{Me.LMS_BaseURL}' reachable via {webClient.AccessDescription}")
            Try
                Dim httpRequest As Net.HttpWebRequest = webClient.HttpRequest
                logger.Debug("HTTP Web request created")

                ' Set request method to POST else GET can fail when proxy requires authentication
                httpRequest.Method = System.Net.WebRequestMethods.Http.Post

                ' The byte count of the UTF-8 body can exceed the character count; for example,
                ' "é" becomes 2 bytes.
                Dim byteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(requestXml)

                ' ********************************************************************************************************
                ' Add our HttpContent (e.g. XML or HTTP GET field-values) to the RequestStream
                ' ********************************************************************************************************
                Dim requestStream As Stream
                requestStream = httpRequest.GetRequestStream()

                ' write bytes to requeststream for transmit
                requestStream.Write(byteArray, 0, byteArray.Length)
                ' The request stream must be closed so the body is complete before GetResponse is
                ' called.
                requestStream.Close()

                Dim streamreader As StreamReader

                ' Get Response from submission
                Dim httpResponse As HttpWebResponse
                ' GetResponse throws a WebException for an HTTP error status, which ends up as
                ' ZZ999 with the exception message.
                httpResponse = DirectCast(httpRequest.GetResponse(), HttpWebResponse)
                logger.Debug("Received HTTP Web response from LMS")
                streamreader = New StreamReader(httpResponse.GetResponseStream(), System.Text.Encoding.UTF8)
                Dim xmlResponse As String = streamreader.ReadToEnd

                logger.Debug($"Received response document (length:{xmlResponse.Length.ToString()})")
                ' A whitespace-only body still goes to FromXml and will probably fail there as
                ' ZZ999.
                If Not String.IsNullOrEmpty(xmlResponse) Then
                    ' Validate theres an XML response - read response stream
                    result = LicensingResponse.FromXml(xmlResponse)
                Else
                    result.SetError("ZZ998", "Response document is empty.")
                End If

            Catch ex As Exception
                logger.Warn("Unexpected error during call")
                result.SetError("ZZ999", ex.Message)
            End Try
            ' This runs after the Catch, so the client is closed whether or not the exchange
            ' succeeded.
            webClient.Close(logger)
        Else
            logger.Warn($"MANDATORY URL '{Me.LMS_BaseURL}' unreacahble via '{webClient.AccessDescription}':'{webClient.ErrorDescription}'")
            ' Callers treat Nothing as "not reachable", which is different from a response with
            ' Success = False.
            result = Nothing
        End If

        Return result
    End Function

End Class


''' <summary>
''' This is the request document posted to the server; fields that aren't set are still written as
''' empty elements by ToXml.
''' </summary>
Public Class LicensingRequest

    Public RequestType As LicensingRequestType                          ' Request Type - Test/GetStatus/RequestNew/Invalidate/Reactivate


    ' REQUIRED ON FIRST CALL
    Public SysaviaRsaCapable As Boolean

    '** Required for ALL requests (Get or Send) Must of course select from contProd, contWritable and validate own access to selected contract (for GetLicense)
    Public ContractID As String                                         ' the contract number

    ' REQUIRED FOR GET / SEND
    Public Product As String                                            ' e.g.UCM or CER

    ' REQUIRED FOR ALL Get/Send (secondary ID of hardware currently running license)
    '** Need to login to corporate contract (one too many CUCM on same corporate contract then only one hardware will be made valid)
    Public HardwareID As String                                         ' PCHARDWAREID - from current lic db or current application.PCHardawareID (depends on if make active or not but should be the same)

    Public CUCM_IP As String                                            '** The client may specify the CUCM IP for Standalone licensing path


    ' Required to send corresponding by Mail/smtp
    Public OwnerFirstName As String                                     ' Consultant on TAC 
    Public OwnerLastName As String
    Public OwnerEmail As String

    Public OwnerComment As String                                       ' Used for SendFeedback and RequestNewLicense


    ' For requests with a TIcketID response
    Public TicketID As String


    ' *** USED FOR INVALIDATION REQUESTS ***
    Public InvalidationCode As String                                   ' Code given by license server to complete deactivation of license

    ' *** AUTOMATIC APPROVAL SCENARIO - THROUGHOUTLICENSING WORKFLOW ***
    Public IsAutoApproval As Boolean

    ' *** CUSTOMER DIRECT APPROVAL SCENARIO - STANDALONE LICENSING ***
    ' Sent by the client during a request for new US (with no TAC/JIRA ticket)
    Public ApproverEmail As String
    Public ApproverPassword As String

    Public Sub SetHardwareID(hid As String)
        Me.HardwareID = hid
    End Sub


    Public Function ToXml() As String
        Dim xml As String =
            "<request>".NewLine() +
            "  <RequestType>%requestType%</RequestType>".NewLine() +
            "  <ContractID>%CONTRACTID%</ContractID>".NewLine() +
            "  <SysaviaRsaCapable>%rsaCapable%</SysaviaRsaCapable>".NewLine() +
            "  <Product>%PRODUCT%</Product>".NewLine() +
            "  <HardwareID>%HARDWAREID%</HardwareID>".NewLine() +
            "  <CUCM_IP>%CUCMIP%</CUCM_IP>".NewLine() +
            "  <OwnerFirstName>%OWNERFIRSTNAME%</OwnerFirstName>".NewLine() +
            "  <OwnerLastName>%OWNERLASTNAME%</OwnerLastName>".NewLine() +
            "  <OwnerEmail>%OWNEREMAIL%</OwnerEmail>".NewLine() +
            "  <OwnerComment>%COMMENT%</OwnerComment>".NewLine() +
            "  <TicketID>%TICKETID%</TicketID>".NewLine() +
            "  <InvalidationCode>%INVALIDATIONCODE%</InvalidationCode>".NewLine() +
            "  <IsAutoApproval>%AUTOAPPROVAL%</IsAutoApproval>".NewLine() +
            "  <ApproverEmail>%APPROVEREMAIL%</ApproverEmail>".NewLine() +
            "  <ApproverPwd>%APPROVERPWD%</ApproverPwd>".NewLine() +
            "</request>"
        ' The array alternates token and value, so entries must be added and removed in pairs.
        ' Each token is wrapped in % on both sides, so no token is a substring of another.
        Return xml.ReplaceToken(
        {"%requestType%", Me.RequestType.ToString(),
         "%CONTRACTID%", Me.ContractID,
         "%rsaCapable%", Me.SysaviaRsaCapable.ToString(),
         "%PRODUCT%", Me.Product,
         "%HARDWAREID%", Me.HardwareID,
         "%CUCMIP%", Me.CUCM_IP,
         "%OWNERFIRSTNAME%", Me.OwnerFirstName,
         "%OWNERLASTNAME%", Me.OwnerLastName,
         "%OWNEREMAIL%", Me.OwnerEmail,
         "%COMMENT%", Me.OwnerComment,
         "%TICKETID%", Me.TicketID,
         "%INVALIDATIONCODE%", Me.InvalidationCode,
         "%AUTOAPPROVAL%", Me.IsAutoApproval.ToString(),
         "%APPROVEREMAIL%", Me.ApproverEmail,
         "%APPROVERPWD%", Me.ApproverPassword
        })
    End Function


    ''' <summary>
    ''' String.Format puts the issuedDate and licenseData elements in place of {0} in the input. Any
    ''' other single brace in the text makes it throw a FormatException.
    ''' </summary>
    Public Shared Function FromXml(xml As String) As LicensingRequest
        Dim r As New LicensingRequest
        Dim pseudoDummy As String = "<issuedDate>============ MUST ACCESS VIA A CUST. FORM: TO READ THIS DATA ============</issuedDate>".NewLine() +
        "     <licenseData>LICENSE_DATA_PLACEHOLDER</licenseData>"
        xml = String.Format(xml, pseudoDummy)

        Using reader As New StringReader(xml)
            Using doc As New XmlX(reader)
                ' Every field is assigned on each pass, so if there are several nodes, the last
                ' one wins.
                For Each node As XmlX.XmlXNode In doc
                    ' If an invalid type is passed we shall let the parse exception terminate everything
                    r.RequestType = DirectCast([Enum].Parse(GetType(LicensingRequestType), node.XPath("RequestType").String), LicensingRequestType)

                    ' Read the rest of the elements
                    r.ContractID = node.XPath("ContractID").String
                    r.SysaviaRsaCapable = node.XPath("SysaviaRsaCapable").Bool
                    r.Product = node.XPath("Product").String
                    r.HardwareID = node.XPath("HardwareID").String
                    r.CUCM_IP = node.XPath("CUCM_IP").String
                    r.OwnerFirstName = node.XPath("OwnerFirstName").String
                    r.OwnerLastName = node.XPath("OwnerLastName").String
                    r.OwnerEmail = node.XPath("OwnerEmail").String
                    r.OwnerComment = node.XPath("OwnerComment").String
                    r.TicketID = node.XPath("TicketID").String
                    r.InvalidationCode = node.XPath("InvalidationCode").String
                    r.IsAutoApproval = node.XPath("IsAutoApproval").Bool
                    r.ApproverEmail = node.XPath("ApproverEmail").String
                    r.ApproverPassword = node.XPath("ApproverPwd").String
                Next
            End Using
        End Using
        Return r
    End Function


    Public Overrides Function ToString() As String
        Dim s As String =
            "LicensingRequest:".NewLine() +
            "  RequestType: '{0}'".NewLine() +
            "  CONTRACTID: '{1}'".NewLine() +
            "  RsaCapable: '{2}'".NewLine() +
            "  PRODUCT: '{3}'".NewLine() +
            "  HARDWAREID: '{4}'".NewLine() +
            "  CUCM_IP: '{5}'".NewLine() +
            "  OWNERFIRSTNAME: '{6}'".NewLine() +
            "  OWNERLASTNAME: '{7}'".NewLine() +
            "  OWNEREMAIL: '{8}'".NewLine() +
            "  COMMENT: '{9}'".NewLine() +
            "  TICKET_ID: '{10}'".NewLine() +
            "  INVALIDATION_CODE: '{11}'".NewLine() +
            "  AUTOAPPROVAL: '{12}'".NewLine() +
            "  APPROVEREMAIL: '{13}'".NewLine() +
            "  APPROVERPWD: '{14}'"
        ' An empty password stays empty, so the log still shows whether one was supplied, but
        ' never its value.
        Dim maskedPassword As String = If(String.IsNullOrEmpty(ApproverPassword), "", "********")
        ' The format has placeholders {0} to {14}, so the arguments must stay in this order.
        Return String.Format(s, RequestType, ContractID, SysaviaRsaCapable, Product, HardwareID, CUCM_IP, OwnerFirstName, OwnerLastName, OwnerEmail, OwnerComment, TicketID, InvalidationCode, IsAutoApproval, ApproverEmail, maskedPassword)
    End Function

End Class   ' /Class LicensingRequest


''' <summary>
''' This is the server's reply. LicenseData and Contract_LicenseMax are not part of ToXml or
''' FromXml.
''' </summary>
Public Class LicensingResponse
    ' XML tags from server are stird
    ' So field-names must be lower case and no underscore, all-else should match the xml field name

    Public RequestType As LicensingRequestType                              ' The request that triggred this response

    Public Success As Boolean                                               ' Overall pass / fail
    Public ResultCode As String
    Public ResultMessage As String

    Public Contract_ID As String                                            ' Contract ID (can change to secondry ID controlling the actual lic)
    Public Contract_Product As String                                       ' Contract product name
    Public Contract_LicenseType As String
    Public Contract_LicenseMax As Integer
    Public Contract_CUCM_IP As String

    Public Contract_Registered As String
    Public Contract_Maintenance As String
    Public Contract_Expiry As String

    Public Contract_Status As String
    Public Contract_Company As String
    Public Contract_Address1 As String
    Public Contract_Address2 As String
    Public Contract_Country As String
    Public Contract_EmailDomain As String

    Public Contract_Approvers As String

    Public TicketID As String                                               ' may be returned and copied to request if complete client-server integration available

    Public LicenseStatus As String                                          ' The current explicitely-cached lic server status of the license
    Public LicenseData As Byte()                                            ' Used to store the entire license from the server
    Public ReactivationCode As String

    ''' <summary>
    ''' SetSuccess and SetError overwrite all three result fields; msg defaults to an empty string,
    ''' not Nothing.
    ''' </summary>
    Public Sub SetSuccess(code As String, Optional msg As String = "")
        Me.Success = True
        Me.ResultCode = code
        Me.ResultMessage = msg
    End Sub

    Public Sub SetError(code As String, Optional msg As String = "")
        Me.Success = False
        Me.ResultCode = code
        Me.ResultMessage = msg
    End Sub

    ''' <summary>
    ''' Success is written as "True" or "False", which Boolean.TryParse in FromXml reads back.
    ''' </summary>
    Public Function ToXml() As String
        Dim quote As String = Chr(34)
        ' For license and token expiry see lmsLicGenCore.asp to ensure uniqueness to prevent found from appearing in multiple node levels (.find not xpath)

        Dim xml As String =
            ("<response success=" + quote + "%SUCCESS%" + quote + " result=" + quote + "%RESULTCODE%" + quote + " message=" + quote + "%RESULTMESSAGE%" + quote + ">").NewLine() +
            "    <ContractID>%CONTRACTID%</ContractID>".NewLine() +
            "    <TicketID>%TICKETID%</TicketID>".NewLine() +
            "    <LicenseStatus>%LICENSESTATUS%</LicenseStatus>".NewLine() +
            "    <ReactivationCode>%REACTIVATIONCODE%</ReactivationCode>".NewLine() +
            "    <!-- START: CONTRACT INFORMATION -->".NewLine() +
            "    <Contract_ID>%CONTRACT_ID%</Contract_ID>".NewLine() +
            "    <Contract_Product>%CONTRACT_PRODUCT%</Contract_Product>".NewLine() +
            "    <Contract_LicenseType>%CONTRACT_LICENSETYPE%</Contract_LicenseType>".NewLine() +
            "    <Contract_CUCM_IP>%CONTRACT_CUCMIP%</Contract_CUCM_IP>".NewLine() +
            "    <Contract_Registered>%CONTRACT_REGISTERED%</Contract_Registered>".NewLine() +
            "    <Contract_Maintenance>%CONTRACT_MAINTENANCE%</Contract_Maintenance>".NewLine() +
            "    <Contract_Expiry>%CONTRACT_EXPIRY%</Contract_Expiry>".NewLine() +
            "    <Contract_Status>%CONTRACT_STATUS%</Contract_Status>".NewLine() +
            "    <Contract_Company>%CONTRACT_COMPANY%</Contract_Company>".NewLine() +
            "    <Contract_Address1>%CONTRACT_ADDRESS1%</Contract_Address1>".NewLine() +
            "    <Contract_Address2>%CONTRACT_ADDRESS2%</Contract_Address2>".NewLine() +
            "    <Contract_Country>%CONTRACT_COUNTRY%</Contract_Country>".NewLine() +
            "    <Contract_EmailDomain>%CONTRACT_EMAILDOMAIN%</Contract_EmailDomain>".NewLine() +
 "   <Contract_Approvers>%CONTRACT_APPROVERS%</Contract_Approvers>".NewLine() +
            "    <!-- END:  CONTRACT INFORMATION -->".NewLine() +
            "</response>"

        ' %CONTRACTID% and %CONTRACT_ID% are both filled from Contract_ID, so the two elements
        ' always carry the same value.
        Return xml.ReplaceToken(
        {"%SUCCESS%", Me.Success.ToString(),
         "%RESULTCODE%", Me.ResultCode,
         "%RESULTMESSAGE%", Me.ResultMessage,
         "%CONTRACTID%", Me.Contract_ID,
         "%TICKETID%", Me.TicketID,
         "%LICENSESTATUS%", Me.LicenseStatus,
         "%REACTIVATIONCODE%", Me.ReactivationCode,
         "%CONTRACT_ID%", Me.Contract_ID,
         "%CONTRACT_PRODUCT%", Me.Contract_Product,
         "%CONTRACT_LICENSETYPE%", Me.Contract_LicenseType,
         "%CONTRACT_CUCMIP%", Me.Contract_CUCM_IP,
         "%CONTRACT_REGISTERED%", Me.Contract_Registered,
         "%CONTRACT_MAINTENANCE%", Me.Contract_Maintenance,
         "%CONTRACT_EXPIRY%", Me.Contract_Expiry,
         "%CONTRACT_STATUS%", Me.Contract_Status,
         "%CONTRACT_COMPANY%", Me.Contract_Company,
            "%CONTRACT_ADDRESS1%", Me.Contract_Address1,
         "%CONTRACT_ADDRESS2%", Me.Contract_Address2,
         "%CONTRACT_COUNTRY%", Me.Contract_Country,
         "%CONTRACT_EMAILDOMAIN%", Me.Contract_EmailDomain,
         "%CONTRACT_APPROVERS%", Me.Contract_Approvers
         })
    End Function

    Public Shared Function FromXml(xml As String) As LicensingResponse

        Dim r As New LicensingResponse

        Using reader As New StringReader(xml)
            Using doc As New XmlX(reader)

                Dim root As XmlX.XmlXNode = doc.Root

                ' If the text isn't a valid Boolean, TryParse sets Success to False instead of
                ' throwing. The comparison ignores case, so "true" and "True" both parse.
                Boolean.TryParse(root.XPath("success").String, r.Success)

                ' Add root level licensing response
                ' --------------------------------------------------------------------------------
                r.ResultCode = root.XPath("result").String
                r.ResultMessage = root.XPath("message").String

                Dim requestTypeName As String = root.XPath("lic_request").String
                ' A lic_request value that isn't a LicensingRequestType name makes Enum.Parse
                ' throw, which LMS_Query reports as ZZ999.
                r.RequestType = DirectCast([Enum].Parse(GetType(LicensingRequestType), requestTypeName), LicensingRequestType)

                ' Add root level contract information
                ' ----------------------------------------------------------------------------------
                r.Contract_ID = root.XPath("ContractID").String
                r.TicketID = root.XPath("TicketID").String
                ' Trailing NUL characters are removed; for example, "VALID" followed by two NULs
                ' becomes "VALID".
                r.LicenseStatus = root.XPath("LicenseStatus").String.TrimEnd(ChrW(0))
                r.ReactivationCode = root.XPath("ReactivationCode").String

                ' Add CONTRACT PROPERTIES (Any of the readily available properties)
                ' ---------------------------------------------------------------------------
                r.Contract_ID = root.XPath("Contract_ID").string
                r.Contract_Product = root.XPath("Contract_Product").string
                r.Contract_LicenseType = root.XPath("Contract_LicenseType").string

                r.Contract_CUCM_IP = root.XPath("Contract_CUCM_IP").string
                r.Contract_Registered = root.XPath("Contract_Registered").string
                r.Contract_Maintenance = root.XPath("Contract_Maintenance").string
                r.Contract_Expiry = root.XPath("Contract_Expiry").string
                r.Contract_Status = root.XPath("Contract_Status").string
                r.Contract_Company = root.XPath("Contract_Company").string
                r.Contract_Address1 = root.XPath("Contract_Address1").string
                r.Contract_Address2 = root.XPath("Contract_Address2").string
                r.Contract_Country = root.XPath("Contract_Country").string
                r.Contract_EmailDomain = root.XPath("Contract_EmailDomain").string
                r.Contract_Approvers = root.XPath("Contract_Approvers").string
            End Using
        End Using

        Return r
    End Function


    Public Overrides Function ToString() As String
        Dim s As String =
          vbNewLine + "LicensingResponse:" + vbNewLine +
          "  LIC_REQUEST: '{0}'" + vbNewLine +
          "  SUCCESS: '{1}'" + vbNewLine +
          "  RESULTCODE: '{2}'" + vbNewLine +
          "  RESULTMESSAGE: '{3}'" + vbNewLine +
          "  CONTRACTID: '{4}'" + vbNewLine +
          "  TICKET_ID: '{5}'" + vbNewLine +
          "  LICENSESTATUS: '{6}'" + vbNewLine +
          "  REACTIVATIONCODE: '{7}'" + vbNewLine +
          "  [CONTRACT_GROUP] CONTRACT_ID: '{8}'" + vbNewLine +
          "  CONTRACT_PRODUCT: '{9}'" + vbNewLine +
          "  CONTRACT_LICENSETYPE: '{10}'" + vbNewLine
        ' Contract_ID is passed twice to fill {4} and {8}; only these eleven fields appear in the
        ' log.
        Return String.Format(s, RequestType, Success, ResultCode, ResultMessage, Contract_ID, TicketID, LicenseStatus, ReactivationCode, Contract_ID, Contract_Product, Contract_LicenseType)
    End Function

End Class   ' /Class LicensingResponse
