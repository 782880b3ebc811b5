Imports System.Data.OleDb

Partial Public Class frmdesmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds a device read from a .dgm file: its hostname, position and devicetemplate index.
    ''' </summary>
    Private Sub insert_devicenames(ByVal hostname As String, ByVal x As Integer, ByVal y As Integer, ByVal ref As Integer)
        Dim cmd As New OleDbCommand("INSERT into devicenames (hostname,xpos,ypos,ref) values(?, ?, ?, ?)", con)
        cmd.Parameters.AddWithValue("@hostname", If(hostname, ""))
        cmd.Parameters.AddWithValue("@xpos", x)
        cmd.Parameters.AddWithValue("@ypos", y)
        cmd.Parameters.AddWithValue("@ref", ref)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' The highest ip_index in ip, 0 when the table is empty. Callers add 1 for each new row.
    ''' </summary>
    Private Function fetch_maxindex() As Integer
        Dim maxindex As Integer = 0
        Dim cmd As New OleDbCommand("select max(ip_index) from ip", con)
        Dim rdr As OleDbDataReader = cmd.ExecuteReader
        If rdr.Read() AndAlso Not IsDBNull(rdr(0)) Then maxindex = rdr(0)
        rdr.Close()
        Return maxindex
    End Function

    ''' <summary>
    ''' Inserts the interfaces of a new switch: first the management interface that frmIPassign
    ''' and frmSwdevicestats address (todevice 'NA': it takes an address but no link), then the
    ''' ports FastEthernet0/1 to 0/12 that the engine configures, free for links. The switch also
    ''' gets its MAC address in switch_macaddr.
    ''' </summary>
    Private Sub portsadd_ip(ByVal hostname As String)
        Dim cmd As OleDbCommand
        Dim addrec As Integer = fetch_maxindex()
        Dim strmgmtint As String = "FastEthernet1"
        If ipassign_dev = "1912" Then
            strmgmtint = "Ethernet0"
        ElseIf ipassign_dev = "2970G-24T" Then
            strmgmtint = "GigabitEthernet1"
        End If
        For j As Integer = 0 To 12
            addrec += 1
            cmd = New OleDbCommand("INSERT into ip (interfacetype,hostname,int_category,ip_index,todevice) values(?, ?, 'Ethernet', ?, ?)", con)
            cmd.Parameters.AddWithValue("@interfacetype", If(j = 0, strmgmtint, "FastEthernet0/" & j))
            cmd.Parameters.AddWithValue("@hostname", If(hostname, ""))
            cmd.Parameters.AddWithValue("@ip_index", addrec)
            cmd.Parameters.AddWithValue("@todevice", If(j = 0, "NA", "UA"))
            cmd.ExecuteNonQuery()
        Next
        cmd = New OleDbCommand("INSERT into switch_macaddr (dev_name,mac_addr) values(?, ?)", con)
        cmd.Parameters.AddWithValue("@dev_name", If(hostname, ""))
        cmd.Parameters.AddWithValue("@mac_addr", "00A0.c914." & CreateMacAddr())
        cmd.ExecuteNonQuery()
    End Sub
End Class
