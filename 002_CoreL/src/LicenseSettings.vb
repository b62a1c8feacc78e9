' Holds the result of one license check: the terms read from the license file (or the placeholder
' terms built when loading failed), the reason it failed and a message for the user. IsLicensed,
' MismatchedHID, IsExpired and IsInvalidated are all derived from that single fail reason, so
' exactly one kind of failure is reported at a time.
Imports System.Runtime.InteropServices
Imports Sysavia.Common.Logging
Imports System

Public Class LicenseSettings

#Region " private stuffs "

    Private _failedReason As LicenseFailReason
    Private _errorMsg As String
    Private _logger As AdvancedLogger
    Private _terms As SysaviaRSA.LicenseTerms

#End Region

#Region " constructor "

    Friend Sub New(ByVal terms As SysaviaRSA.LicenseTerms, ByVal logger As AdvancedLogger, _
                   Optional ByVal failReason As LicenseFailReason = Nothing, _
                   Optional ByVal errMsg As String = "")

        'get terms
        Me._terms = terms

        'get logger
        Me._logger = logger

        'get fail reason
        Me._failedReason = failReason

        'get err msg
        Me._errorMsg = errMsg

    End Sub

#End Region

#Region " IsLicensed "

    Public ReadOnly Property IsLicensed() As Boolean
        Get
            ' Comparing an enum to Nothing compares it with the enum's zero value, which is also
            ' the constructor's default failReason, so settings built without a reason count as
            ' licensed.
            Return (Me.FailReason = Nothing)
        End Get
    End Property

    Public ReadOnly Property FailReason() As LicenseFailReason
        Get
            Return Me._failedReason
        End Get
    End Property

    Public ReadOnly Property UserFriendlyErrString() As String
        Get
            Return Me._errorMsg
        End Get
    End Property

    Public ReadOnly Property MismatchedHID() As Boolean
        Get
            Return If(Me.FailReason = LicenseFailReason.HID_Mismatch, True, False)
        End Get
    End Property

    Public ReadOnly Property IsExpired() As Boolean
        Get
            Return If(Me.FailReason = LicenseFailReason.Expired, True, False)
        End Get
    End Property

    Public ReadOnly Property IsInvalidated() As Boolean
        Get
            Return If(Me.FailReason = LicenseFailReason.Invalidated, True, False)
        End Get
    End Property

    Public ReadOnly Property Terms() As SysaviaRSA.LicenseTerms
        Get
            Return Me._terms
        End Get
    End Property

#End Region

#Region " ExpiryDaysInDays "

    Public Function ExpiryInDays() As Integer
        ' CInt rounds to the nearest whole number, with halves going to the even number: 2.6 days
        ' left gives 3, 2.5 gives 2, and a date 0.4 days past gives 0. Dates further in the past
        ' give negative results.
        Return CInt(Me._terms.ExpiresOn.Subtract(DateTime.Now).TotalDays)
    End Function

#End Region

#Region " LogMe "

    ''' <summary>
    ''' The lines go into a message created on the logger passed in, not on the one this instance
    ''' was built with.
    ''' </summary>
    Public Sub LogMe(ByVal logger As AdvancedLogger)

        'create a new logger message
        Dim message As New LoggerMessage("Please validate the following", logger)
        message.AddLine("Address: " & Me._terms.HardwareID)
        message.AddLine("Is Licensed: " & Me.IsLicensed)
        message.AddLine("Is Expired: " & Me.IsExpired)
        message.AddLine("Is Invalidated: " & Me.IsInvalidated)

    End Sub

#End Region

End Class
