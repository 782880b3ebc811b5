' Stand-in for the Jet OLE DB provider (System.Data.OleDb), which throws on every call under Mono:
' a command turns the Jet SQL that the program writes into SQLite's and runs it on the connection.
Imports System.Data.Common
Imports System.Text.RegularExpressions

Namespace Global.System.Data.OleDb
    Public Enum OleDbType
        LongVarWChar = 203
    End Enum

    Public Class OleDbParameter
        Public Property Value As Object
    End Class

    ' Jet binds parameters by position, whatever their names.
    Public Class OleDbParameterCollection
        Private ReadOnly list As New Collections.Generic.List(Of OleDbParameter)

        Public Function AddWithValue(parameterName As String, value As Object) As OleDbParameter
            list.Add(New OleDbParameter With {.Value = value})
            Return list(list.Count - 1)
        End Function

        Public Function Add(parameterName As String, oleDbType As OleDbType) As OleDbParameter
            Return AddWithValue(parameterName, Nothing)
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Friend ReadOnly Property Item(index As Integer) As OleDbParameter
            Get
                Return list(index)
            End Get
        End Property
    End Class

    Public Class OleDbCommand
        Public Property CommandText As String
        Public Property Connection As DbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(cmdText As String)
            CommandText = cmdText
        End Sub

        Public Sub New(cmdText As String, connection As DbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Using cmd = ToSqlite()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ' The rows are read at once, so that any number of readers may stay open while others write.
        ' SQLite's parser stops at nine nested IN (SELECT ...): those are run as a WITH list instead.
        Public Function ExecuteReader() As OleDbDataReader
            Using cmd = ToSqlite()
                Try
                    Using rdr = cmd.ExecuteReader()
                        Return New OleDbDataReader(rdr)
                    End Using
                Catch ex As DbException When ex.Message.Contains("parser stack overflow")
                    Dim ctes As New Collections.Generic.List(Of String)
                    Dim inner = New Regex("\(\s*(select\b[^()']*(?:'[^']*'[^()']*)*)\)", RegexOptions.IgnoreCase)
                    Dim m = inner.Match(cmd.CommandText)
                    While m.Success
                        ctes.Add("q" & ctes.Count & " AS (" & m.Groups(1).Value & ")")
                        cmd.CommandText = cmd.CommandText.Substring(0, m.Index) & " q" & (ctes.Count - 1) & " " & cmd.CommandText.Substring(m.Index + m.Length)
                        m = inner.Match(cmd.CommandText)
                    End While
                    cmd.CommandText = "WITH " & String.Join(", ", ctes) & " " & cmd.CommandText
                    Using rdr = cmd.ExecuteReader()
                        Return New OleDbDataReader(rdr)
                    End Using
                End Try
            End Using
        End Function

        Public Sub Dispose()
        End Sub

        ' Jet's dialect in SQLite's words, quoted text left as it is: yes/no/true/false, DELETE *,
        ' ? and @name parameters in order, MEMO/TEXT/NUMBER columns added at run time.
        Private Function ToSqlite() As DbCommand
            Dim cmd = Connection.CreateCommand()
            Dim parts = Regex.Split(CommandText, "('[^']*')")
            Dim ddl = Regex.IsMatch(CommandText, "^\s*(create|alter)\s", RegexOptions.IgnoreCase)
            Dim n = 0
            For i = 0 To parts.Length - 1 Step 2
                Dim s = parts(i)
                s = Regex.Replace(s, "\b(yes|true)\b", "1", RegexOptions.IgnoreCase)
                s = Regex.Replace(s, "\b(no|false)\b", "0", RegexOptions.IgnoreCase)
                s = Regex.Replace(s, "\bdelete\s+\*\s+from\b", "delete from", RegexOptions.IgnoreCase)
                If ddl Then
                    s = Regex.Replace(s, "\b(memo|text)\b", "TEXT COLLATE NOCASE", RegexOptions.IgnoreCase)
                    s = Regex.Replace(s, "\bnumber\b", "LONG", RegexOptions.IgnoreCase)
                End If
                s = Regex.Replace(s, "\?|@\w+", Function(m)
                                                     n += 1
                                                     Return "@p" & n
                                                 End Function)
                parts(i) = s
            Next
            cmd.CommandText = String.Join("", parts)
            For i = 0 To Math.Min(n, Parameters.Count) - 1
                Dim p = cmd.CreateParameter()
                p.ParameterName = "@p" & (i + 1)
                p.Value = If(Parameters.Item(i).Value, DBNull.Value)
                If TypeOf p.Value Is Boolean Then p.Value = If(CBool(p.Value), 1, 0)
                cmd.Parameters.Add(p)
            Next
            Return cmd
        End Function
    End Class
End Namespace
