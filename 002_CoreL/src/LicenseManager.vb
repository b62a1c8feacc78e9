Imports System.IO
Imports Sysavia.Common.Logging
Imports System
Imports System.Runtime.InteropServices
Imports System.Xml

''' <summary>
''' This class wraps licensing for one product. Where the status XML is kept is up to the
''' caller, through the two delegates.
''' </summary>
Public Class LicenseManager
    Implements ILoggerHost

#Region " Properties "

    Public Property LoggerSuppressed As Boolean Implements ILoggerHost.LoggerSuppressed

    Private logger As AdvancedLogger

    Private product As String

    Private licSettings As LicenseSettings  'settings prepared after CHECKING licensing status

    Private licStatus As LicenseStatus      'the licensing status (serializable)

    Private getStatusXML As Func(Of String) 'delegate to Build.LicenseStatus XML
    Private setStatusXML As Action(Of String) 'delegate to SAVE License.Status to XML

    Private licClient As LicensingClient 'to hold the client against the Licensing Module
    Public _storeconfiginuser As Boolean   'if set to TRUE, also store this SERVER setting in the User App Settings

    Public Property SILogger As AdvancedLogger Implements ILoggerHost.SILogger
        Get
            Return Me.logger
        End Get
        Set(ByVal value As AdvancedLogger)
            Me.logger = value
        End Set
    End Property

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Neither delegate is checked here. LoadStatus and SaveStatus invoke them directly, so
    ''' each must be set before its caller is used.
    ''' </summary>
    Public Sub New(ByVal product As String, ByVal logger As AdvancedLogger,
                   ByVal getStatusXML As Func(Of String),
                   ByVal setStatusXML As Action(Of String)
                  )
        Me.logger = logger
        Me.product = product
        Me.getStatusXML = getStatusXML
        Me.setStatusXML = setStatusXML
        Me.licClient = New LicensingClient()
    End Sub

#End Region

#Region " Status "

    Public Sub LoadStatus()

        'load the status
        Dim xml As String = Me.getStatusXML()
        ' Empty or missing XML leaves licStatus as it was, which is Nothing before the first
        ' successful load. Status can therefore return Nothing.
        If String.IsNullOrEmpty(xml) Then Return

        'xml to object
        Me.licStatus = LicenseStatus.FromXml(xml)
        Me.licClient.SetStatusContext(Me.licStatus)

    End Sub

    Public Sub SaveStatus()

        ' If nothing was loaded or set, nothing is written.
        If Me.licStatus Is Nothing Then Return

        'object to xml
        Dim xml As String = Me.licStatus.ToXml()

        'save the xml
        If Not String.IsNullOrEmpty(xml) Then

            ' An empty serialization is never passed on, so stored status is not replaced with
            ' an empty string.
            Me.setStatusXML(xml)
        End If

    End Sub

#End Region

#Region " Settings "

    ''' <summary>
    ''' The APP SHOULD CALL THIS to get the latest licensing information
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Settings As LicenseSettings
        Get
            ' This computes fresh settings on every read but does not store them in
            ' licSettings. Only IsLicensed and LoadLicense update the copy that HID_License
            ' and ExpiresDate read.
            Return getLicense()
        End Get
    End Property

    ''' <summary>
    ''' The APP SHOULD CALL THIS to check on the Licensing Status in the Background
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Status As LicenseStatus
        Get
            'return status
            Return licStatus
        End Get
    End Property

#End Region

#Region " LMS Connection "

    Public ReadOnly Property Connection As LicensingClient
        Get
            'return the current connection
            Return licClient
        End Get
    End Property

#End Region

