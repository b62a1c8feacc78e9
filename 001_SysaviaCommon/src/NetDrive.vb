' Maps a UNC share to a local drive letter through the ANSI WNetAddConnection2 API, unmaps it with
' WNetCancelConnection2, and probes letters E to Z for one not in use. ConnectAndTest wraps
' Connect: it impersonates the drive account through Impersonate.impersonateValidUserFromService,
' maps the share under that identity, then undoes the impersonation whether the mapping worked or
' not. Each method is Shared, logs through the AdvancedLogger it receives and reports its outcome
' as a Boolean, and Connect also returns error text through its ByRef msg.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports Gurock.SmartInspect
Imports Sysavia.Common.Logging

Public Class NetDrive

#Region "Declaration des objets Windows nécessaires"
    ''' <summary>
    ''' Sequential layout keeps the fields in the order the Win32 NETRESOURCE structure expects, so
    ''' fields must not be reordered or removed.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure NETRESOURCE

        Public dwScope As Integer
        Public dwType As Integer
        Public dwDisplayType As Integer
        Public dwUsage As Integer
        Public lpLocalName As [String]
        Public lpRemoteName As [String]
        Public lpComment As [String]
        Public lpProvider As [String]
    End Structure

    ''' <summary>
    ''' Returns 0 on success or a Win32 error code; the password argument comes before the user
    ''' name, as in the native signature.
    ''' </summary>
    Public Declare Ansi Function WNetAddConnection2 Lib "mpr.dll" Alias "WNetAddConnection2A" (ByRef lpNetResource As NETRESOURCE, <MarshalAs(UnmanagedType.LPStr)> lpPassword As String, <MarshalAs(UnmanagedType.LPStr)> lpUserName As String, dwFlags As Integer) As Integer

    ''' <summary>
    ''' Disconnect passes fForce as 1, asking Windows to drop the connection even while it is in
    ''' use.
    ''' </summary>
    Public Declare Ansi Function WNetCancelConnection2 Lib "mpr.dll" Alias "WNetCancelConnection2A" (lpName As String, dwFlags As Integer, fForce As Integer) As Integer
#End Region

    ''' <summary>
    ''' Mapper un disque sur un serveur donn et un login donn.
    ''' </summary>
    ''' <param name="serverpath">\\203.0.113.10\path où on insère ou retire nos fichiers à stocker</param>
    ''' <param name="driveletter">"M:\"</param>
    ''' <param name="username">Login</param>
    ''' <param name="password">Password</param>
    ''' <returns></returns>
    Public Shared Function Connect(serverpath As String, _
                                   driveletter As String, _
                                   username As String, _
                                   password As String,
                                   ByRef msg As String,
                                   logger As AdvancedLogger
                                   ) As Boolean
        Const ERROR_SUCCESS As Integer = 0

        ' set up the NETRESOURCE object struct
        Dim ns As New NETRESOURCE
        ' Only scope, type, remote name and local name are set; the other fields keep their
        ' defaults of zero and Nothing.
        With ns
            .dwScope = 2
            .dwType = 1 'RESOURCETYPE_DISK
            .lpRemoteName = serverpath
            .lpLocalName = driveletter    'drive letter to share
        End With
        Dim LngRet As Integer

        Try
            logger.Info("netdrive.Connect())-- try mapping openfilesharing...")
            LngRet = WNetAddConnection2(ns, password, username, 0)  'Sans le connect update profile, on evite d'essayer de devoir connect automatiquement apres login, donc plus besoin de devoir avoir aussi un profile windows
            If LngRet = ERROR_SUCCESS Then
                Return True
            Else
                ' Error 1219 gets extra log lines describing the conflicting-session case, then
                ' falls through to the common handling, which still builds the message and returns
                ' False.
                If LngRet = 1219 Then
                    logger.Error("netdrive.Connect()-- Drive mapping and associate credential to sharing will fails with an already established session with same user but different password.")
                    logger.Error("netdrive.Connect()-- Please provide the correct password to continue.")
                    logger.Error("netdrive.Connect()-- Aborting...")
                End If
                ' The Win32Exception only turns the code into readable text; msg receives its full
                ' ToString output and is left untouched when the call succeeds or throws.
                Dim winException As Win32Exception = New Win32Exception(LngRet)
                msg = winException.ToString

                logger.Error("netdrive.Connect()-- WNetAddConnection2=" + LngRet.ToString + " - " + msg)
                logger.Error(winException)
                Return False
            End If
        Catch exc As Exception
            ' Exceptions from the native call are logged and turned into False, so failures reach
            ' the caller through the return value, not as exceptions.
            logger.Error("netdrive.Connect()-- Exception thrown: " + exc.Message)
            logger.Error(exc)
            Return False
        End Try
    End Function

    Public Shared Function ConnectAndTest(DrivePath As String, DriveLetter As String, DriveUser As String, DrivePassword As String, ByRef msg As String, logger As AdvancedLogger) As Boolean
        Try
            ' DrivePath must not end in a backslash because one is appended here: \\server\share
            ' reaches Connect as \\server\share\. A path that already ends in a backslash is
            ' rejected with False.
            If Not DrivePath.EndsWith("\") Then  '"\\203.0.113.12\Connect"

                'Impersonation du compte de sauvegarde.
                logger.Info("ConnectAndTest() - Creating impersonation context for backup: " & DriveUser & "...")
                ' Filled by the impersonation call but not read afterwards; impersonation runs
                ' with an empty domain and the default option set.
                Dim lastSuccessfulOptions As ServiceImpersonationOptions
                Dim imp As Impersonate
                imp = New Impersonate
                If imp.impersonateValidUserFromService(DriveUser, "", DrivePassword, logger, lastSuccessfulOptions) Then
                    Dim isConnected As Boolean
                    ' Cleared first because Connect assigns msg only when the API returns an error
                    ' code, so a stale message from the caller would otherwise survive.
                    msg = ""
                    isConnected = NetDrive.Connect(DrivePath & "\", DriveLetter, DriveUser, DrivePassword, msg, logger)

                    If Not isConnected Then
                        logger.Error("ConnectAndTest() - Unable to mount UNC path: " & DrivePath & ".")
                        logger.Error(msg)
                        ' Impersonation is undone on this failure path as well as after success,
                        ' so the thread leaves with its original identity in both cases.
                        imp.undoImpersonation()
                        Return False
                    End If

                    'Fin de l'impersonation.
                    imp.undoImpersonation()
                    logger.Info("ConnectAndTest() - Connecting successfully terminated and impersonnation context undone.")

                    Return True
                Else
                    logger.Error("ConnectAndTest() - The user credential do not allow impersonation.")
                    Return False
                End If

            Else
                logger.Error("ConnectAndTest() - Unable to mount UNC path (add final backslash into server repertory): " & DrivePath & ".")
                Return False
            End If
        Catch ex As Exception
            ' Any exception, such as the one a DrivePath of Nothing raises at EndsWith, ends here
            ' and yields False.
            logger.Error("ConnectAndTest() - Connecting unsuccessfully terminated.")
            logger.Error(ex)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Disconnect the given drive from the network.
    ''' </summary>
    Public Shared Function Disconnect(localDrive As String, logger As AdvancedLogger) As Boolean
        ' CONNECT_UPDATE_PROFILE also removes the connection from the user profile, and the call
        ' passes fForce = 1 to force the disconnection.
        Const CONNECT_UPDATE_PROFILE As Integer = &H1
        ' remove this flag to suppress prompting for saving and connecting with Windows credentials after reboot
        Dim lngFlags As Long = CONNECT_UPDATE_PROFILE
        logger.Info("NetDrive.Disconnect() -- Unmounting drive " + localDrive)
        Dim lngResult As Long = WNetCancelConnection2(localDrive, lngFlags, 1)
        ' Successful call.
        If 0 = lngResult Then
            logger.Info("NetDrive.Disconnect() -- Unmounted drive " + localDrive)
            Return True
        Else
            logger.Error("NetDrive.Disconnect() -- An error occured while unmounting drive " + localDrive)
            ' An error has occurred.
            Dim strMsg As String = New System.ComponentModel.Win32Exception(CInt(lngResult)).Message
            ' The error code is logged together with the system message obtained through
            ' Win32Exception.
            logger.Warning("Error: " + lngResult.ToString() + " (" + strMsg + ")")
            Return False
        End If
    End Function

