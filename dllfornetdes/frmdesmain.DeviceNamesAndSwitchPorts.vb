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
    ''' ports of the model's default_slot, numbered from 1 (FastEthernet0/1, FastEthernet0/2, ...),
    ''' free for links. The switch also gets its MAC address in switch_macaddr.
    ''' </summary>
    Private Sub portsadd_ip(ByVal hostname As String)
        Dim cmd As OleDbCommand
        Dim adp As OleDbDataAdapter
        Dim dt As New DataTable
        Dim addrec As Integer = fetch_maxindex()
        Dim strmgmtint As String = "FastEthernet1"
        If ipassign_dev = "1912" Then
            strmgmtint = "Ethernet0"
        ElseIf ipassign_dev = "2970G-24T" Then
            strmgmtint = "GigabitEthernet1"
        End If
        Dim ports As New List(Of String)
        ports.Add(strmgmtint)
        adp = New OleDbDataAdapter("SELECT [interface_info].[interface_type], [interface_info].[interface_num] FROM (device_models INNER JOIN slot_info ON [device_models].[device_index]=[slot_info].[ref]) INNER JOIN interface_info ON [slot_info].[slot_index]=[interface_info].[ref] where [device_models].[device_model] = ? and [slot_info].[slot_number] = 'default_slot' ", con)
        adp.SelectCommand.Parameters.AddWithValue("@model", If(ipassign_dev, ""))
        adp.Fill(dt)
        For Each portrow As DataRow In dt.Rows
            For j As Integer = 1 To portrow(1)
                ports.Add(portrow(0) & "0/" & j)
            Next
        Next
        For Each strport As String In ports
            addrec += 1
            cmd = New OleDbCommand("INSERT into ip (interfacetype,hostname,int_category,ip_index,todevice) values(?, ?, 'Ethernet', ?, ?)", con)
            cmd.Parameters.AddWithValue("@interfacetype", strport)
            cmd.Parameters.AddWithValue("@hostname", If(hostname, ""))
            cmd.Parameters.AddWithValue("@ip_index", addrec)
            cmd.Parameters.AddWithValue("@todevice", If(strport = strmgmtint, "NA", "UA"))
            cmd.ExecuteNonQuery()
        Next
        cmd = New OleDbCommand("INSERT into switch_macaddr (dev_name,mac_addr) values(?, ?)", con)
        cmd.Parameters.AddWithValue("@dev_name", If(hostname, ""))
        cmd.Parameters.AddWithValue("@mac_addr", "00A0.c914." & CreateMacAddr())
        cmd.ExecuteNonQuery()
    End Sub
End Class
