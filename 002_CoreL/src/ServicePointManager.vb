Imports System.Net
Imports Sysavia.Common.Logging

''' <summary>
''' The members of System.Net.ServicePointManager that LicensingClient sets, passed straight
''' through, plus SetTls12AsDefaultSecurityProtocol.
''' </summary>
Friend NotInheritable Class ServicePointManager

    ''' <summary>
    ''' These properties read and write process-wide settings, so a value set here applies to every
    ''' request the process makes afterwards, not only to the caller's.
    ''' </summary>
    Public Shared Property ServerCertificateValidationCallback As System.Net.Security.RemoteCertificateValidationCallback
        Get
            Return System.Net.ServicePointManager.ServerCertificateValidationCallback
        End Get
        Set(value As System.Net.Security.RemoteCertificateValidationCallback)
            System.Net.ServicePointManager.ServerCertificateValidationCallback = value
        End Set
    End Property

    Public Shared Property CheckCertificateRevocationList As Boolean
        Get
            Return System.Net.ServicePointManager.CheckCertificateRevocationList
        End Get
        Set(value As Boolean)
            System.Net.ServicePointManager.CheckCertificateRevocationList = value
        End Set
    End Property

    ''' <summary>
    ''' Adds TLS 1.2 to the process-wide security protocols.
    ''' </summary>
    Public Shared Sub SetTls12AsDefaultSecurityProtocol(ByVal logger As AdvancedLogger)
        ' Or-ing adds TLS 1.2 and keeps the protocols already enabled; for example Tls becomes
        ' Tls, Tls12, and a second call changes nothing.
        System.Net.ServicePointManager.SecurityProtocol = System.Net.ServicePointManager.SecurityProtocol Or SecurityProtocolType.Tls12
        ' The combined flags are logged by name, so the line shows every protocol now enabled, not
        ' only the one added.
        logger.Debug("Security protocols: " & System.Net.ServicePointManager.SecurityProtocol.ToString())
    End Sub

End Class
