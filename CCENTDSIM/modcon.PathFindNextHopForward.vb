Imports System.Data.OleDb
Imports System.Management 'used for mac address
Partial Module modcon
    ''' <summary>
    ''' Finds the device that owns ipaddress(k + 1), so k + 1 must be within ipaddress. When
    ''' condtocheck_defaultgateway1 agrees, it retries the route through the default gateway.
    ''' </summary>
    Private Sub condfor_kgreaterthanzero(ByVal ipaddress() As String, ByVal k As Integer, ByVal used_ip() As String, ByVal nexthop_dev As String, ByVal uip_index As Integer)
        Dim cmd As OleDbCommand, oleread As OleDbDataReader, uni_devname_ipcon, ipread, ipad_current As String, uni_devname_ipload, uni_devno As String
        Dim Iipaddress As Integer, condtocheck_defgateway1 As Boolean
        uni_devname_ipcon = "" : uni_devname_ipload = ""
        ipad_current = ipaddress(k + 1)
        ' Only the IP is a parameter. The table names are joined into the SQL, so rdevtble and
        ' riptbl must hold table names before this runs.
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ?", con)
        cmd.Parameters.AddWithValue("@ip", If(ipad_current, ""))
        oleread = cmd.ExecuteReader
        If oleread.HasRows = True Then
            oleread.Read()
            uni_devname_ipcon = oleread.Item(0)
        End If
        oleread.Close()
        'It is to check whether the uip_current is also connected to some other uni name dev else continue
        For Iipaddress = k To UBound(ipaddress)
            ipread = ipaddress(Iipaddress)
            cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ?", con)
            cmd.Parameters.AddWithValue("@ip", If(ipread, ""))
            oleread = cmd.ExecuteReader
            If oleread.HasRows = True Then
                oleread.Read()
                If uni_devname_ipcon <> oleread.Item(0) Then
                    uni_devname_ipload = oleread.Item(0)
                    oleread.Close()
                    Exit For
                End If
            End If
            oleread.Close()
        Next
        uni_devno = uni_devname_ipload
        condtocheck_defgateway1 = condtocheck_defaultgateway1(used_ip, uni_devname_ipcon, uni_devno, uni_devname_ipload, nexthop_dev)
        If condtocheck_defgateway1 = True Then
            ' Cleared first so that only a success from this default_gateway1 call counts.
            ping_success = False
            ' Tells default_gateway1 which caller reached it.
            def_called_from = "nextto_src_change"
            Call default_gateway1(ipaddress, current_dev_int, defgateip_add, uip_index, used_ip, path, def_dev, nexthop_dev, k)
            If ping_success = True Then
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Follows one hop from src1_ip using the table set of the source protocol (src_prot "r", "e",
    ''' anything else as OSPF). Returns "" unless the next hop passes every check, in which case it
    ''' returns the result of fetch_therecords_for_otherip.
    ''' </summary>
    Private Function fetch_therecords_forsrc1_ip(ByVal src1_ip As String, ByVal eiasnum As Integer, ByVal used_ip() As String, ByVal uip_index As Integer, ByVal k As Integer, ByVal ipaddress() As String) As String
        Dim connectiondev, ipad_protocol, ipaddressmask, ipadres, ipaddress_rtr As String, cmd As OleDbCommand, oleread As OleDbDataReader, Iuip_curr As Integer
        Dim int_type, same_cum As Boolean, up_check, cum_bit_check, outcheck, nextstep_check As Boolean, Isrc_curr As Integer
        Dim temp_pathindex, eigrp_asn As Integer, inputcondition As String
        ' Stays "" when no hop is forwarded.
        fetch_therecords_forsrc1_ip = ""
        ipad_protocol = "" : ipaddressmask = "" : connectiondev = "" : ipaddress_rtr = "" : inputcondition = ""
        If src_prot = "r" Then
            'This table is used to retrieve the interface name by giving the src1 ip & to retrieve the next core iproute record name.
            inputcondition = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[next_hopmask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? "
            cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[next_hopmask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? ", con)
            cmd.Parameters.AddWithValue("@ip", If(src1_ip, ""))
            oleread = cmd.ExecuteReader
        ElseIf src_prot = "e" Then
            inputcondition = "SELECT [" & eidevtble & "].[dev_name], [" & eiiptbl & "].[ip], [" & eiiptbl & "].[next_hopip],[" & eiiptbl & "].[next_hop_devname],[" & eiiptbl & "].[next_hop_intname],[" & eiiptbl & "].[int_status],[" & eiiptbl & "].[next_hopmask] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eiiptbl & "].[ip] = ? "
            cmd = New OleDbCommand("SELECT [" & eidevtble & "].[dev_name], [" & eiiptbl & "].[ip], [" & eiiptbl & "].[next_hopip],[" & eiiptbl & "].[next_hop_devname],[" & eiiptbl & "].[next_hop_intname],[" & eiiptbl & "].[int_status],[" & eiiptbl & "].[next_hopmask] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eiiptbl & "].[ip] = ? ", con)
            cmd.Parameters.AddWithValue("@ip", If(src1_ip, ""))
            oleread = cmd.ExecuteReader
            If oleread.HasRows = True Then
                oleread.Read()
                ' For EIGRP the AS number comes from column 3, and it must match eiasnum before
                ' forwarding.
                eigrp_asn = fetchasnum(oleread.Item(3))
            End If
        Else
            'This table is used to retrieve the interface name by giving the src1 ip & to retrieve the next core iproute record name.
            inputcondition = "SELECT [" & osdevtble & "].[dev_name], [" & osiptbl & "].[ip], [" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone],[" & osiptbl & "].[next_hopmask],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[ip] = ? "
            cmd = New OleDbCommand("SELECT [" & osdevtble & "].[dev_name], [" & osiptbl & "].[ip], [" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone],[" & osiptbl & "].[next_hopmask],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[ip] = ? ", con)
            cmd.Parameters.AddWithValue("@ip", If(src1_ip, ""))
            oleread = cmd.ExecuteReader
            If oleread.HasRows = True Then
                oleread.Read()
                'This is for checking outer route availability in the touring log.
                int_area_num = oleread.Item(6)
                int_area_type = oleread.Item(7)
                con_to_backbone = oleread.Item(8)
                cum_bit_check = oleread.Item(13)
                nxt_int_area_num = oleread.Item(9)
                nxt_int_area_type = oleread.Item(10)
                nxt_con_to_backbone = oleread.Item(11)
            End If
        End If
        oleread.Close()
        '----------------------------------------------------------------------------------------------------------------------------------------------
        cmd = New OleDbCommand(inputcondition, con)
        cmd.Parameters.AddWithValue("@ip", If(src1_ip, ""))
        oleread = cmd.ExecuteReader
        If oleread.HasRows = True Then
            oleread.Read()
            up_check = False
            ipad_protocol = oleread.Item(3)
            connectiondev = oleread.Item(2)
            ' Read by name because the mask sits at column 6 for RIP and EIGRP but at column 12
            ' for OSPF.
            ipaddressmask = oleread.Item("next_hopmask")
            ' The up check is skipped for "" and "UA", and up_check stays False, which blocks
            ' forwarding.
            If connectiondev <> "" And connectiondev <> "UA" Then
                ipadres = connectiondev
                up_check = interfaceup_check(ipadres)
            End If
        End If
        oleread.Close()
        ' Only a real next-hop address is looked up in the routing table. "UA", "NA" and "" leave
        ' ipaddress_rtr empty.
        If connectiondev <> "UA" And connectiondev <> "" And connectiondev <> "NA" Then
            ipaddress_rtr = ""
            If src_prot = "r" Or src_prot = "o" Or src_prot = "e" Then 'This block is for not to route for Link down as it is already checked in the from ip_next fetch function.
                cmd = New OleDbCommand("SELECT nw_protocol from " & rout_tabl & " where ip = ? ", con)
                cmd.Parameters.AddWithValue("@ip", connectiondev)
                oleread = cmd.ExecuteReader
                If oleread.HasRows = True Then
                    oleread.Read()
                    ipaddress_rtr = oleread.Item(0)
                End If
                oleread.Close()
            End If
        End If
        same_cum = False
        ' A next hop that is one of the current device's own interfaces would send the packet back
        ' into the same device.
        For Iuip_curr = 0 To UBound(current_dev_int)
            If connectiondev = current_dev_int(Iuip_curr) Then
                same_cum = True
                Exit For
            End If
        Next
        'Required to handle the no forward ip address re-write, which are aleady traversed from the source device. Without this, it is making the loop infinitely.

        outcheck = False
        For Isrc_curr = 0 To UBound(source_dev_int)
            If connectiondev = source_dev_int(Isrc_curr) Then
                outcheck = True
                Exit For
            End If
        Next

        If connectiondev <> "UA" And connectiondev <> "" And connectiondev <> "NA" Then
            ' Only called for a real next hop. Otherwise int_type stays False and forwarding is
            ' refused.
            int_type = route_subnetcal(src1_ip)
        End If
        ' Every test must hold to forward. For RIP and OSPF eigrp_asn stays 0, so eiasnum must be
        ' 0 there. For RIP and EIGRP the two area numbers keep whatever the last OSPF lookup left
        ' in these module fields.
        If connectiondev <> "UA" And connectiondev <> "" And connectiondev <> "NA" And connectiondev <> ip_current And connectiondev <> ip_prev And same_cum = False And outcheck = False And int_type = True And up_check = True And int_area_num = nxt_int_area_num And out_check = True And out_check1 = True And outcheckforname = True And eiasnum = eigrp_asn Then
            uip_index = uip_index + 1
            If path(UBound(path)) <> "" Then
                temp_pathindex = UBound(path) + 1     'If path array stores then is the else part.
            Else
                temp_pathindex = UBound(path)         'For first time and when the loop is successful and sends the success value, 
                'path is appended in the loop with the source 1 details. it is supposed to store only the next ports column value. it is done in this case.
            End If
            ReDim Preserve used_ip(uip_index)
            ReDim Preserve path(temp_pathindex)
            used_ip(uip_index) = connectiondev
            path(temp_pathindex) = connectiondev
            nextstep_check = l2_routechecking2(connectiondev)
            fetch_therecords_forsrc1_ip = fetch_therecords_for_otherip(connectiondev, ipad_protocol, nextstep_check, used_ip, ipaddress, k, ipaddressmask, uip_index, ipaddress_rtr)
        ElseIf connectiondev <> "UA" And connectiondev <> "" And connectiondev <> "NA" Then
            k = k - 1
            ' Drops the last path entry. A path of one element keeps its single slot, which is
            ' cleared so that path(UBound(path)) above finds it empty on the next call.
            If UBound(path) > 0 Then
                temp_pathindex = UBound(path) - 1 'This is for the my bad case in which the forward ip never exists with the earlier dev, in that case, to make the path values proper. we reduce it.
                ReDim Preserve path(temp_pathindex)
            Else
                path(0) = ""
            End If
        End If
    End Function
End Module
