Imports System.Diagnostics
Imports Gurock.SmartInspect
Imports System.IO

''' <summary>
''' Cette classe CliProcess nous servira a executer une ligne de commande (CLI),
''' en attendant la fin de l'execution et en recevant la sortie standard et la sortie d'erreur dans un fichier journal.
''' </summary>
Public Class CLIProcess

    Dim eventTerminate As Boolean
    Dim logger As Logging.AdvancedLogger
    Public Stopwatch As Stopwatch
    Public lineCount As Integer
    ''' <summary>
    ''' Must be set before RunCommandWaitExit. Every output and error line is appended to this file.
    ''' </summary>
    Public fullLogPath As String
    Public RcvdFull As String

    Sub New(_logger As Logging.AdvancedLogger)
        ' One lock is shared by the stdout and stderr handlers, which can run at the same time on
        ' different threads.
        Me.lck = New Object() ' lock
        Me.logger = _logger

    End Sub

    ''' <summary>
    ''' Exécute un process comme si l'on se trouvait sur le command prompt classique windows.
    ''' Utilisation: RunCommandWaitExit("cmd.exe", "/c dir") ' ou .bat
    ''' </summary>
    ''' <param name="fileName"></param>
    ''' <param name="arguments"></param>
    ''' <param name="outputPath"></param>
    Sub RunCommandWaitExit(fileName As String, arguments As String, outputPath As String, onStarted As Action)

        Console.WriteLine("fileName:  " & fileName)
        Console.WriteLine("argumnts:  " & arguments)
        Console.WriteLine("")

        Dim localEventTerminate As Boolean
        localEventTerminate = Me.eventTerminate

        Using myProcess As New Process()
            AddHandler myProcess.Exited, AddressOf Handler_myProcess_Exited
            AddHandler myProcess.OutputDataReceived, AddressOf Handler_DataReceivedEvent
            AddHandler myProcess.ErrorDataReceived, AddressOf Handler_DataReceivedEvent

            myProcess.StartInfo.FileName = fileName
            myProcess.StartInfo.Arguments = arguments
            myProcess.StartInfo.UseShellExecute = False
            myProcess.StartInfo.CreateNoWindow = True
            myProcess.EnableRaisingEvents = True

            'Read output
            myProcess.StartInfo.RedirectStandardOutput = True
            myProcess.StartInfo.RedirectStandardError = True

            'Start
            myProcess.Start()
            onStarted?.Invoke()

            'Read StdOutput
            Me.logger.Info("CLIProcess.RunCommandWaitExit() - Beginning standard output read with OutputDataReceivedEventHandler")
            ' Asynchronous reads start right after Start so both pipes keep draining. Without
            ' this, a child that fills its output buffer could block.
            myProcess.BeginOutputReadLine()
            myProcess.BeginErrorReadLine()

            'Read clock counter
            Stopwatch = Stopwatch.StartNew()

            ' Blocks with no timeout. This overload also waits for the redirected asynchronous
            ' streams to finish, so lineCount and RcvdFull are complete after it returns.
            myProcess.WaitForExit() 'attendre la fin du process.
            Me.eventTerminate = True
            localEventTerminate = Me.eventTerminate

            'Attention, ne pas utiliser .ExitCode si endorme la reception des evements.

        End Using '- Fin du process

        Me.logger.Info("AppCli events data last count " & Me.lineCount)

    End Sub

#Region "Evennements du process asynchrone"


    Private Sub Handler_myProcess_Exited(sender As Object, e As EventArgs)

        Me.eventTerminate = True 'déclancher la fin de la boucle WaitTerminateInputEvent
    End Sub
    Public lck As Object
    Private Sub Handler_DataReceivedEvent(sender As Object, e As DataReceivedEventArgs)

        Try
            ' Serialises the appends so stdout and stderr lines are not mixed inside one line, and
            ' so the count stays consistent.
            SyncLock lck
                Me.lineCount += 1

                ' e.Data is Nothing once per stream when that stream closes, so these calls and
                ' lineCount include those two events.
                File.AppendAllText(fullLogPath, e.Data)
                File.AppendAllText(fullLogPath, Environment.NewLine)

                ' The whole output of the run is kept in memory in addition to the log file.
                RcvdFull &= e.Data & Environment.NewLine
            End SyncLock

        Catch ex As Exception
            Throw
        End Try


    End Sub

#End Region
End Class
