' Stand-in for the Jet OLE DB provider (System.Data.OleDb), which throws on every call under Mono:
' the connection to commandsbackup.mdb, an SQLite file opened through Mono.Data.Sqlite.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb
    Public Class OleDbConnection
        Inherits DbConnection
        Private strconnection As String
        Private sqlcon As SqliteConnection

        Public Sub New(connectionString As String)
            strconnection = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return strconnection
            End Get
            Set(value As String)
                strconnection = value
            End Set
        End Property

        ' The file that Data Source names, its Windows separators mended.
        Public Overrides ReadOnly Property DataSource As String
            Get
                For Each part In strconnection.Split(";"c)
                    Dim pair = part.Split(New Char() {"="c}, 2)
                    If pair.Length = 2 AndAlso pair(0).Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase) Then
                        Return pair(1).Trim().Replace("\"c, IO.Path.DirectorySeparatorChar)
                    End If
                Next
                Return ""
            End Get
        End Property

        ' Every OleDbConnection on one file, in whichever part of the program, shares one SQLite
        ' connection: the program leaves readers open while it writes.
        Private ReadOnly Property Key As String
            Get
                Return "OleDb:" & IO.Path.GetFullPath(DataSource)
            End Get
        End Property

        Public Overrides Sub Open()
            sqlcon = TryCast(AppDomain.CurrentDomain.GetData(Key), SqliteConnection)
            If sqlcon Is Nothing OrElse sqlcon.State <> ConnectionState.Open Then
                sqlcon = New SqliteConnection("Data Source=" & DataSource & ";FailIfMissing=True")
                sqlcon.Open()
                AppDomain.CurrentDomain.SetData(Key, sqlcon)
            End If
        End Sub

        Public Overrides Sub Close()
            If sqlcon IsNot Nothing Then sqlcon.Close()
            AppDomain.CurrentDomain.SetData(Key, Nothing)
        End Sub

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                If sqlcon Is Nothing Then Return ConnectionState.Closed
                Return sqlcon.State
            End Get
        End Property

        ' A command on the shared SQLite connection; OleDbCommand runs its SQL through this.
        Protected Overrides Function CreateDbCommand() As DbCommand
            Return sqlcon.CreateCommand()
        End Function

        Public Overrides ReadOnly Property Database As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return sqlcon.ServerVersion
            End Get
        End Property

        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            Throw New NotSupportedException()
        End Function

        Public Overrides Sub ChangeDatabase(databaseName As String)
            Throw New NotSupportedException()
        End Sub
    End Class
End Namespace
