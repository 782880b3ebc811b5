' Generates the text of a simulated device's running configuration from an OLE DB database, keyed
' throughout by the shared deviceused name and the open connection con. The RIP, EIGRP and OSPF
' sections each join a per-protocol device table to its address table and turn every stored
' address and mask into a "network" statement. The interface section comes from int_device,
' int_det and IPV_Info. Passwords, hostname and port settings are read from a settings table that
' has one column per device, found by matching the column name against deviceused. The switch
' routine fetches these pieces, joins them in a fixed order and leaves the finished text in
' buffer1.
Imports System.Data.OleDb
Partial Module modcon


    ''' <summary>
    ''' Returns a "router rip" block with one "network" line per RIP address of deviceused, or an
    ''' empty string when the device has no row marked 'r'.
    ''' </summary>
    Private Function functoret_ripprotdet() As String
        Dim sqlstr As String
        Dim cmd As OleDbCommand
        Dim reader, reader2 As OleDbDataReader
        Dim rip_string As String = ""
        Dim ip_addr, mask_addr As String
        Dim ip_each_split(), bfrom_ip_mask_splits() As String
        Dim ip_each(3) As String
        Dim i As Integer
        Dim rip_ip As String
        ' This first query only tests whether any RIP row exists, so the header is written once
        ' however many addresses follow.
        sqlstr = "select nw_protocol from " & riptbl & " inner join " & rdevtble & " ON [" & rdevtble & "].[dev_no]= [" & riptbl & "].[ref] " & "where [" & rdevtble & "].[dev_name]= ? and [" & riptbl & "].[nw_protocol]='r'"
        cmd = New OleDbCommand(sqlstr, con)
        cmd.Parameters.AddWithValue("@dev_name", deviceused)
        reader = cmd.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()
            rip_string = "router rip" & vbCrLf
            ' Selects ip then mask, so reader2(0) is the interface address and reader2(1) its
            ' mask.
            sqlstr = "SELECT [" & riptbl & "].[ip],[" & riptbl & "].[mask] from " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=" & "[" & riptbl & "].[ref]" & " where [" & rdevtble & "].[dev_name] = ?" & " and [" & riptbl & "].[nw_protocol] = 'r' "
            cmd = New OleDbCommand(sqlstr, con)
            cmd.Parameters.AddWithValue("@dev_name", deviceused)
            reader2 = cmd.ExecuteReader
            Do While reader2.Read()

                ip_addr = reader2(0)
                mask_addr = reader2(1)
                ip_each_split = Split(ip_addr, ".")
                bfrom_ip_mask_splits = Split(mask_addr, ".")
                ' Rows whose address does not split into exactly four dotted parts produce no
                ' network line.
                If UBound(ip_each_split) = 3 Then
                    For i = 0 To UBound(ip_each_split)
                        ip_each(i) = CStr(CLng(ip_each_split(i)) And CLng(bfrom_ip_mask_splits(i)))
                    Next
                    rip_ip = CStr(ip_each(0)) & "." & CStr(ip_each(1)) & "." & CStr(ip_each(2)) & "." & CStr(ip_each(3))
                    rip_string = rip_string & "network " & rip_ip & vbCrLf
                End If
            Loop
            reader2.Close()
        End If

        reader.Close()
        functoret_ripprotdet = rip_string
    End Function


    ''' <summary>
    ''' Builds "router eigrp &lt;AS&gt;" followed by a network line for each EIGRP address ('e') of
    ''' deviceused, or returns an empty string when there is none.
    ''' </summary>
    Private Function functoret_eigrpprotdet() As String
        Dim sqlstr As String
        Dim cmd As OleDbCommand
        Dim reader, reader2 As OleDbDataReader
        Dim eigrp_asnum As Integer
        Dim eigrp_string As String = ""
        Dim ip_addr, mask_addr As String
        Dim ip_each_split(), bfrom_ip_mask_splits() As String
        Dim ip_each(3) As String
        Dim i As Integer
        Dim eigrp_ip As String
        Dim num_rsdevid As Integer
        ' The first column of the device's rdevtble row is its dev_no, which keys the AS number
        ' lookup. If the device is absent, num_rsdevid stays 0.
        sqlstr = "SELECT * from " & rdevtble & " where dev_name = ? "
        cmd = New OleDbCommand(sqlstr, con)
        cmd.Parameters.AddWithValue("@dev_name", deviceused)
        reader = cmd.ExecuteReader()
        If reader.HasRows = True Then
            reader.Read()
            num_rsdevid = reader(0)
        End If
        reader.Close()
        sqlstr = "select nw_protocol from " & eiiptbl & " inner join " & eidevtble & " ON [" & eidevtble & "].[dev_no]= [" & eiiptbl & "].[ref] " & "where [" & eidevtble & "].[dev_name]= ? and [" & eiiptbl & "].[nw_protocol]='e'"
        cmd = New OleDbCommand(sqlstr, con)
        cmd.Parameters.AddWithValue("@dev_name", deviceused)
        reader = cmd.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()
            ' The AS number is looked up with the rdevtble id read above, not with the eidevtble
            ' key used in the joins.
            eigrp_asnum = functoret_eiasnum(num_rsdevid)


            eigrp_string = "router eigrp " & eigrp_asnum & vbCrLf
            sqlstr = "SELECT [" & eiiptbl & "].[ip],[" & eiiptbl & "].[mask] from " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=" & "[" & eiiptbl & "].[ref]" & " where [" & eidevtble & "].[dev_name] = ?" & " and [" & eiiptbl & "].[nw_protocol] = 'e' "
            cmd = New OleDbCommand(sqlstr, con)
            cmd.Parameters.AddWithValue("@dev_name", deviceused)
            reader2 = cmd.ExecuteReader
            Do While reader2.Read()

                ip_addr = reader2(0)
                mask_addr = reader2(1)
                ip_each_split = Split(ip_addr, ".")
                bfrom_ip_mask_splits = Split(mask_addr, ".")
                If UBound(ip_each_split) = 3 Then
                    For i = 0 To UBound(ip_each_split)
                        ip_each(i) = CStr(CLng(ip_each_split(i)) And CLng(bfrom_ip_mask_splits(i)))
                    Next
                    eigrp_ip = CStr(ip_each(0)) & "." & CStr(ip_each(1)) & "." & CStr(ip_each(2)) & "." & CStr(ip_each(3))
                    eigrp_string = eigrp_string & "network " & eigrp_ip & vbCrLf
                End If
            Loop
            reader2.Close()
        End If

        reader.Close()
        functoret_eigrpprotdet = eigrp_string
    End Function

    ''' <summary>
    ''' Returns the second column of the first eigrp_asnum row whose dev_no matches. When there is
    ''' no such row, the return value keeps the Integer default 0, and the header then reads "router
    ''' eigrp 0".
    ''' </summary>
    Private Function functoret_eiasnum(ByVal rsdevid As Integer) As Integer
        Dim sqlstr As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        sqlstr = "select * from eigrp_asnum where dev_no=" & rsdevid
        cmd = New OleDbCommand(sqlstr, con)
        reader = cmd.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()
            functoret_eiasnum = reader(1)
        End If
        reader.Close()
    End Function

    ''' <summary>
    ''' Builds a "router OSPF 1" block with a fixed process number. Each OSPF address of deviceused
    ''' becomes a line holding the network address, a wildcard mask and the area.
    ''' </summary>
    Private Function functoret_ospfprotdet() As String
        Dim sqlstr As String
        Dim cmd As OleDbCommand
        Dim reader, reader2 As OleDbDataReader
        Dim ospf_string As String = ""
        Dim ip_addr, mask_addr As String
        Dim ip_each_split(), bfrom_ip_mask_splits() As String
        Dim ip_each(3), own_mask_each(3) As String
        Dim i, j As Integer
        Dim rip_ip, rip_mask As String

        sqlstr = "select nw_protocol from " & osiptbl & " inner join " & osdevtble & " ON [" & osdevtble & "].[dev_no]= [" & osiptbl & "].[ref] " & "where [" & osdevtble & "].[dev_name]= ? and [" & osiptbl & "].[nw_protocol]='o'"
        cmd = New OleDbCommand(sqlstr, con)
        cmd.Parameters.AddWithValue("@dev_name", deviceused)
        reader = cmd.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()
            ospf_string = "router OSPF 1" & vbCrLf
            ' The third selected column, int_area_num, is written after "area" on each line.
            sqlstr = "SELECT [" & osiptbl & "].[ip],[" & osiptbl & "].[mask],[" & osiptbl & "].[int_area_num] from " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=" & "[" & osiptbl & "].[ref]" & " where [" & osdevtble & "].[dev_name] = ?" & " and [" & osiptbl & "].[nw_protocol] = 'o' "
            cmd = New OleDbCommand(sqlstr, con)
            cmd.Parameters.AddWithValue("@dev_name", deviceused)
            reader2 = cmd.ExecuteReader
            Do While reader2.Read()

                ip_addr = reader2(0)
                mask_addr = reader2(1)
                ip_each_split = Split(ip_addr, ".")
                bfrom_ip_mask_splits = Split(mask_addr, ".")
                If UBound(ip_each_split) = 3 Then
                    For i = 0 To UBound(ip_each_split)
                        ip_each(i) = CStr(CLng(ip_each_split(i)) And CLng(bfrom_ip_mask_splits(i)))
                    Next
                End If
                If UBound(bfrom_ip_mask_splits) = 3 Then
                    For j = 0 To UBound(bfrom_ip_mask_splits)
                        own_mask_each(j) = 255 - CDbl(bfrom_ip_mask_splits(j))
                    Next
                End If

                rip_ip = CStr(ip_each(0)) & "." & CStr(ip_each(1)) & "." & CStr(ip_each(2)) & "." & CStr(ip_each(3))
                rip_mask = CStr(own_mask_each(0)) & "." & CStr(own_mask_each(1)) & "." & CStr(own_mask_each(2)) & "." & CStr(own_mask_each(3))
                ' The address and wildcard strings are built for every row, but a line is appended
                ' only when the address has four parts.
                If UBound(ip_each_split) = 3 Then ospf_string = ospf_string & "network " & rip_ip & " " & rip_mask & " area " & reader2(2) & vbCrLf
            Loop
            reader2.Close()
        End If
        reader.Close()

        functoret_ospfprotdet = ospf_string
    End Function

    ''' <summary>
    ''' Returns the raw console password of deviceused. The settings table holds one row per
    ''' Config_Variable and one column per device, and the value is taken from the column whose name
    ''' equals the device name, ignoring case. It returns "" when no row or no column matches.
    ''' </summary>
    Private Function fetchlineconsolpass() As String
        Dim da As OleDbDataAdapter
        Dim dt As DataTable
        Dim vphysical As Integer
        Dim getbacked As String = ""
        Dim columnname As String = ""
        dt = New DataTable
        vphysical = 0
        da = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'lineconsole_pass' ", con)
        da.Fill(dt)
        For Each vrow As DataRow In dt.Rows
            For Each vcolumn As DataColumn In dt.Columns
                columnname = vcolumn.ColumnName
                If (StrComp(columnname, deviceused, vbTextCompare) = 0) Then
                    getbacked = vrow.Item(vcolumn)
                    ' The GoTo leaves both loops at the first match, so only the first matching
                    ' row counts.
                    GoTo LineConsole
                End If
            Next
        Next
