Imports System.ComponentModel
Imports System.Xml.Serialization

''' <summary>
''' LicenseManager persists this class only through ToXml and FromXml and the caller's
''' delegates.
''' </summary>
Public Class LicenseStatus

    'as per enum definitions
    Public Method As LicensingMethod

    Public Manual_State As LicenseState_Manual
    Public Manual_ConfirmCode As String '(encrypted format)

    Public LMS_State As LicenseState_LMS
    Public LMS_TicketID As String       '(encrypted format)
    Public LMS_ConfirmCode As String '(encrypted format)

    Public ReadOnly Property UseLMS As Boolean
        Get
            'determine if we should be accessing LMS or not
            Return True
        End Get
    End Property

    Public ReadOnly Property IsInvalidated As Boolean
        Get
            'return invalid?
            Return True
        End Get
    End Property

    ''' <summary>
    ''' SaveStatus writes nothing when this returns Nothing or an empty string.
    ''' </summary>
    Public Function ToXml() As String
        Return Nothing
    End Function

    ''' <summary>
    ''' LoadStatus only calls this with non-empty XML, and the result replaces the manager's
    ''' current status.
    ''' </summary>
    Public Shared Function FromXml(ByVal xml As String) As LicenseStatus
        Return Nothing
    End Function

    Public Function SaveToXML() As String
        Return Nothing
    End Function

    Public Sub LoadFromXML(ByVal xml As String)
    End Sub

    Public Sub Clear()
    End Sub

End Class
