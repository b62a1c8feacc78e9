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

    'license data as the LMS gives it
    Public Product As String
    Public ContractID As String
    Public HardwareID As String
    Public ExpectedCucmIP As String
    Public CcmTokenMax As Integer

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Status from the LMS's license data (status XML in UTF-8) and its ticket. Missing or
    ''' malformed data throws.
    ''' </summary>
    Public Sub New(ByVal licenseData As Byte(), ByVal ticketID As String)
        Me.LoadFromXML(Text.Encoding.UTF8.GetString(licenseData))
        Me.LMS_TicketID = ticketID
    End Sub

    Public ReadOnly Property UseLMS As Boolean
        Get
            'determine if we should be accessing LMS or not
            Return Me.Method = LicensingMethod.LMS_SingleLicense OrElse Me.Method = LicensingMethod.LMS_Enterprise
        End Get
    End Property

    Public ReadOnly Property IsInvalidated As Boolean
        Get
            'return invalid?
            If Me.UseLMS Then
                Return Me.LMS_State = LicenseState_LMS.Invalidated OrElse Me.LMS_State = LicenseState_LMS.Invalidated_NotConfirmed OrElse Me.LMS_State = LicenseState_LMS.ReactivationRequested
            End If
            Return Me.Manual_State = LicenseState_Manual.Invalidated
        End Get
    End Property

    ''' <summary>
    ''' SaveStatus writes nothing when this returns Nothing or an empty string.
    ''' </summary>
    Public Function ToXml() As String
        Return Me.SaveToXML()
    End Function

    ''' <summary>
    ''' LoadStatus only calls this with non-empty XML, and the result replaces the manager's
    ''' current status.
    ''' </summary>
    Public Shared Function FromXml(ByVal xml As String) As LicenseStatus
        Dim status As New LicenseStatus
        status.LoadFromXML(xml)
        Return status
    End Function

    Public Function SaveToXML() As String
        Using writer As New StringWriter()
            Call New XmlSerializer(GetType(LicenseStatus)).Serialize(writer, Me)
            Return writer.ToString()
        End Using
    End Function

    ''' <summary>
    ''' Takes every field from the XML.
    ''' </summary>
    Public Sub LoadFromXML(ByVal xml As String)
        Dim loaded As Object
        Using reader As New StringReader(xml)
            loaded = New XmlSerializer(GetType(LicenseStatus)).Deserialize(reader)
        End Using
        For Each f As Reflection.FieldInfo In GetType(LicenseStatus).GetFields()
            f.SetValue(Me, f.GetValue(loaded))
        Next
    End Sub

    Public Sub Clear()
        For Each f As Reflection.FieldInfo In GetType(LicenseStatus).GetFields()
            f.SetValue(Me, If(f.FieldType.IsValueType, Activator.CreateInstance(f.FieldType), Nothing))
        Next
    End Sub

End Class