LineConsole:
        fetchlineconsolpass = (getbacked)
    End Function
    ''' <summary>
    ''' Performs the same per-device column lookup for the 'lineaux_pass' setting.
    ''' </summary>
    Private Function fetchauxpass() As String
        Dim da As OleDbDataAdapter
        Dim dt As DataTable
        Dim vphysical As Integer
        Dim getbacked As String = ""
        Dim columnname As String = ""
        dt = New DataTable
        vphysical = 0
        da = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'lineaux_pass' ", con)
        da.Fill(dt)
        For Each vrow As DataRow In dt.Rows
            For Each vcolumn As DataColumn In dt.Columns
                columnname = vcolumn.ColumnName
                If (StrComp(columnname, deviceused, vbTextCompare) = 0) Then
                    getbacked = vrow.Item(vcolumn)
                    GoTo LineAux
                End If
            Next
        Next
LineAux:
        fetchauxpass = (getbacked)
    End Function
    ''' <summary>
    ''' Performs the same lookup for 'linevty_pass' and returns the raw value. fetch_linevtypass
    ''' reads the same setting but formats it as config lines.
    ''' </summary>
    Private Function fetchvtypass() As String
        Dim da As OleDbDataAdapter
        Dim dt As DataTable
        Dim vphysical As Integer
        Dim getbacked As String = ""
        Dim columnname As String = ""
        dt = New DataTable
        vphysical = 0
        da = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'linevty_pass' ", con)
        da.Fill(dt)
        For Each vrow As DataRow In dt.Rows
            For Each vcolumn As DataColumn In dt.Columns
                columnname = vcolumn.ColumnName
                If (StrComp(columnname, deviceused, vbTextCompare) = 0) Then
                    getbacked = vrow.Item(vcolumn)
                    GoTo LineVTY
                End If
            Next
        Next
LineVTY:
        fetchvtypass = (getbacked)
    End Function
    ''' <summary>
    ''' Builds one block per interface of deviceused, giving its name, IPv4 address and mask, IPv6
    ''' address and mask, and description.
    ''' </summary>
    Private Function functoret_ipintdet() As String
        Dim sqlstr As String
        Dim cmd As OleDbCommand
        Dim ipv6 As OleDbDataReader
        Dim reader As OleDbDataReader
        Dim int_ip, own_mask As String
        Dim ipv6_ip_address, ipv6_mask_address As String
        Dim ipintstring As String = ""
        Dim dev_ref As Integer
        Dim deviceuse_sqlstr As String
        Dim device_details As String
        ' The device's dev_no is needed because IPV_Info rows are matched on ref equal to that
        ' number. It stays 0 if the device is not found.
        deviceuse_sqlstr = "SELECT * from " & rdevtble & " where dev_name = ? "
        cmd = New OleDbCommand(deviceuse_sqlstr, con)
        cmd.Parameters.AddWithValue("@dev_name", deviceused)
        reader = cmd.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()
            dev_ref = reader(0)

        End If
        reader.Close()
        ' With SELECT * across the join, the code reads fixed ordinals: 3 is the interface name, 4
        ' the IPv4 address, 5 the mask and 9 the description. Changing the column order of either
        ' table would shift these values.
        cmd = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", deviceused)
        reader = cmd.ExecuteReader
        While reader.Read
            ' interface_type is not declared in this method, so it is shared state. After the loop
            ' it still holds the last interface's converted name. The value is passed through
            ' functocheck_waninterfaces twice.
            interface_type = reader(3)
            interface_type = functocheck_waninterfaces(interface_type)
            interface_type = functocheck_waninterfaces(interface_type)
            int_ip = reader(4)
            own_mask = reader(5)
            device_details = reader(9)
            ' Rows whose ip_fulladd is 'UA' are excluded, and only the first remaining row is
            ' used. When no row remains, both IPv6 fields read "Not Set".
            sqlstr = "select ip_fulladd,subnet_mask from IPV_Info where int_name=? and ref=" & dev_ref & " and ip_fulladd<>'UA'"
            cmd = New OleDbCommand(sqlstr, con)
            ' The lookup is keyed by the raw interface name from reader(3), not by the converted
            ' interface_type.
            cmd.Parameters.AddWithValue("@int_name", reader(3))
            ipv6 = cmd.ExecuteReader
            If (ipv6.HasRows = True) Then
                ipv6.Read()
                ipv6_ip_address = ipv6(0)
                ipv6_mask_address = ipv6(1)
            Else
                ipv6_ip_address = "Not Set"
                ipv6_mask_address = "Not Set"
            End If
            ipv6.Close()
            ipintstring = ipintstring & "interface " & interface_type & vbCrLf & "ip address " & int_ip & vbCrLf & "mask address " & own_mask & vbCrLf & "ipv6 address " + ipv6_ip_address + vbCrLf & "ipv6 mask address " + ipv6_mask_address + vbCrLf & "description " + device_details + vbCrLf
        End While
        reader.Close()

        functoret_ipintdet = ipintstring
    End Function


    ''' <summary>
    ''' Assembles a switch running configuration into buffer1, which is not declared here. The order
    ''' is a fixed header with the hostname and enable text, then twelve FastEthernet ports, then
    ''' the Vlan 1, gateway, banner and line sections.
    ''' </summary>
    Private Sub disp_switch_running_config()
        Dim da As OleDbDataAdapter
        Dim dt As DataTable
        Dim hvalue As String = ""
        Dim columnname As String = ""
        Dim part1, part21, part22, part23, part24 As String
        Dim part31 As String, i1 As Integer
        Dim buffer, buffer2, build_string As String
        Dim banner_line, def_gateway As String
        Dim ethernetip, ethernetmask, ethernetstatus As String
        buffer = "": buffer2 = ""
        dt = New DataTable
        banner_line = fetch_bannerdet()
        def_gateway = fetch_defgatewaydet()
        ' part21 and part24 come back as ready-formatted line blocks that begin with a line break.
        part21 = fetchlineconsolpass1()
        part24 = fetch_linevtypass()
        part23 = fetchenandsecretpass()
        ' The banner and default gateway are left out when they are empty or "Unassigned".
        If banner_line <> "" And banner_line <> "Unassigned" Then
            banner_line = "banner motd # " & banner_line & " #"
        Else
            banner_line = ""
        End If
        If def_gateway <> "" And def_gateway <> "Unassigned" Then
            part31 = "ip default-gateway " & def_gateway
        Else
            part31 = ""
        End If
        part1 = "Building configuration..." & vbCrLf & _
               "Current configuration:" & vbCrLf & _
               "!" & vbCrLf & _
               "Version 12.2" & vbCrLf & _
               "no service pad" & vbCrLf & _
               "service timestamps debug uptime" & vbCrLf & _
               "service timestamps log uptime" & vbCrLf & _
               "no service password-encryption" & vbCrLf & "!" & vbCrLf + _
               "HostName" & vbCrLf
        ' Uses the same per-device column lookup as the password functions. hvalue stays "" when
        ' no column matches.
        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'hostname' ", con)
        da.Fill(dt)
        For Each vrow As DataRow In dt.Rows
            For Each vcolumn As DataColumn In dt.Columns
                columnname = vcolumn.ColumnName
                If (StrComp(columnname, deviceused, vbTextCompare) = 0) Then
                    hvalue = vrow.Item(vcolumn)
                    GoTo checkdone
                End If
            Next
        Next
