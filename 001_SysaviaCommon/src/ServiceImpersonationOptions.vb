''' <summary>
''' Logon types Impersonate.impersonateValidUserFromService may try, in this order; TRYALL tries
''' each; Invalid reports that none succeeded.
''' </summary>
<Flags>
Public Enum ServiceImpersonationOptions
    Invalid = 0
    LOGON32_LOGON_INTERACTIVE = 1
    LOGON32_LOGON_NETWORK = 2
    LOGON32_LOGON_NEW_CREDENTIALS = 4
    LOGON32_LOGON_SERVICE = 8
    TRYALL = LOGON32_LOGON_INTERACTIVE Or LOGON32_LOGON_NETWORK Or LOGON32_LOGON_NEW_CREDENTIALS Or LOGON32_LOGON_SERVICE
End Enum
