Imports Gurock.SmartInspect
Imports System.Data
Imports System.Data.SqlClient

Partial Public Class ADOHelper

#Region "00 Maintenance des connexions"
    ''' <summary>
    ''' Set only by the constructor. Every connection that OpenConnection creates uses this string.
    ''' </summary>
    Public ReadOnly ConnectionString As String
    Public logger As Logging.AdvancedLogger
    Friend CurrentConnection As SqlConnection
    Friend CurrentTransaction As SqlTransaction
    ''' <summary>
    ''' True once this helper has opened CurrentConnection itself; reusing that connection leaves it
    ''' True, so CloseConnection closes what this helper opened.
    ''' </summary>
    Public IsNewConnection As Boolean = True
    Public CommandTimeOut As Integer = 60

    Public Sub New(ByVal _logger As Logging.AdvancedLogger, ByVal _connectionString As String)
        Me.logger = _logger
        Me.ConnectionString = _connectionString
    End Sub

    ''' <summary>
    ''' Ouvrir une nouvelle connexion à SQL Server OU récupérer la connexion existante.
    ''' </summary>
    ''' <param name="retrieveExistantIfExists">True: récupère la connexion existante si elle existe.</param>
    ''' <param name="useOtherConnectionString">Pas utilisé.</param>
    ''' <param name="useOtherTransaction">Pas utilisé.</param>
    Public Sub OpenConnection(Optional ByVal retrieveExistantIfExists As Boolean = True, Optional ByVal useOtherConnectionString As Boolean = False, Optional ByVal useOtherTransaction As Boolean = False)
        ' With reuse allowed, an existing connection that is not closed is handed back as is; a
        ' closed one is replaced by a new, opened connection.
        If retrieveExistantIfExists AndAlso CurrentConnection IsNot Nothing AndAlso CurrentConnection.State <> ConnectionState.Closed Then
            'Ne pas créer une nouvelle connexion.
            Return
        End If

        'Créer une nouvelle connexion à SQL.
        CurrentConnection = New SqlConnection(ConnectionString)

        ' IsNewConnection changes only after Open succeeds. If Open throws, the flag keeps its
        ' previous value.
        CurrentConnection.Open()
        IsNewConnection = True
    End Sub

    ''' <summary>
    ''' Si l'objet connexion a été crée par cette procédure donc par nous,
    ''' on la ferme à la fin.
    ''' </summary>
    Public Sub CloseConnection()
        ' Closes only a connection this helper opened. The CurrentConnection reference is kept
        ' afterwards, and the next OpenConnection opens a new one.
        If CurrentConnection IsNot Nothing AndAlso IsNewConnection Then
            CurrentConnection.Close()
        End If
    End Sub
#End Region

#Region "01 Reader"
    ''' <summary>
    ''' Exécuter une requête de type SELECT avec SqlDataReader
    ''' qui se charge de grer la lecture séquentielle des enregistrements.
    ''' Les lignes sont parcourues du premier à la denire de faon transparente.
    ''' </summary>
    ''' <param name="sql">La requête SELECT à exécuter.</param>
    ''' <param name="behavior">Le comportement de CommandBehavior (SingleRow, SingleResult, KeyInfo,...)</param>
    Public Function ExecReader(ByVal sql As String, Optional ByVal param() As System.Data.SqlClient.SqlParameter = Nothing, Optional ByVal behavior? As CommandBehavior = Nothing) As SqlDataReader
        ' The reader is returned open and holds this connection until the caller closes it.
        OpenConnection()

        Dim cmd As SqlCommand = CurrentConnection.CreateCommand
        ' Only this overload applies CommandTimeOut. The other overloads keep the SqlCommand
        ' default timeout.
        cmd.CommandTimeout = CommandTimeOut

        Dim dr As SqlDataReader

        cmd.CommandText = sql

        If param IsNot Nothing Then
            ' A SqlParameter can belong to one command's collection at a time, so the same array
            ' cannot be passed again for another command.
            cmd.Parameters.AddRange(param)
        End If

        ' behavior is nullable. Nothing means the plain ExecuteReader with the default behaviour.
        If behavior IsNot Nothing Then
            'Exécuter avec un chargement sélectif.
            dr = cmd.ExecuteReader(CType(behavior, CommandBehavior))
        Else
            'Exécuter
            dr = cmd.ExecuteReader
        End If

        'Retourner le résultat.
        Return dr
    End Function

    ''' <summary>
    ''' Exécuter une requête de type SELECT avec SqlDataReader
    ''' qui se charge de grer la lecture séquentielle des enregistrements.
    ''' Les lignes sont parcourues du premier à la denire de faon transparente.
    ''' </summary>
    ''' <param name="sql">La requête SELECT à exécuter.</param>
    Public Function ExecReader(ByVal sql As String, ByVal behavior As CommandBehavior) As SqlDataReader
        OpenConnection()

        Dim cmd As SqlCommand = CurrentConnection.CreateCommand

        cmd.CommandText = sql

        'Exécuter la requête et retourner le résultat.
        Return cmd.ExecuteReader(behavior)
    End Function

    ''' <summary>
    ''' Exécuter une requête de type SELECT avec SqlDataReader
    ''' qui se charge de grer la lecture séquentielle des enregistrements.
    ''' Les lignes sont parcourues du premier à la denire de faon transparente.
    ''' </summary>
    ''' <param name="cmd">Un objet SqlCommand.</param>
    Public Function ExecReader(ByVal cmd As SqlCommand, ByVal behavior As CommandBehavior) As SqlDataReader

        'Exécuter la requête et retourner le résultat.
        Return cmd.ExecuteReader(behavior)
    End Function

    ''' <summary>
    ''' Exécuter une requête de type SELECT avec SqlDataReader
    ''' qui se charge de grer la lecture séquentielle des enregistrements.
    ''' Les lignes sont parcourues du premier à la denire de faon transparente.
    ''' </summary>
    ''' <param name="cmd">Un objet SqlCommand.</param>
    Public Function ExecReader(ByVal cmd As SqlCommand) As SqlDataReader

        'Exécuter la requête et retourner le résultat.
        Return cmd.ExecuteReader
    End Function


    ''' <summary>
    ''' Exécuter une requête de type SELECT avec SqlDataReader
    ''' qui se charge de grer la lecture séquentielle des enregistrements.
    ''' Les lignes sont parcourues du premier à la denire de faon transparente.
    ''' </summary>
    ''' <param name="dr">Un objet SqlDataReader a utiliser pour executer la commande.</param>
    Public Function ExecReader(ByVal dr As SqlDataReader) As SqlDataReader
        OpenConnection()

        Dim cmd As SqlCommand = CurrentConnection.CreateCommand

        ' Only the command text is copied from dr. Its parameters, timeout and transaction are not
        ' carried over.
        cmd.CommandText = dr.Command.CommandText

        'Exécuter la requête et retourner le résultat.
        Dim creader As SqlDataReader = cmd.ExecuteReader

        'Ajuster le nombre de colonnes sélectionnées à partir du dr parent.
        ADOHelper.SetDataReaderFieldCount(creader, dr.FieldCount)

        ' The new reader runs on this helper's connection, not on the connection that produced dr.
        Return creader
    End Function

#End Region
End Class
