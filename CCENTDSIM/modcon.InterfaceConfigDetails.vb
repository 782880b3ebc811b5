' Applies interface-level configuration commands for a simulated router by updating rows in an
' OleDb database over the shared connection con. add_int_details is the entry point. Subinterface
' commands go to frame-relay table helpers. Other commands go through an IP duplicate check and
' then a fixed chain of helpers, each of which tests the tokenised command in scmds and writes
' only when it matches. Module state is shared by every routine: interface_type, prompt,
' query_rec, routvalues (values paired with the int_det column names in routvbles), plus the
' cmdfnd and response outputs. ip_router_populate_new rebuilds neighbour address entries from the
' router device and IP tables.
Imports System.Data.OleDb

Partial Module modcon


    ''' <summary>
    ''' Column names arrive in routvbles while the matching values are read from the module-level
    ''' routvalues array, which is cleared at the end of a normal run so the next command starts
    ''' empty.
    ''' </summary>
    Private Sub add_int_details(ByVal routvbles() As String, ByVal con_query As String)
        Dim rparamind As Integer
        Dim dev_index As Integer
        dev_index = find_devind_from_intdevicetable()
        Dim routlen As Integer
        ' routlen is the upper bound, not the count, so every helper loops 0 To routlen inclusive.
        routlen = UBound(routvbles)
        Dim sp_line() As String
        sp_line = Split(query_rec, " ")
        Dim ip_add As String
        Dim mask_add As String
        ' For Local router configuration commands(Loopback interfaces)
        If interface_type = "loopback" Then
            ' interface_type is module state, so the numbered name (for example "loopback0" when
            ' loopback_int_num is 0) is what every later helper and query matches against.
            interface_type = "loopback" + CStr(loopback_int_num)
        End If
        ' In subinterface mode every command works on a row index from the frame IP table instead
        ' of int_det.
        If prompt = "(config-subif)#" Then
            rparamind = fetch_indexfrom_frameiptable()
            If scmds(0) = "shutdown" Then
                update_tablefor_shutdowncommand_insubif(rparamind, dev_index)
            ElseIf scmds(0) = "no" And scmds(1) = "shutdown" Then
                update_tablefor_noshutdowncommand_insubif(rparamind, dev_index)
            ElseIf scmds(0) = "encapsulation" And scmds(1) = "frame-relay" Then
                update_tablefor_encapis_framerelay(rparamind, dev_index, routvbles)
            ElseIf scmds(0) = "encapsulation" And scmds(1) = "dot1q" Then
                update_tablefor_encapis_dotlq(rparamind, dev_index, routvbles)
            Else
                ' Any subinterface command that is not shutdown or encapsulation is treated as a
                ' frame map entry.
                update_frame_map_table(rparamind, routvbles, routlen)
            End If
        Else
            ' lmi-type is accepted only on interfaces whose name contains "serial"; otherwise
            ' cmdfnd is cleared and the sub returns before any write, leaving routvalues as they
            ' are.
            If scmds(0) = "frame-relay" And scmds(1) = "lmi-type" Then
                If InStr(interface_type, "serial") = 0 Then
                    cmdfnd = False
                    Exit Sub
                End If
            End If
            ' To Update the IP_MASK Table for adding the Ip Address and Mask Address for the device
            If scmds(0) = "ip" And scmds(1) = "address" Then
                ' Both duplicate checks run before anything is written; either failure sets
                ' response and returns without reaching the helper chain or the clearing loop.
                ip_add = sp_line(2)
                mask_add = sp_line(3)
                Dim rc_iprptd As Boolean
                rc_iprptd = check_iprepeat(ip_add, deviceused, interface_type)
                If rc_iprptd = True Then
                    response = "This address is already assigned.Please choose another Address"
                    Exit Sub

                End If
                rc_iprptd = checkiprepeatfun_fordhcp(ip_add)
                If rc_iprptd = True Then
                    response = "This address is already assigned to some other device or interface through DHCP pool, choose another address"
                    Exit Sub
                End If
                adding_ipmaskto_routingtable(ip_add, mask_add, routvbles, routlen, dev_index)

            End If
            ' Each helper checks scmds itself, so all are called in turn. Order matters:
            ' update_tablefor_clockrateandisdn may empty routvalues, and then
            ' update_tablefor_otherconfcommands finds no values to write for that command.
            update_interface_tablefor_encapframe_relay(dev_index, routvbles)
            update_interface_tablefor_shtdown_command(dev_index, routvbles, routlen)
            update_tablefor_cdpenablecommand(dev_index, routvbles, routlen)
            update_tablefor_clockrateandisdn(dev_index, routvbles, routlen)

            update_tablefor_otherconfcommands(dev_index, routvbles, routlen)

        End If
        ' Resets the shared values so they cannot leak into the next command's updates.
        For i As Integer = 0 To UBound(routvalues)
            routvalues(i) = ""
        Next
    End Sub
    ''' <summary>
    ''' Pairs column names with values by two counters: i walks routvbles and vblc moves through
    ''' routvalues only after a write. With values {"64","x"} and columns {"bandwidth","desc"},
    ''' bandwidth gets 64 and desc gets x. If routvalues(0) is empty, vblc stays 0 and nothing is
    ''' written.
    ''' </summary>
    Private Sub update_tablefor_otherconfcommands(ByVal dev_index As Integer, ByVal routvbles() As String, ByVal routlen As Integer)
        Dim paramvble As String
        Dim i As Integer
        Dim vblc As Integer
        Dim cmd As OleDbCommand
        Dim strquery As String
        ' And binds tighter than Or, so this reads keepalive, or bandwidth, or (clock and rate),
        ' or description.
        If scmds(0) = "keepalive" Or scmds(0) = "bandwidth" Or scmds(0) = "clock" And scmds(1) = "rate" Or scmds(0) = "description" Then
            For i = 0 To routlen
                If routvalues(vblc) <> "" Then
                    paramvble = routvbles(i)
                    ' The column name is joined into the SQL text because OleDb parameters can
                    ' only carry values. The positional "?" parameters must be added in
                    ' placeholder order: value first, then interface name.
                    strquery = "UPDATE int_det SET " + paramvble + "  = ? where (int_name= ? and ref = " + CStr(dev_index) + ") "
                    cmd = New OleDbCommand(strquery, con)
                    cmd.Parameters.AddWithValue("?", routvalues(vblc))
                    cmd.Parameters.AddWithValue("?", interface_type)
                    cmd.ExecuteNonQuery()
                    vblc = vblc + 1
                End If
            Next
        End If
        ' Any encapsulation other than frame-relay, such as ppp or hdlc, is stored through the
        ' same generic column/value loop.
        If scmds(0) = "encapsulation" And scmds(1) <> "frame-relay" Then
            For i = 0 To routlen
                If routvalues(vblc) <> "" Then
                    paramvble = routvbles(i)
                    strquery = "UPDATE int_det SET " + paramvble + "  = ? where (int_name= ? and ref = " + CStr(dev_index) + ") "
                    cmd = New OleDbCommand(strquery, con)
                    cmd.Parameters.AddWithValue("?", routvalues(vblc))
                    cmd.Parameters.AddWithValue("?", interface_type)
                    cmd.ExecuteNonQuery()
                    vblc = vblc + 1
                End If
            Next
        End If
        ' interface-dlci and lmi-type values are written the same way; non-serial lmi-type was
        ' already rejected in add_int_details.
        If scmds(0) = "frame-relay" And (scmds(1) = "interface-dlci" Or scmds(1) = "lmi-type") Then
            For i = 0 To routlen
                If routvalues(vblc) <> "" Then
                    paramvble = routvbles(i)
                    strquery = "UPDATE int_det SET " + paramvble + "  = ? where (int_name= ? and ref = " + CStr(dev_index) + ") "
                    cmd = New OleDbCommand(strquery, con)
                    cmd.Parameters.AddWithValue("?", routvalues(vblc))
                    cmd.Parameters.AddWithValue("?", interface_type)
                    cmd.ExecuteNonQuery()
                    vblc = vblc + 1
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Handles "no clock rate" and "no bandwidth" by setting every listed column to 'Not Set'. It
    ''' also rejects isdn commands on the wrong interface type.
    ''' </summary>
    Private Sub update_tablefor_clockrateandisdn(ByVal dev_index As Integer, ByVal routvbles() As String, ByVal routlen As Integer)
        Dim paramvble As String
        Dim i As Integer
        Dim vblc As Integer
        Dim cmd As OleDbCommand
        If scmds(0) = "no" And scmds(1) = "clock" And scmds(2) = "rate" Or scmds(0) = "no" And scmds(1) = "bandwidth" Then
            For i = routlen To 0 Step -1
                paramvble = routvbles(i)
                Dim strquery As String
                strquery = "UPDATE int_det SET " + paramvble + "  = 'Not Set' where (int_name= ? and ref = " + CStr(dev_index) + ") "
                cmd = New OleDbCommand(strquery, con)
                cmd.Parameters.AddWithValue("?", interface_type)
                cmd.ExecuteNonQuery()
            Next
        End If
        ' isdn commands, and interfaces whose name contains "dail", are rejected unless the name
        ' contains "IsdnBri". Clearing routvalues here stops the later
        ' update_tablefor_otherconfcommands call from writing anything for this command.
        If (scmds(0) = "isdn" Or InStr(interface_type, "dail") <> 0) And InStr(interface_type, "IsdnBri") = 0 Then
            cmdfnd = False
            For vblc = 0 To UBound(routvalues)
                routvalues(vblc) = ""
            Next
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' "cdp enable" writes 'enabled' and "no cdp enable" writes 'disabled' into each listed int_det
    ''' column for the current interface.
    ''' </summary>
    Private Sub update_tablefor_cdpenablecommand(ByVal dev_index As Integer, ByVal routvbles() As String, ByVal routlen As Integer)
        Dim paramvble As String
        Dim i As Integer
        Dim cmd As OleDbCommand
        If scmds(0) = "cdp" And scmds(1) = "enable" Then
            For i = routlen To 0 Step -1
                paramvble = routvbles(i)
                Dim strquery As String
                strquery = "UPDATE int_det SET " + paramvble + "  = 'enabled' where (int_name= ? and ref = " + CStr(dev_index) + ") "
                cmd = New OleDbCommand(strquery, con)
                cmd.Parameters.AddWithValue("?", interface_type)
                cmd.ExecuteNonQuery()
            Next
        End If
        If scmds(0) = "no" And scmds(1) = "cdp" And scmds(2) = "enable" Then
            For i = routlen To 0 Step -1
                paramvble = routvbles(i)
                Dim strquery As String
                strquery = "UPDATE int_det SET " + paramvble + "  = 'disabled' where (int_name= ? and ref = " + CStr(dev_index) + ") "
                cmd = New OleDbCommand(strquery, con)
                cmd.Parameters.AddWithValue("?", interface_type)
                cmd.ExecuteNonQuery()
            Next
        End If

    End Sub
    ''' <summary>
    ''' "shutdown" marks each listed int_det column 'down' and sets int_status to 0 in the four
    ''' protocol IP tables named by riptbl, osiptbl, eiiptbl and bgpiptbl. "loopback0" is left
    ''' untouched. "no shutdown" reverses both, with no loopback0 exception.
    ''' </summary>
    Private Sub update_interface_tablefor_shtdown_command(ByVal dev_index As Integer, ByVal routvbles() As String, ByVal routlen As Integer)
        Dim paramvble As String
        Dim i As Integer
        Dim cmd As OleDbCommand
        If scmds(0) = "shutdown" Then
            For i = routlen To 0 Step -1
                paramvble = routvbles(i)
                Dim strquery As String
                ' when interface type is loopback0 we are not changing the status command settings
                If interface_type <> "loopback0" Then
                    strquery = "UPDATE int_det SET " + paramvble + "  = 'down' where (int_name= ? and ref = " + CStr(dev_index) + ") "
                    cmd = New OleDbCommand(strquery, con)
                    cmd.Parameters.AddWithValue("?", interface_type)
                    cmd.ExecuteNonQuery()
                End If
            Next
            If interface_type <> "loopback0" Then
                Dim query As String
                query = "UPDATE " + riptbl + " SET int_status = 0  where int_name = ? and ref = " + CStr(dev_index) + " "
                cmd = New OleDbCommand(query, con)
                cmd.Parameters.AddWithValue("?", interface_type)
                cmd.ExecuteNonQuery()
                query = "UPDATE " + osiptbl + " SET int_status = 0  where int_name = ? and ref = " + CStr(dev_index) + " "
                cmd = New OleDbCommand(query, con)
                cmd.Parameters.AddWithValue("?", interface_type)
                cmd.ExecuteNonQuery()
                query = "UPDATE " + eiiptbl + " SET int_status = 0  where int_name = ? and ref = " + CStr(dev_index) + " "
                cmd = New OleDbCommand(query, con)
                cmd.Parameters.AddWithValue("?", interface_type)
                cmd.ExecuteNonQuery()
                query = "UPDATE " + bgpiptbl + " SET int_status = 0  where int_name = ? and ref = " + CStr(dev_index) + " "
                cmd = New OleDbCommand(query, con)
                cmd.Parameters.AddWithValue("?", interface_type)
                cmd.ExecuteNonQuery()
            End If
        End If

        If scmds(0) = "no" And scmds(1) = "shutdown" Then
            For i = routlen To 0 Step -1
                paramvble = routvbles(i)
                Dim strquery As String
                strquery = "UPDATE int_det SET " + paramvble + "  = 'up'" + " where (int_name= ? and ref = " + CStr(dev_index) + ") "
                cmd = New OleDbCommand(strquery, con)
                cmd.Parameters.AddWithValue("?", interface_type)
                cmd.ExecuteNonQuery()
            Next
            ' Appends the accepted command to the console transcript kept in modsave, prefixed by
            ' device name and prompt and separated by CRLF.
            modsave.strconsoleres1 = modsave.strconsoleres1 + vbCrLf + deviceused + prompt + interface_type + "#no shutdown"
            Dim query As String
            query = "UPDATE " + riptbl + " SET int_status = 1  where int_name = ? and ref = " + CStr(dev_index)
            cmd = New OleDbCommand(query, con)
            cmd.Parameters.AddWithValue("?", interface_type)
            cmd.ExecuteNonQuery()
            query = "UPDATE " + osiptbl + " SET int_status = 1  where int_name = ? and ref = " + CStr(dev_index)
            cmd = New OleDbCommand(query, con)
            cmd.Parameters.AddWithValue("?", interface_type)
            cmd.ExecuteNonQuery()
            query = "UPDATE " + eiiptbl + " SET int_status = 1  where int_name = ? and ref = " + CStr(dev_index)
            cmd = New OleDbCommand(query, con)
            cmd.Parameters.AddWithValue("?", interface_type)
            cmd.ExecuteNonQuery()
            query = "UPDATE " + bgpiptbl + " SET int_status = 1  where int_name = ? and ref = " + CStr(dev_index)
            cmd = New OleDbCommand(query, con)
            cmd.Parameters.AddWithValue("?", interface_type)
            cmd.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' paramind is never assigned, so it is 0. For frame-relay on a serial interface, routvbles(0)
    ''' receives 'framerelay' and routvbles(1) the encapsulation type: 'cisco' when there is no
    ''' third token, otherwise that token, as in "encapsulation frame-relay ietf" storing ietf.
    ''' </summary>
    Private Sub update_interface_tablefor_encapframe_relay(ByVal dev_ind As Integer, ByVal routvbles() As String)
        Dim cmd As OleDbCommand
        Dim paramvble As String
        Dim paramind As Integer
        Dim sp_line() As String
        sp_line = Split(query_rec, " ")
        If scmds(0) = "encapsulation" And scmds(1) = "frame-relay" And InStr(interface_type, "serial") <> 0 Then
            paramvble = routvbles(paramind)
            Dim strquery As String
            strquery = "UPDATE int_det SET " + paramvble + "  = 'framerelay' where (int_name= ? and ref = " + CStr(dev_ind) + ") "
            cmd = New OleDbCommand(strquery, con)
            cmd.Parameters.AddWithValue("?", interface_type)
            cmd.ExecuteNonQuery()
            If scmds(2) = "" Then
                paramvble = routvbles(paramind + 1)
                strquery = "UPDATE int_det SET " + paramvble + "  = 'cisco' where (int_name= ? and ref = " + CStr(dev_ind) + ") "
                cmd = New OleDbCommand(strquery, con)
                cmd.Parameters.AddWithValue("?", interface_type)
                cmd.ExecuteNonQuery()
            ElseIf scmds(2) <> "" Then
                paramvble = routvbles(paramind + 1)
                strquery = "UPDATE int_det SET " + paramvble + "  = ? where (int_name= ? and ref = " + CStr(dev_ind) + ") "
                cmd = New OleDbCommand(strquery, con)
                cmd.Parameters.AddWithValue("?", scmds(2))
                cmd.Parameters.AddWithValue("?", interface_type)
                cmd.ExecuteNonQuery()
            End If

        ElseIf scmds(0) = "encapsulation" And UCase(scmds(1)) = "FRAME-RELAY" Then
            If InStr(interface_type, "serial") = 0 Then
                cmdfnd = False
            End If

        ElseIf scmds(0) = "encapsulation" AndAlso UCase(sp_line(1)) = "PPP" Then
            If InStr(interface_type, "serial") = 0 Then
                cmdfnd = False
            End If
        ElseIf scmds(0) = "encapsulation" AndAlso UCase(sp_line(1)) = "HDLC" Then
            If InStr(interface_type, "serial") = 0 Then
                cmdfnd = False
            End If
        End If


        ' "no ip address" removes the address through rout_ipremove and marks the interface's
        ' master IP in sw_riplist as 'UA'; both steps are skipped when dev_used_ind is 2.
        If scmds(0) = "no" And scmds(1) = "ip" And scmds(2) = "address" Then
            If dev_used_ind <> 2 Then
                Call rout_ipremove(deviceused, interface_type)
                Dim query As String
                query = "UPDATE sw_riplist SET mast_ip = 'UA' where mast_dev = ? and mast_int = ? "
                cmd = New OleDbCommand(query, con)
                cmd.Parameters.AddWithValue("?", deviceused)
                cmd.Parameters.AddWithValue("?", interface_type)
                cmd.ExecuteNonQuery()

            End If
        End If

    End Sub
    ''' <summary>
    ''' Rejects the address when this interface already holds a DHCP-assigned one (any ip_add other
    ''' than 'UA'). Otherwise it registers the address, refreshes ethernet neighbour data and writes
    ''' the routvalues pairs into int_det.
    ''' </summary>
    Private Sub adding_ipmaskto_routingtable(ByVal ip_add As String, ByVal mask_add As String, ByVal routvbles() As String, ByVal routlen As Integer, ByVal dev_index As Integer)
        Dim rparamind As Integer
        Dim paramvble As String
        Dim i As Integer
        Dim vblc As Integer
        Dim cmd As OleDbCommand
        rparamind = 0
        Dim query As String
        ' This index, not dev_index, is used as ref for the dhcp_info_tbl lookup.
        rparamind = functo_retdevidfrom_routdevtable()
        Dim dr As OleDbDataReader
        'checking whether given address is duplicated or not
        If dev_used_ind <> 2 Then
            query = "select ip_add from dhcp_info_tbl where ref=" + CStr(rparamind) + " and int_name=? and ip_add<>'UA'"
            cmd = New OleDbCommand(query, con)
            cmd.Parameters.AddWithValue("?", interface_type)
            dr = cmd.ExecuteReader
            ' The reader is closed on both paths before any other command runs on the shared
            ' connection.
            If dr.HasRows Then
                dr.Read()
                dr.Close()
                response = "Address is already assigned to this interface through DHCP server,first remove that address using no ip address dhcp command"
                Exit Sub
            End If
            dr.Close()
            ' Condition for Updating the Ip Address and Mask GOES HERE
            Call rout_ipadd(ip_add, mask_add, deviceused, interface_type)
        End If
        ' Assigning of IP Address to interfaces like Serial , LoInterface, Ethernet and fast Ethernet Interfaces
        If dev_used_ind = 1 And (InStr(interface_type, "ethernet") <> 0 Or InStr(interface_type, "fastethernet") <> 0) Then
            ' Functto update (Immediated Neighbour) next hop device name,next hop addsress,next hop mask address,and immediate neighbor ip_address and mask address
            ip_router_populate_new(ip_add, mask_add)
            ' "fastethernet" contains "ethernet", so the first InStr test already covers both
            ' names; the sw_riplist master IP is set only when dev_used_ind is 1.
            query = "UPDATE sw_riplist SET mast_ip = ? where mast_dev = ? and mast_int = ? "
            cmd = New OleDbCommand(query, con)
            cmd.Parameters.AddWithValue("?", ip_add)
            cmd.Parameters.AddWithValue("?", deviceused)
            cmd.Parameters.AddWithValue("?", interface_type)
            cmd.ExecuteNonQuery()
        End If
        ' Same column/value pairing as update_tablefor_otherconfcommands: vblc advances only after
        ' a non-empty value is written.
        For i = 0 To routlen
            If routvalues(vblc) <> "" Then
                paramvble = routvbles(i)
                query = "UPDATE int_det SET " + paramvble + " = ? where int_name = ? and ref = " + CStr(dev_index) + ""
                cmd = New OleDbCommand(query, con)
                cmd.Parameters.AddWithValue("?", routvalues(vblc))
                cmd.Parameters.AddWithValue("?", interface_type)
                cmd.ExecuteNonQuery()
                vblc = vblc + 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Works in two passes. First it collects every (device, interface) pair from the join of the
    ''' router device and IP tables, skipping devices whose dev_index is 1. Then, for each pair, it
    ''' reads next-hop data and inserts an ether IP list entry through one of two helpers.
    ''' </summary>
    Public Sub ip_router_populate_new(ByVal ip_add As String, ByVal mask_add As String)
        Dim strquery As String
        Dim cmd As OleDbCommand
        Dim dataread, dataread1 As OleDbDataReader
        Dim dev_index As Integer
        Dim immdevname As String
        Dim devname As String
        devname = ""
        Dim nxtint As String
        nxtint = ""
        Dim ntintid_ipadd As String
        ntintid_ipadd = ""
        Dim ntintid_addmask As String
        ntintid_addmask = ""
        Dim immintip, immintmask As String
        Dim t_dev() As String
        Dim t_int() As String
        ReDim t_dev(0)
        ReDim t_int(0)
        strquery = "SELECT [" + rdevtble + "].[dev_name], [" + riptbl + "].[int_name],[" + riptbl + "].[ip], [" + riptbl + "].[mask] FROM " + rdevtble + " INNER JOIN " _
                   + riptbl + " ON [" + rdevtble + "].[dev_no]=[" + riptbl + "].[ref]"
        cmd = New OleDbCommand(strquery, con)
        dataread = cmd.ExecuteReader()
        Dim z As Integer
        Dim dev_name As String
        Dim q As Integer
        z = 0
        q = 0
        ' Devices and interfaces are stored as rows 0 and 1 with entries as columns, because ReDim
        ' Preserve can only grow the last dimension. One spare column always exists past z - 1.
        Dim vintip(1, z) As String
        Dim j As Integer
        Dim t_device As String
        Dim int_name As String
        While dataread.Read()
            t_device = dataread(0)
            cmd = New OleDbCommand("SELECT dev_index FROM device where Device_Name = ? ", con)
            cmd.Parameters.AddWithValue("?", t_device)
            dataread1 = cmd.ExecuteReader()
            If dataread1.HasRows Then
                dataread1.Read()
                ' When no device row matches, dev_index keeps its previous value (0 on the first
                ' row), and that value decides whether the pair is kept.
                dev_index = dataread1(0)
            End If
            dataread1.Close()
            If dev_index <> 1 Then
                vintip(0, z) = dataread(0)
                vintip(1, z) = dataread(1)
                z = z + 1
                ReDim Preserve vintip(1, z)
            End If
        End While
        dataread.Close()
        For j = 0 To z - 1 Step 1
            dev_name = vintip(0, j)
            int_name = vintip(1, j)
            cmd = New OleDbCommand("SELECT dev_index FROM  device where Device_Name = ? ", con)
            cmd.Parameters.AddWithValue("?", dev_name)
            dataread = cmd.ExecuteReader()
            If dataread.HasRows Then
                dataread.Read()
                dev_index = dataread(0)
            End If
            dataread.Close()
            ' For dev_index 2 the neighbour's own address and mask come from the fetch helpers;
            ' for other devices they are read from the IP row below.
            If dev_index = 2 Then
                ntintid_ipadd = fetch_ipaddressfor_devind2(dev_name)
                ntintid_addmask = fetch_subnetmaskfor_devind2(dev_name)
            End If
            ' Selected columns are 0 next_hop_devname, 1 ip, 2 next_hopip, 3 next_hopmask and 4
            ' mask, read by position below.
            strquery = "SELECT [" + riptbl + "].[next_hop_devname],[" + riptbl + "].[ip],[" + riptbl + "].[next_hopip],[" + riptbl + "].[next_hopmask],[" + riptbl + "].[mask] FROM " + rdevtble + " INNER JOIN " _
                   + riptbl + " ON [" + rdevtble + "].[dev_no]=[" + riptbl + "].[ref] where dev_name = ? and int_name = ? "
            cmd = New OleDbCommand(strquery, con)
            cmd.Parameters.AddWithValue("?", dev_name)
            cmd.Parameters.AddWithValue("?", int_name)
            dataread = cmd.ExecuteReader
            dataread.Read()
            immintip = dataread(2)
            immintmask = dataread(3)
            If dev_index <> 2 Then
                ntintid_ipadd = dataread(1)
                ntintid_addmask = dataread(4)
            End If
            immdevname = dataread(0)
            dataread.Close()
            ' The router-specific insert is used only when the next hop resolves to dev_index 1
            ' and is a real name, not "UA" or "NA"; every other case uses the non-router insert,
            ' which also receives the next-hop device name.
            dev_index = find_devind_fornexthopdev(immdevname)
            If dev_index = 1 And immdevname <> "UA" And immdevname <> "NA" Then
                insert_etheriplist_table(immintip, ntintid_ipadd, immintmask, ntintid_addmask)
            Else
                insert_etheriplist_table_notrouter(immintip, ntintid_ipadd, immintmask, ntintid_addmask, immdevname)
            End If
        Next

    End Sub
End Module