#Region " HID Retrieval "


    ''' <summary>
    ''' Return the current Hardware ID in encrypted string format
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property HID_License As String
        Get

            'if there's a settings then use it
            If Me.licSettings IsNot Nothing Then

                'get from settings
                Return Me.licSettings.Terms.HardwareID

            Else

                'attempt to get the latest HID (with SID by DEFAULT)
                Return LicensingServices.GetHID_License(Me.product, True, Me.logger)

            End If

        End Get
    End Property

    Private _hid_hardware As String
    ''' <summary>
    ''' Unlike HID_License, this never reads licSettings and always asks for the current value.
    ''' </summary>
    Public ReadOnly Property HID_Hardware As String
        Get

            'attempt to get the latest HID (with SID by DEFAULT)
            Return LicensingServices.GetHID_Hardware(True, Me.logger)

        End Get
    End Property

#End Region

#Region " IsLicensed "

    ''' <summary>
    ''' This refreshes licSettings as a side effect, so later calls to HID_License and
    ''' ExpiresDate see this result.
    ''' </summary>
    Public Function IsLicensed(
                               Optional ByRef err As String = "",
                               Optional ByRef IsExpired As Boolean = False,
                               Optional ByRef isMismatchedHID As Boolean = False
                              ) As Boolean

        'initialize
        Me.licSettings = getLicense()

        'get settings
        err = Me.licSettings.UserFriendlyErrString
        IsExpired = Me.licSettings.IsExpired
        isMismatchedHID = Me.licSettings.MismatchedHID

        Return Me.licSettings.IsLicensed

    End Function

#End Region

#Region " ExpiryDate "

    ''' <summary>
    ''' licSettings starts as Nothing. Call IsLicensed or LoadLicense before this.
    ''' </summary>
    Public Function ExpiresDate() As DateTime
        Return Me.licSettings.Terms.ExpiresOn
    End Function

#End Region

#Region " INVALIDATE LICENSE "

    Public Function InvalidateLicense(Optional ByVal DoNotPerformLocalInvalidation As Boolean = False) As String
        Return LicensingServices.LockInvalidate(Me.product, Me.logger, DoNotPerformLocalInvalidation)
    End Function

    Public Function ReactivateLicense(ByVal code As String) As Boolean

        'test Me
        Dim rel As Boolean = LicensingServices.ValidateReactivationCode(Me.product, code, Me.logger)
        ' An invalid code returns before any release, so the invalidation stays in place.
        If rel = False Then
            Return False
        End If

        Return LicensingServices.ReleaseInvalidate(Me.product, Me.logger)

    End Function

#End Region

#Region " LOAD LICENSE "

    ''' <summary>
    ''' Re-Read a Licensing File! DO NOT LICENSE IT if it's invalid
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LoadLicense(Optional ByVal forceReload As Boolean = False)

        'load the license
        Me.licSettings = loadLicenseFromFile(forceReload)

    End Sub

#End Region

#Region " DELETE LICENSE "

    Public Function RemoveLicense() As Boolean
        Return LicensingServices.RemoveLicense(Me.product, Me.logger)
    End Function

#End Region

#Region " Internal Use Only "

#Region " GetLicenseFilePath "

    Private Function getLicenseFilePath(ByVal isPerUserPath As Boolean) As String
        Dim folder As Environment.SpecialFolder = If(isPerUserPath, Environment.SpecialFolder.ApplicationData, Environment.SpecialFolder.CommonApplicationData)
        Return Path.Combine(Environment.GetFolderPath(folder), "Sysavia", Me.product, Me.product & ".lic")
    End Function

#End Region

#Region " Load License "

    Private Function loadLicenseFromFile(Optional ByVal forceReload As Boolean = False) As LicenseSettings
        If Not forceReload AndAlso Me.licSettings IsNot Nothing Then Return Me.licSettings

        'the machine's license file, else the user's
        Dim fn As String = getLicenseFilePath(False)
        If Not File.Exists(fn) Then fn = getLicenseFilePath(True)
        Dim err As String = ""
        Return LicensingServices.LoadLicense(Me.product, fn, True, Me.logger, err)
    End Function

#End Region

#Region " Get License "

    Private Function getLicense() As LicenseSettings
        Return loadLicenseFromFile(True)
    End Function

#End Region

#End Region

    Public Sub Get_License_Details(ByRef IP As String, ByRef Version As String, ByRef err As String)
        Dim settings As LicenseSettings = getLicense()
        IP = settings.Terms.IP
        Version = settings.Terms.Version
        err = settings.UserFriendlyErrString
    End Sub


End Class