checkdone:
        ' Fill appends rows to the existing table, so the rows are cleared before each new
        ' setting. Without this, the loop would scan the hostname row first and return its value
        ' again.
        dt.Rows.Clear()
        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'FastEthernet1_ip_address' ", con)
        da.Fill(dt)
        For Each vrow As DataRow In dt.Rows
            For Each vcolumn As DataColumn In dt.Columns
                columnname = vcolumn.ColumnName
                If (StrComp(columnname, deviceused, vbTextCompare) = 0) Then
                    ' ethernetip, ethernetmask and ethernetstatus start with no value. If no
                    ' column matches they remain Nothing, which & concatenation renders as empty
                    ' text.
                    ethernetip = vrow.Item(vcolumn)
                    GoTo ethernetip_tag
                End If
            Next
        Next
ethernetip_tag:
        dt.Rows.Clear()
        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'FastEthernet1_dec_mask' ", con)
        da.Fill(dt)
        For Each vrow As DataRow In dt.Rows
            For Each vcolumn As DataColumn In dt.Columns
                columnname = vcolumn.ColumnName
                If (StrComp(columnname, deviceused, vbTextCompare) = 0) Then
                    ethernetmask = vrow.Item(vcolumn)
                    GoTo ethernetmask_tag
                End If
            Next
        Next
