Imports System.Net.Mail
Imports Sysavia.Common.Logging
Public Class EmailFuncs

    ''' <summary>
    ''' ToEmail, CCemail, BCCemail and err are passed ByRef, so the caller's variables may be
    ''' reassigned; the port is taken as text.
    ''' </summary>
    Public Shared Function Send(ByRef ToEmail As String, htmlMsg As String, subject As String, user As String, password As String, fromAddr As String, uploadDirPath As String, _
                                        emailServerHost As String, emailServerPort As String, authBefore As Boolean, useSSL As Boolean, ByRef err As String, logger As AdvancedLogger, Optional ByRef CCemail As String = "", Optional ByRef BCCemail As String = "", _
                                           Optional ByVal attachments As String = "", Optional isHtml As Boolean = True) As Boolean

    End Function

    Public Shared Function IsEmailValid(emailAddr As String) As Boolean
    End Function
    Public Shared Function GetEmbeddedImageFileName(uploadPath As String, templateName As String, originalFileName As String) As String
    End Function

    ''' <summary>
    ''' validationError is ByRef so a message can be handed back to the caller.
    ''' </summary>
    Public Shared Function ParseEmailAddresses(inputText As String, ByRef validationError As String, logger As AdvancedLogger) As List(Of MailAddress)
    End Function


End Class
