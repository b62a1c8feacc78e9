' Starts Windows impersonation of a named account on the calling thread: LogonUserA yields a
' token, WindowsIdentity.Impersonate switches the thread to it, and the raw handle is then closed.
' impersonateValidUser tries one interactive logon and throws a Win32Exception if it fails.
' impersonateValidUserFromService walks a fixed sequence of logon types chosen by flags, logs each
' failure as a warning, and reports the outcome as a Boolean plus the logon type that worked. Both
' methods store the returned context in one instance field, so undoImpersonation must be called on
' the same instance after a success, and a later success replaces the earlier context.
Imports System.Security.Principal
Imports System.Runtime.InteropServices
Imports Gurock.SmartInspect
Imports Sysavia.Common.Logging

Public Class Impersonate

    ''' <summary>
    ''' Win32 logon type codes passed to LogonUserA as dwLogonType; impersonateValidUserFromService
    ''' pairs each ServiceImpersonationOptions flag with one of these four.
    ''' </summary>
    Dim LOGON32_LOGON_INTERACTIVE As Integer = 2
    Dim LOGON32_LOGON_NETWORK As Integer = 3
    Dim LOGON32_LOGON_SERVICE As Integer = 5
    Dim LOGON32_LOGON_NEW_CREDENTIALS As Integer = 9

    Dim LOGON32_PROVIDER_DEFAULT As Integer = 0
    Dim LOGON32_PROVIDER_WINNT50 As Integer = 3

    ''' <summary>
    ''' ANSI entry point that returns nonzero on success and writes the token into phToken; a VB
    ''' Declare records the last Win32 error, which is what lets Marshal.GetLastWin32Error report
    ''' why a logon failed.
    ''' </summary>
    Declare Ansi Function LogonUserA Lib "advapi32.dll" (ByVal lpszUsername As [String], _
    ByVal lpszDomain As [String], ByVal lpszPassword As [String], _
    ByVal dwLogonType As Integer, ByVal dwLogonProvider As Integer, _
    ByRef phToken As IntPtr) As Integer

    Declare Auto Function DuplicateToken Lib "advapi32.dll" (ByVal ExistingTokenHandle As IntPtr, _
    ByVal ImpersonationLevel As Integer, _
    ByRef DuplicateTokenHandle As IntPtr) As Integer

    Declare Auto Function RevertToSelf Lib "advapi32.dll" () As Long
    ''' <summary>
    ''' Releases the logon token once WindowsIdentity.Impersonate has been given it; its result is
    ''' not checked.
    ''' </summary>
    Declare Auto Function CloseHandle Lib "kernel32.dll" (ByVal handle As IntPtr) As Long

    ''' <summary>
    ''' Set by each successful impersonation and read by undoImpersonation; it stays Nothing until
    ''' the first success.
    ''' </summary>
    Dim impersonationContext As WindowsImpersonationContext
    ''' <summary>
    ''' Emprunte l'identité d'un utilisateur.
    ''' </summary>
    ''' <param name="userName">Un login EXISTANT SUR LA MACHINE!</param>
    ''' <param name="domain">A moins que ce login eu ncessite un domaine prédéfini</param>
    ''' <param name="password">Le paassword du login.</param>
    ''' <returns></returns>
    Public Function impersonateValidUser(userName As String, _
    domain As String, password As String) As Boolean
        '
        ' logon with the user to impersonate and obtain a token for it.
        '
        Dim tokenHandle As New IntPtr(0)
        Dim returnValue As Integer

        'On s'assure que le user existe sur la machine...
        returnValue = LogonUserA(userName, domain, password, _
        LOGON32_LOGON_INTERACTIVE, LOGON32_PROVIDER_DEFAULT, _
        tokenHandle)

        ' LogonUserA returns zero on failure, so CBool gives False; the error code is read before
        ' any other API call can overwrite it and is thrown, so this method returns True or
        ' throws, never False.
        If False = CBool(returnValue) Then
            Dim ret As Integer = Runtime.InteropServices.Marshal.GetLastWin32Error()
            Throw New System.ComponentModel.Win32Exception(ret)
        End If

        impersonationContext = WindowsIdentity.Impersonate(tokenHandle)

        CloseHandle(tokenHandle)

        'Finally, return.
        Return True
    End Function

    ''' <summary>
    ''' Emprunte l'identité d'un utilisateur depuis un service, en essayant les types de connexion demandés.
    ''' </summary>
    ''' <param name="userName"></param>
    ''' <param name="domain"></param>
    ''' <param name="password"></param>
    ''' <param name="logger"></param>
    ''' <param name="lastSuccessfulOptions"></param>
    ''' <returns></returns>
    Public Function impersonateValidUserFromService(userName As String, _
                                                   domain As String, _
                                                   password As String,
                                                   logger As Logging.AdvancedLogger,
                                                   ByRef lastSuccessfulOptions As ServiceImpersonationOptions,
                                                   Optional opt As ServiceImpersonationOptions = ServiceImpersonationOptions.TRYALL) As Boolean
        '
        ' logon with the user to impersonate and obtain a token for it.
        '
        Dim ret As Integer

        ' One handle serves every attempt: each LogonUserA call overwrites it, so after the jump
        ' to VALID it holds the token of the attempt that worked.
        Dim tokenHandle As New IntPtr(0)

        Dim returnValue As Integer
        ' Attempts run in the fixed order interactive, network, new credentials, service, each
        ' only when opt has that flag, and the first success ends the search. For example, with
        ' all four flags set, if the interactive logon fails and the network logon succeeds,
        ' lastSuccessfulOptions becomes LOGON32_LOGON_NETWORK and the last two types are never
        ' tried.
        If opt.HasFlag(ServiceImpersonationOptions.LOGON32_LOGON_INTERACTIVE) Then
            logger.Info(Me.GetType.Name & ".impersonateValidUserFromService(" & userName & ")- try ServiceImpersonationOptions.LOGON32_LOGON_INTERACTIVE...")
            returnValue = LogonUserA(userName, domain, password, LOGON32_LOGON_INTERACTIVE, LOGON32_PROVIDER_DEFAULT, tokenHandle)
            'OK Succès

            If False <> CBool(returnValue) Then
                lastSuccessfulOptions = ServiceImpersonationOptions.LOGON32_LOGON_INTERACTIVE
                logger.Info(Me.GetType.Name & ".impersonateValidUserFromService(" & userName & ")- ServiceImpersonationOptions.LOGON32_LOGON_INTERACTIVE succeeded!")
                'on sort, le compte est valide.
                GoTo VALID
            Else
                'KO issue
                logger.Warning(Me.GetType.Name & ".impersonateValidUserFromService(" & userName & ")- ServiceImpersonationOptions.LOGON32_LOGON_INTERACTIVE failed... Trying next...")
                ' The failure code becomes a Win32Exception only so its message can be logged;
                ' nothing is thrown and control moves on to the next enabled logon type.
                ret = Marshal.GetLastWin32Error()
                Dim msgWarn = New System.ComponentModel.Win32Exception(ret)
                logger.Warning(msgWarn)
            End If

        End If

        If opt.HasFlag(ServiceImpersonationOptions.LOGON32_LOGON_NETWORK) Then
            logger.Info(Me.GetType.Name & ".impersonateValidUserFromService(" & userName & ")- try ServiceImpersonationOptions.LOGON32_LOGON_NETWORK...")
            returnValue = LogonUserA(userName, domain, password, LOGON32_LOGON_NETWORK, LOGON32_PROVIDER_DEFAULT, tokenHandle)
            'OK Succès

            If False <> CBool(returnValue) Then
                lastSuccessfulOptions = ServiceImpersonationOptions.LOGON32_LOGON_NETWORK
                logger.Info(Me.GetType.Name & ".impersonateValidUserFromService(" & userName & ")- ServiceImpersonationOptions.LOGON32_LOGON_NETWORK succeeded!")
                'on sort, le compte est valide.
                GoTo VALID
            Else
                'KO issue
                logger.Warning(Me.GetType.Name & ".impersonateValidUserFromService(" & userName & ")- ServiceImpersonationOptions.LOGON32_LOGON_NETWORK failed... Trying next...")
                ret = Marshal.GetLastWin32Error()
                Dim msgWarn = New System.ComponentModel.Win32Exception(ret)
                logger.Warning(msgWarn)
            End If

        End If

        ' New-credentials logon is tried before service logon even though its code is higher, so
        ' the order follows these If blocks and not the numeric values.
        If opt.HasFlag(ServiceImpersonationOptions.LOGON32_LOGON_NEW_CREDENTIALS) Then
            logger.Info(Me.GetType.Name & ".impersonateValidUserFromService(" & userName & ")- try ServiceImpersonationOptions.LOGON32_LOGON_NEW_CREDENTIALS...")
            returnValue = LogonUserA(userName, domain, password, LOGON32_LOGON_NEW_CREDENTIALS, LOGON32_PROVIDER_DEFAULT, tokenHandle)
            'OK Succès

            If False <> CBool(returnValue) Then
                lastSuccessfulOptions = ServiceImpersonationOptions.LOGON32_LOGON_NEW_CREDENTIALS
                logger.Info(Me.GetType.Name & ".impersonateValidUserFromService(" & userName & ")- ServiceImpersonationOptions.LOGON32_LOGON_NEW_CREDENTIALS succeeded!")
                'on sort, le compte est valide.
                GoTo VALID
            Else
                'KO issue
                logger.Warning(Me.GetType.Name & ".impersonateValidUserFromService(" & userName & ")- ServiceImpersonationOptions.LOGON32_LOGON_NEW_CREDENTIALS failed... Trying next...")
                ret = Marshal.GetLastWin32Error()
                Dim msgWarn = New System.ComponentModel.Win32Exception(ret)
                logger.Warning(msgWarn)
            End If

        End If

        If opt.HasFlag(ServiceImpersonationOptions.LOGON32_LOGON_SERVICE) Then
            logger.Info(Me.GetType.Name & ".impersonateValidUserFromService(" & userName & ")- try ServiceImpersonationOptions.LOGON32_LOGON_SERVICE...")
            returnValue = LogonUserA(userName, domain, password, LOGON32_LOGON_SERVICE, LOGON32_PROVIDER_DEFAULT, tokenHandle)
            'OK Succès

            If False <> CBool(returnValue) Then
                lastSuccessfulOptions = ServiceImpersonationOptions.LOGON32_LOGON_SERVICE
                logger.Info(Me.GetType.Name & ".impersonateValidUserFromService(" & userName & ")- ServiceImpersonationOptions.LOGON32_LOGON_SERVICE succeeded!")
                'on sort, le compte est valide.
                GoTo VALID
            Else
                'KO issue
                logger.Warning(Me.GetType.Name & ".impersonateValidUserFromService(" & userName & ")- ServiceImpersonationOptions.LOGON32_LOGON_SERVICE failed... Trying next...")
                ret = Marshal.GetLastWin32Error()
                Dim msgWarn = New System.ComponentModel.Win32Exception(ret)
                logger.Warning(msgWarn)
            End If

        End If

' Reached only by falling through, when every enabled attempt failed or opt enabled none of the
' four types; resetting the ByRef value to Invalid means a value passed in by the caller never
' survives a failure.
INVALID:
        'si on n'a rien trouvé, alors sortie avec invalide
        'Finally, return.
        lastSuccessfulOptions = ServiceImpersonationOptions.Invalid
        Return False

' Reached only through the GoTo of a successful attempt, so tokenHandle holds a valid logon token
' here.
VALID:

        impersonationContext = WindowsIdentity.Impersonate(tokenHandle)

        CloseHandle(tokenHandle)

        'Finally, return.
        Return True
    End Function

    ''' <summary>
    ''' Fin de l'impersonation.
    ''' </summary>
    Public Sub undoImpersonation()
        ' Reverts the thread to the identity it had before the last successful impersonation;
        ' calling it before any success raises a NullReferenceException because the context is
        ' still Nothing.
        impersonationContext.Undo()

    End Sub

End Class
