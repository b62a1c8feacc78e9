''' <summary>
''' Specifies licensing method to use.
''' </summary>
Public Enum LicensingMethod

    ''' <summary>
    ''' No valid license.
    ''' </summary>
    None

    ''' <summary>
    ''' Manual license file (cannot be invalidated).
    ''' </summary>
    Manual

    ''' <summary>
    ''' Network license, but only 1 device is licensed. No roaming.
    ''' </summary>
    LMS_SingleLicense

    ''' <summary>
    ''' Enterprise plan (interactive). Works only if connected to the network.
    ''' </summary>
    LMS_Enterprise

End Enum


''' <summary>
''' License state of licensing method 'Manual'.
''' </summary>
Public Enum LicenseState_Manual

    ''' <summary>
    ''' License is invalid or not present.
    ''' </summary>
    NotPresent

    ''' <summary>
    ''' License is present and valid.
    ''' </summary>
    Installed

    ''' <summary>
    ''' License has been invalidated (only 'IsPermanent' licenses).
    ''' </summary>
    Invalidated

End Enum

''' <summary>
''' License state of methods 'LMS'.
''' </summary>
Public Enum LicenseState_LMS

    ''' <summary>
    ''' Invalid license or never requested before.
    ''' </summary>
    NotPresent

    ''' <summary>
    ''' Device has been successfully requested from server, but not yet approved.
    ''' </summary>
    Requested

    ''' <summary>
    ''' Requested device has been approved remotely, but not yet confirmed (local license file was not updated).
    ''' </summary>
    Approved

    ''' <summary>
    ''' License has been approved and confirmed, all corresponding files are installed.
    ''' </summary>
    Installed

    ''' <summary>
    ''' Device has been denied by the server.
    ''' </summary>
    Denied

    ''' <summary>
    ''' External invalidation/force removal/reactivation has been detected before the license could be confirmed.
    ''' </summary>
    Invalidated_NotConfirmed

    ''' <summary>
    ''' License has been requested, approved and confirmed before, but it is now invalid.
    ''' - If method = LMS_SingleLicense, this state also indicates that the device had been permanently invalidated by the user. 
    ''' </summary>
    Invalidated

    ''' <summary>
    ''' Indicates that the device had been permanently invalidated by the user. 
    ''' The license can now be reactivated, if the server allows for it.
    ''' </summary>
    ReactivationRequested

End Enum

''' <summary>
''' Licensing request type.
''' </summary>
Public Enum LicensingRequestType

    ''' <summary>
    ''' No specific licensing request.
    ''' </summary>
    None

    ''' <summary>
    ''' Submit user feedback.
    ''' </summary>
    SubmitFeedback

    ''' <summary>
    ''' Test network connection.
    ''' </summary>
    TestNetwork

    ''' <summary>
    ''' Get current contract details.
    ''' </summary>
    GetContractDetails

    ''' <summary>
    ''' Request a license (LMS).
    ''' </summary>
    RequestLicense

    ''' <summary>
    ''' Verify license state &amp; get license data (may/may not be linked to a license request).
    ''' </summary>
    GetLicenseStatusAndData

    ''' <summary>
    ''' Invalidate existing license.
    ''' </summary>
    InvalidateLicense

    ''' <summary>
    ''' Reactivate existing (invalidated) license.
    ''' </summary>
    ReactivateLicense

    ''' <summary>
    ''' Get current license state.
    ''' </summary>
    GetLicenseStatus

    ''' <summary>
    ''' Request a license with the approver's credentials instead of a ticket (LMS).
    ''' </summary>
    RequestNewLicenseNoTicket

End Enum


''' <summary>
''' Operation that is executed on the xValue of the registry key/value.
''' </summary>
Public Enum RegOp

    ''' <summary>
    ''' Registry operation 'Read' operates on xValue and requires no parameters.
    ''' </summary>
    Read

    ''' <summary>
    ''' Registry operation 'Write' operates on xValue and requires 1 parameter: xRefV.
    ''' </summary>
    Write

End Enum


''' <summary>
''' Why a license check failed. The zero value means no failure.
''' </summary>
Public Enum LicenseFailReason
    None
    NotFound
    NotVerified
    HID_Mismatch
    Expired
    Invalidated
End Enum