ethernetmask_tag:
        dt.Rows.Clear()
        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'FastEthernet1_shutdown' ", con)
        da.Fill(dt)
        For Each vrow As DataRow In dt.Rows
            For Each vcolumn As DataColumn In dt.Columns
                columnname = vcolumn.ColumnName
                If (StrComp(columnname, deviceused, vbTextCompare) = 0) Then
                    ethernetstatus = vrow.Item(vcolumn)
                    GoTo ethernetstats_tag
                End If
            Next
        Next
ethernetstats_tag:
        ' part1 ends with a "HostName" line, so hvalue follows on its own line, and the enable or
        ' secret text from part23 comes next.
        build_string = part1 & hvalue & vbCrLf & "!" & vbCrLf & part23 & vbCrLf & "!" & vbCrLf & "ip subnet - zero" & vbCrLf & "!" & vbCrLf & "spanning-tree extend system-id" & vbCrLf & "!" & vbCrLf & "!" & vbCrLf & "spanning-tree extend system-id" & vbCrLf & "!" & vbCrLf & "!" & vbCrLf
        buffer2 = build_string
        ' Emits ports FastEthernet0/1 through FastEthernet0/12, each with the text returned by
        ' fetch_switchportdet for that port number.
        For i1 = 1 To 12 Step 1
            part22 = fetch_switchportdet(i1)
            part1 = "interface FastEthernet0/" & i1 & vbCrLf & "no ip address" & vbCrLf & part22 & vbCrLf & "!" & vbCrLf
            buffer = buffer & part1
        Next
        ' The right-hand side is evaluated before the assignment, so the vty block already held in
        ' part24 is placed near the end of this tail before part24 is overwritten.
        part24 = "interface Vlan 1" & vbCrLf & "ip address" & vbCrLf & ethernetip & vbCrLf & "mask address" & vbCrLf & ethernetmask & vbCrLf & "no ip route-cache" & vbCrLf & ethernetstatus + vbCrLf + "!" & vbCrLf + part31 & vbCrLf & "ip classless" & vbCrLf & "no ip http server" & vbCrLf & banner_line & vbCrLf + "!" & vbCrLf & "!" & vbCrLf & part21 & vbCrLf & "line aux 0" & vbCrLf & part24 & vbCrLf & "!" & vbCrLf & "no scheduler allocate" & vbCrLf & "end"
        buffer = buffer & part24
        buffer2 = buffer2 & buffer
        ' buffer1 receives the header, then the port blocks, then the tail, followed by a final
        ' line break.
        buffer1 = buffer2 & vbCrLf

    End Sub

    ''' <summary>
    ''' Formats the vty section. A stored value of "nill" gives a bare "line vty 0 15"; any other
    ''' value gives a Password line and "login". If no device column matches, getbacked is "" rather
    ''' than "nill", so a "Password " line with nothing after it is emitted.
    ''' </summary>
    Private Function fetch_linevtypass() As String
        Dim da As OleDbDataAdapter
        Dim dt As DataTable
        Dim vphysical As Integer
        Dim getbacked As String = ""
        Dim columnname As String = ""
        Dim buffer3 As String = ""
        dt = New DataTable
        vphysical = 0
        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'linevty_pass' ", con)
        da.Fill(dt)
        For Each vrow As DataRow In dt.Rows
            For Each vcolumn As DataColumn In dt.Columns
                columnname = vcolumn.ColumnName
                If (StrComp(columnname, deviceused, vbTextCompare) = 0) Then
                    getbacked = vrow.Item(vcolumn)
                    GoTo LineVTY
                End If
            Next
        Next
LineVTY:
        If getbacked <> "nill" Then
            buffer3 = buffer3 & vbCrLf & "line vty 0 15 " & vbCrLf & "Password " & getbacked & vbCrLf & "login"
        Else
            buffer3 = buffer3 & vbCrLf & "line vty 0 15"
        End If
        fetch_linevtypass = buffer3
    End Function
    ''' <summary>
    ''' Formats the console section in the same way. "nill" gives "line cons 0" with "transport
    ''' input none"; any other value gives a Password line and "login".
    ''' </summary>
    Private Function fetchlineconsolpass1() As String
        Dim da As OleDbDataAdapter
        Dim dt As DataTable
        Dim vphysical As Integer
        Dim getbacked As String = ""
        Dim columnname As String = ""
        Dim buffer3 As String = ""
        dt = New DataTable
        vphysical = 0
        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'lineconsole_pass' ", con)
        da.Fill(dt)
        For Each vrow As DataRow In dt.Rows
            For Each vcolumn As DataColumn In dt.Columns
                columnname = vcolumn.ColumnName
                If (StrComp(columnname, deviceused, vbTextCompare) = 0) Then
                    getbacked = vrow.Item(vcolumn)
                    GoTo LineConsole
                End If
            Next
        Next
LineConsole:
        If getbacked <> "nill" Then
            buffer3 = buffer3 & vbCrLf & "line cons 0" & vbCrLf & "Password " & getbacked & vbCrLf & "login"
        Else
            buffer3 = buffer3 & vbCrLf & "line cons 0" & vbCrLf & "transport input none"
        End If
        fetchlineconsolpass1 = buffer3
    End Function

End Module
