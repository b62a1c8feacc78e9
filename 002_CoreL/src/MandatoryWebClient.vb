Imports System.Net
Imports System.Net.Sockets
Imports Sysavia.Common.Logging

Namespace Global.CoreR.Networking

    ''' <summary>
    ''' Checks that a mandatory URL can be reached, first directly and then through a proxy (the
    ''' default web proxy unless proxyURL names one), and hands out an HttpWebRequest for the way
    ''' that worked. IsSuccessful is False when neither way connects.
    ''' </summary>
    Public Class MandatoryWebClient

        ''' <summary>
        ''' Each TCP probe waits at most this long, so a failed direct attempt followed by a failed
        ''' proxy attempt can keep Create busy for about ten seconds.
        ''' </summary>
        Private Const ConnectTimeoutMs As Integer = 5000

        ''' <summary>
        ''' Set only once a probe connects; when it stays False, HttpRequest stays Nothing and
        ''' ErrorDescription holds the message of the last failed probe.
        ''' </summary>
        Public IsSuccessful As Boolean
        Public IsViaProxy As Boolean
        Public AccessDescription As String = ""
        Public ErrorDescription As String = ""
        Public HttpRequest As HttpWebRequest

        Public Shared Function Create(ByVal url As String, ByVal proxyURL As String, ByVal logger As AdvancedLogger) As MandatoryWebClient
            Dim webClient As New MandatoryWebClient
            Dim target As New Uri(url)

            ' Set before any probe, so a client that returns early because no proxy applies still
            ' reports "direct" with the direct failure.
            webClient.AccessDescription = "direct"
            If CanConnect(target.Host, target.Port, webClient.ErrorDescription) Then
                webClient.IsSuccessful = True
                webClient.HttpRequest = DirectCast(WebRequest.Create(target), HttpWebRequest)
                ' Clearing the proxy makes the request take the same direct route the probe just
                ' proved, rather than the default proxy.
                webClient.HttpRequest.Proxy = Nothing
                Return webClient
            End If

            Dim proxy As IWebProxy = If(String.IsNullOrEmpty(proxyURL), WebRequest.DefaultWebProxy, New WebProxy(proxyURL))
            ' A missing proxy, or one that bypasses this host, gives no second route, so
            ' IsSuccessful stays False.
            If proxy Is Nothing OrElse proxy.IsBypassed(target) Then Return webClient
            Dim proxyUri As Uri = proxy.GetProxy(target)
            webClient.AccessDescription = "proxy " & proxyUri.ToString()
            logger.Debug($"'{url}' not reachable directly ({webClient.ErrorDescription}); trying {webClient.AccessDescription}")
            ' CanConnect writes errorDescription only on failure, so after a successful proxy
            ' probe ErrorDescription still holds the direct failure message.
            If CanConnect(proxyUri.Host, proxyUri.Port, webClient.ErrorDescription) Then
                webClient.IsSuccessful = True
                webClient.IsViaProxy = True
                webClient.HttpRequest = DirectCast(WebRequest.Create(target), HttpWebRequest)
                webClient.HttpRequest.Proxy = proxy
            End If
            Return webClient
        End Function

        Private Shared Function CanConnect(ByVal host As String, ByVal port As Integer, ByRef errorDescription As String) As Boolean
            Using client As New TcpClient()
                Try
                    ' Wait returns False on timeout; a refused or unresolved connect instead
                    ' throws an AggregateException, which is why the handler takes the inner
                    ' exception's message.
                    If client.ConnectAsync(host, port).Wait(ConnectTimeoutMs) Then Return True
                    errorDescription = $"connecting to {host}:{port} timed out"
                Catch ex As Exception
                    errorDescription = If(ex.InnerException, ex).Message
                End Try
            End Using
            Return False
        End Function

        Public Sub Close(ByVal logger As AdvancedLogger)
            ' HttpRequest is Nothing when no route connected, so Close may be called on an
            ' unsuccessful client too.
            If Me.HttpRequest IsNot Nothing Then Me.HttpRequest.Abort()
            logger.Debug($"Web client via {Me.AccessDescription} closed")
        End Sub

    End Class

End Namespace
