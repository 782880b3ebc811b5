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
        ' The table names the program's load assigns (003 assigndeftableto_variables).
        rvblestble = "routervariables" : rdevtble = "rout_dev" : riptbl = "route_ip"
        osdevtble = "ospf_dev" : osiptbl = "ospf_ip" : eidevtble = "eigrp_dev" : eiiptbl = "eigrp_ip"
        tbl_nat_dev = "nat_dev" : tbl_nat_inout = "nat_inout" : frdevtble = "frame_device"
        friptble = "frame_ip" : frmaptble = "frame_map" : bgpdevtbl = "bgp_dev" : bgpiptbl = "bgp_ip"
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