#Region "Ending unused sharing connection (eventually left open during an abnormal app termination)"

    ''' <summary>
    ''' Obtient la première lettre de drive qui n'est pas utilisée.
    ''' </summary>
    ''' <param name="driveLetter"></param>
    ''' <returns>E to Z</returns>
    Public Shared Function DriveLetter_GetFirstNotUsed(ByRef driveLetter As Char, logger As AdvancedLogger) As Boolean

        Dim l As Char
        ' Letters are probed in order from E to Z, so A to D are never offered; if E: and F: exist
        ' but G: does not, G is returned. If all twenty-two letters are taken, driveLetter keeps
        ' its incoming value and the result is False.
        For Each l In "EFGHIJKLMNOPQRSTUVWXYZ"
            If Not DriveLetter_IsFree(l & ":\", logger) Then Continue For
            ' Letter available.
            driveLetter = l
            logger.Info("NetDrive_GetFirstDriveLetterNotUsed() - Letter available")
            Return True
        Next

        Return False
    End Function

    Public Shared Function DriveLetter_IsFree(driveLetter As String, logger As AdvancedLogger) As Boolean
        Dim drvExists As Boolean

        ' A letter counts as free when its root is not an existing directory; Directory.Exists
        ' also returns False for a path that can't be accessed, so such a letter is reported free
        ' as well.
        drvExists = IO.Directory.Exists(driveLetter)

        If drvExists Then
            logger.Warning("NetDrive.DriveLetter_IsFree(" & driveLetter & ") - Unavailable for mounting")
            Return False
        Else
            logger.Info("NetDrive.DriveLetter_IsFree(" & driveLetter & ") - Available for mounting")
            Return True
        End If
    End Function
#End Region

End Class
