Imports System.IO

' The database for tests: a fresh copy of the built commandsbackup.mdb where the program opens it
' (App_path), opened into modcon's con by the program's own procto_accdatabase.
Public Module TestDb
    Private built As Byte()

    Public Sub Fresh()
        If con IsNot Nothing Then con.Close()
        If built Is Nothing Then
            built = File.ReadAllBytes(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "commandsbackup.mdb"))
        End If
        File.WriteAllBytes(Path.Combine(App_path(), "commandsbackup.mdb"), built)
        procto_accdatabase()
    End Sub

    ' Runs SQL on the open database with the values bound to its ? in order.
    Public Function Sql(text As String, ParamArray values() As Object) As Object
        Dim cmd = con.CreateCommand()
        cmd.CommandText = text
        For Each v In values
            Dim p = cmd.CreateParameter()
            p.Value = v
            cmd.Parameters.Add(p)
        Next
        Return cmd.ExecuteScalar()
    End Function
End Module
