Imports System.Data.OleDb

Partial Module modcon
#Region "Variable declaration"
#End Region
    Private des_ip As String
    Private rout_tabl As String
    Private in_check As Boolean
    Private nxt_int_area_num As Integer
    '''''''''''''''''''''''''''''''''''''''''Path Finding Logic Code to select next ip''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub path_find()
        Dim temp_dev As String, j As Integer, d As Integer,
            kl As Integer, break_ind As Boolean,
            flag_ind As Boolean, ind As Integer
        j = 0
        ReDim path(0 To 0)
        Dim used_ip(0 To 0) As String
        ReDim current_dev_int(0 To 0)
        temp_dev = funct_toret_sourceprot()
        current_dev_int = functoret_curdevinterfacedet()
        Dim arr_ip() As String
        If nat_status_check(src_dev) = True Then
            arr_ip = get_natmapped_ip(src_dev)
        Else
            '''''''''''''''''''''''''''''''''''''''''fetches all the interfaces of the device''''''''''''''''''''''''''''''''''''''''''''
            d = fetch_srcinterfacesdet(temp_dev)
            If d < 1 Then
                Exit Sub
            End If
            '''''''''''''''''''''''''''''''''''''''''''''''''retrieves ip address of the device''''''''''''''''''''''''''''''''''
            arr_ip = fetch_sourceipaddresses(d, temp_dev)
        End If
        j = 0
        ' Each source address is tried in order. The first one whose walk reaches the destination
        ' calls calculatepath and ends the search.
        For ind = 0 To UBound(arr_ip)
            ip_current = arr_ip(ind)
            ' In device-used mode the candidate address is also recorded as source_ip, and the
            ' inbound ACL checks below are skipped, so all three flags stay True.
            If dev_used_ind = 1 Then
                source_ip = arr_ip(ind)
            End If
            '''''''''''''''''sets the inbound_checks as true'''''''''''''''''''''''''''''''''''''''''''''''''''
            in_check = True : in_check1 = True : incheckforname = True
            '''''''''''checks for individual and grouped acls with the remaing conditions such as rule checking and protocol'''''''''''''
            If dev_used_ind <> 1 Then
                In_check = False : in_check1 = False
                in_check = in_out_bound_check(ip_current, "inbound_check")
                in_check1 = in_out_bound_check1(ip_current, des_ip, "inbound_check")
                incheckforname = inoutboundcheckfornamedaclist(ip_current, des_ip, "inbound_check")
            End If
            ' The routing protocol is resolved only once, from the first address tried. Later
            ' addresses reuse src_prot.
            If src_prot = "" Then
                'Determines the Routing portocol
                checkfor_srcprotocol(ip_current)
            End If
            kl = 0
            break_ind = False
            ' j stays 0 throughout this loop, so used_ip holds a single slot that is overwritten
            ' by each address that passes the gate below.
            ReDim Preserve used_ip(0 To j)
            ReDim Preserve path(0 To kl)
            'Used to check whether the checked ip is already used or not
            For d = 0 To UBound(used_ip)
                If ip_current = used_ip(d) Then
                    break_ind = True
                    Exit For
                End If
            Next
            'Routing Check for L2 devices
            temp_dev = l2_routechecking(ip_current, deviceused)
            'tmp_arr is used to get eiasnumber if the ip_current is enhanced igrp devce
            Dim tmp_arr() As String
            ' l2_routechecking must return "flag#number". The first part converts implicitly to
            ' Boolean and the second to the EIGRP AS number; without a "#", tmp_arr(1) throws.
            tmp_arr = Split(temp_dev, "#")
            flag_ind = tmp_arr(0)
            d = tmp_arr(1)
            If break_ind = False And flag_ind = True And in_check = True Then
                used_ip(j) = ip_current
                path(kl) = ip_current
                ' This returns True only when the destination is reached, and only then is the
                ' recorded path handed to calculatepath.
                If fetch_therecords_forsrcip(ip_current, d, j, kl, used_ip) = True Then
                    calculatepath()
                    Exit Sub
                End If
            End If
        Next
    End Sub

    ''''''''''''''''''''''''''''''''''''''''Coleccts routing info based on the source ip coming from different ACL'S'''''''''''''''''''''''''''''''''
    Private Function fetch_therecords_forsrcip(ByVal srcint_ip As String, ByVal eiasnum As Integer, ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByVal used_ip() As String) As Boolean
        ' Resolves the hop after srcint_ip and returns True only when that hop is the destination.
        ' Otherwise it continues through fetch_otherips or condfor_l and returns the default
        ' False.
        Dim rs As OleDbDataReader, query As OleDbCommand,
            temp_ndev As Integer, route_subnetcheck As Boolean,
            flag_ind As Boolean, sub_detbeforepc1 As Boolean, intup As Boolean, same_subnet_flag As Boolean,
            ip_freqconn As Boolean, temp_dev, temp_prot As String
        temp_dev = ""
        Dim temp_nhip As String, route_str As String, temp_asnum As Integer
        temp_prot = funct_toret_sourceprot1()
        'The below code retrievs nextip && outgoing interface of the device based on the source ip'''''''''''''''
        If dev_used_ind = 1 Or dev_used_ind = 3 Then
            ' For a router, and for a PC whose sources are its gateway's addresses, the next hop is
            ' the stored next_hopip of the source row. Otherwise (below) the source address itself
            ' becomes the starting hop, with its own mask.
            query = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[next_hopmask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? ", con)
            query.Parameters.AddWithValue("@ip", If(srcint_ip, ""))
            rs = query.ExecuteReader
            If rs.HasRows Then
                rs.Read()
                temp_dev = rs.Item(3)
                nexthop_ip = rs.Item(2)
                nexthop_mask = rs.Item(6)
                current_dev = rs.Item(0)
                next_hop_devid = fetch_deviceid(temp_dev) 'Gives to_ret=1 if the next_hop dev is cisco and if to_ret=2 if the next_hop dev is a capture dev.
                If nexthop_ip = "NA" Or nexthop_ip = "UA" Then
                    If next_hop_devid = 2 Then
                        nexthop_ip = functo_ret_switchipaddress(temp_dev)
                        nexthop_mask = functo_ret_switchmaskaddress(temp_dev)
                    End If
                End If
                ' The inbound flags are recomputed against the next hop, which replaces the values
                ' path_find set for the source address.
                in_check = False : in_check1 = False : incheckforname = False
                in_check = in_out_bound_check(nexthop_ip, "inbound_check")
                in_check1 = in_out_bound_check1(nexthop_ip, des_ip, "inbound_check")
                incheckforname = inoutboundcheckfornamedaclist(nexthop_ip, des_ip, "inbound_check")

            End If
            rs.Close()
        ElseIf dev_used_ind <> 1 Then
            query = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? ", con)
            query.Parameters.AddWithValue("@ip", If(srcint_ip, ""))
            rs = query.ExecuteReader
            If rs.HasRows Then
                rs.Read()
                temp_dev = rs.Item(0)
                nexthop_ip = srcint_ip
                nexthop_mask = rs.Item(1)
                current_dev = rs.Item(0)
            End If
            rs.Close()
        End If
        ''''''''''''''''''''''''''checking for sub_detbeforepc1 to select the next ip''''''''''''''''''''''''''
        sub_detbeforepc1 = False
        '''''''''''''checking whether next_hop ip is upnumber , whether nexthop ips subnet is not matching with source ips subnet,
        '''''''''''''''checks the protocol of the next device with the source ip,whether the next is is an assigned ip['''''''''''
        If nexthop_ip <> "UA" And nexthop_ip <> "" And nexthop_ip <> "NA" Then
            ' The protocol returned by funct_toret_sourceprot1 is discarded here. The next-hop
            ' protocol is looked up only for "r", "o" or "e" and otherwise stays "".
            temp_prot = ""
            If src_prot = "r" Or src_prot = "o" Or src_prot = "e" Then
                'Retrieves the protocol of the next_hop device
                query = New OleDbCommand("SELECT nw_protocol from " & rout_tabl & " where ip = ? ", con)
                query.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
                rs = query.ExecuteReader
                If rs.HasRows Then
                    rs.Read()
                    temp_prot = rs.Item(0)
                End If
                rs.Close()
            End If
            temp_nhip = nexthop_ip
            sub_detbeforepc1 = interfaceup_check(temp_nhip)
            ' The subnet check passes by default and is actually run only in device-used mode. For
            ' a "UA", "NA" or empty next hop it is never set and stays False.
            route_subnetcheck = True
            If dev_used_ind = 1 Then
                route_subnetcheck = False
                If next_hop_devid <> 2 Then
                    route_subnetcheck = route_subnetcal(temp_nhip)
                ElseIf next_hop_devid = 2 Then
                    route_subnetcheck = route_subnetcall1(temp_nhip, srcint_ip)
                End If
            End If
        End If
        'The below code checks the source ip with next_hop_ip to verify both belibng to same subnet or not
        intup = False
        ' A next hop that is one of the current device's own interfaces counts only in device-used
        ' mode, and it blocks the step below.
        For ind = 0 To UBound(current_dev_int)
            If nexthop_ip = current_dev_int(ind) And dev_used_ind = 1 Then
                intup = True
                Exit For
            End If
        Next
        same_subnet_flag = False
        For ind = 0 To UBound(source_dev_int)
            If nexthop_ip = source_dev_int(ind) And dev_used_ind = 1 Then
                same_subnet_flag = True
                Exit For
            End If
        Next
        flag_ind = True
        route_str = l2_routechecking(srcint_ip, temp_dev)
        Dim tmp_arr() As String
        tmp_arr = Split(route_str, "#")
        flag_ind = tmp_arr(0)
        temp_asnum = tmp_arr(1)
        ' Every condition must hold. The step must not go back to the current or previous address,
        ' the OSPF area numbers must match (module state left by the last condfor_l pass), and the
        ' EIGRP AS numbers must be equal.
        If nexthop_ip <> "UA" And nexthop_ip <> "" And nexthop_ip <> "NA" And nexthop_ip <> ip_current And nexthop_ip <> ip_prev And intup = False And same_subnet_flag = False And route_subnetcheck = True And sub_detbeforepc1 = True And flag_ind = True And int_area_num = nxt_int_area_num And eiasnum = temp_asnum Then
            uip_index += 1
            uip_index1 += 1 : uip_index1 = uip_index1
            ' used_ip is a ByVal parameter, so ReDim Preserve rebinds only this local reference
            ' and the caller never sees the added entry. path is module-level, so its growth is
            ' shared.
            ReDim Preserve used_ip(0 To uip_index)
            ReDim Preserve path(0 To uip_index1)
            used_ip(uip_index) = nexthop_ip
            path(uip_index1) = nexthop_ip
            same_subnet_flag = True
            '''''''''''code to check whether nexthop device is having dest nat enabled or not''''''''''''
            If check_dest_nat(temp_dev) = True Then
                same_subnet_flag = False
                If nexthop_ip <> "UA" And nexthop_ip <> "" Then
                    same_subnet_flag = same_subnet_check(nexthop_ip, nexthop_mask, des_ip, temp_dev)
                End If
            End If
            'checks where the neaxthop ip is matching the destination ip and also validating with the inbound_outbound checks
            If nexthop_ip = des_ip And dest_nat <> True And src_nat <> True And in_check = True And in_check1 = True And incheckforname = True Or (dest_nat = True And same_subnet_flag = True And in_check = True And in_check1 = True And incheckforname = True) Or nexthop_ip = des_ip And out_glob_des = True And in_check = True And in_check1 = True And incheckforname = True Then
                fetch_therecords_forsrcip = True
                Exit Function
                '''''''''''Fetches other ips of the device and checks whether next_hop ip is matching anyother record of the device. Then the process is to fetch the records based on that ip and perform the loop''''''''''''''
            ElseIf fetch_otherips(temp_dev, int_area_num, int_area_type, con_to_backbone, temp_asnum, in_check, in_check1, incheckforname, temp_prot) Then
                'reset the values if the loop escapes from the condition part i.e.,fetch_otherips into the below part
                int_area_num = nxt_int_area_num : int_area_type = nxt_int_area_type : con_to_backbone = nxt_con_to_backbone
                'Goes to beloe routine to fetch different ip if call is failed to get the records from the device
            Else
                ' As a fallback, the device's other interfaces are counted and the default-gateway
                ' and static-route conditions are evaluated before condfor_l picks the way on.
                temp_ndev = function_toreturn_levels(temp_prot, temp_asnum, temp_dev)
                ip_freqconn = condtocheck_defaultgateway(used_ip, temp_dev, current_dev)
                Dim staticrouting_flag As Boolean
                staticrouting_flag = condtocheck_staticrouting(temp_dev, current_dev_int, current_dev, used_ip)
                condfor_l(temp_ndev, temp_prot, temp_asnum, ip_freqconn, staticrouting_flag, temp_dev, uip_index, uip_index1, used_ip)
            End If
        End If
        Exit Function
    End Function
    '''''''''''''''''''''''''''''''''''''''''''''''Parent routine to fectch the records''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub condfor_l(ByVal l As Integer, ByVal protocol As String, ByVal nxtdevasnum As String, ByVal def_gate As Boolean, ByVal strout_def As Boolean, ByVal nexthop_dev As String, ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByVal used_ip() As String)

        ' Collects candidate outgoing addresses of nexthop_dev when l > 0. Otherwise it tries the
        ' default gateway, then the static route, and failing both it resets path. Candidates are
        ' then walked from the last one to the first.
        Dim acces_str1 As String, temp_ndev As Integer,
            j As Integer, temp_int_Ind As Integer,
            indx As Integer, break_ind As Boolean, rs As OleDbDataReader,
            ck_interface As Boolean, eigrp_int_state As Boolean,
            int_up_crit As Boolean, temp_ip As String, virtual_link_status As Boolean,
            query As OleDbCommand, temp_str As String, temp_arr() As String, rs1 As OleDbDataReader
        temp_int_Ind = 0
        Dim temp_dest_dev() As String
        '' declaring the nth level of ip_address holders.so that all the ip_address will be stored in temp
        break_ind = False
        ReDim temp_dest_dev(0 To 0)
        ''''''''''''''''''''''''''''''''''''''''''''fetching the records of nh_ip''''''''''''''''''''''''''''''''''''''''''
        If l > 0 Then
            If src_prot = "r" Then
                query = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[ip] <> ? ", con)
                acces_str1 = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[ip] <> ? "
                query.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
                query.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
                rs = query.ExecuteReader
            ElseIf src_prot = "e" Then
                query = New OleDbCommand("SELECT [" & eidevtble & "].[dev_name], [" & eiiptbl & "].[ip], [" & eiiptbl & "].[next_hopip],[" & eiiptbl & "].[next_hop_devname],[" & eiiptbl & "].[next_hop_intname],[" & eiiptbl & "].[int_status],[" & eiiptbl & "].[mask] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name] = ? and [" & eiiptbl & "].[ip] <> ? ", con)
                acces_str1 = "SELECT [" & eidevtble & "].[dev_name], [" & eiiptbl & "].[ip], [" & eiiptbl & "].[next_hopip],[" & eiiptbl & "].[next_hop_devname],[" & eiiptbl & "].[next_hop_intname],[" & eiiptbl & "].[int_status],[" & eiiptbl & "].[mask] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name] = ? and [" & eiiptbl & "].[ip] <> ? "
                query.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
                query.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
                rs = query.ExecuteReader
                'Retrieves eigrp as.no of the protocol
                If rs.HasRows Then
                    rs.Read()
                    'Returns eiasnum of the protocol
                    temp_ndev = fetchasnum(rs.Item(0))
                End If
                rs.Close()
            Else
                query = New OleDbCommand("SELECT [" & osdevtble & "].[dev_name], [" & osiptbl & "].[ip], [" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[mask],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[ip] <> ? ", con)
                acces_str1 = "SELECT [" & osdevtble & "].[dev_name], [" & osiptbl & "].[ip], [" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[mask],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[ip] <> ? "
                query.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
                query.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
                rs = query.ExecuteReader
            End If
            rs.Close()
            ' The array is sized to l slots, so l must be at least the number of rows that pass
            ' the filter below; one more would overrun the index.
            ReDim Preserve temp_dest_dev(0 To l - 1)
            temp_int_Ind = 0
            ' The parameters are added in the same order as the ? markers, because OleDb binds by
            ' position and ignores the names.
            query = New OleDbCommand(acces_str1, con)
            query.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
            query.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
            rs1 = query.ExecuteReader
            ''''''''''''based on the ip address fetched in the previous call,access the records of the ip address'''''''''''
            While rs1.Read ''''read the next ip record and if matched with the one we stored above,we are pushing the required ip to current ''
                ck_interface = False : eigrp_int_state = False
                If rs1.Item(1) <> "" And rs1.Item(1) <> "UA" Then
                    temp_ip = rs1.Item(1)
                    If protocol = src_prot And src_prot <> "" Then
                        ck_interface = check_routing(protocol, temp_ip)
                    End If
                    eigrp_int_state = interfaceup_check(temp_ip)
                End If
                ' Area fields are read only for OSPF. For other protocols the nxt_ values keep
                ' whatever the previous pass left.
                If src_prot = "o" Then
                    nxt_int_area_num = rs1.Item(6)
                    nxt_int_area_type = rs1.Item(7)
                    nxt_con_to_backbone = rs1.Item(8)
                    virtual_link_status = rs1.Item(10)
                End If
                int_up_crit = True
                ' Different OSPF areas are allowed in three cases: both sides are "N" or "S" and
                ' both connect to the backbone; an "N" or "S" side meets a "T" side with both
                ' connected; or either side lacks a backbone connection but the device has a
                ' virtual link.
                If int_area_num <> nxt_int_area_num Then
                    int_up_crit = False
                    If (nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone = True And con_to_backbone = True Then
                        int_up_crit = True
                    ElseIf (int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone = True And con_to_backbone = True Then
                        int_up_crit = True
                    ElseIf (con_to_backbone = False Or nxt_con_to_backbone = False) And virtual_link_status = True Then
                        int_up_crit = True
                    End If
                End If
                ' StrComp with CompareMethod.Text makes the "Unassigned" test case-insensitive.
                If rs1.Item(1) <> nexthop_ip And (rs1.Item(1) <> "UA" And rs1.Item(1) <> "") And Not StrComp(rs1.Item(1), "Unassigned", CompareMethod.Text) = 0 And rs1.Item(1) <> ip_current And rs1.Item(1) <> ip_prev And ck_interface = True And eigrp_int_state = True And int_up_crit = True And in_check = True And in_check1 = True And incheckforname = True And temp_ndev = CDbl(nxtdevasnum) Then
                    temp_dest_dev(temp_int_Ind) = rs1.Item(1)
                    temp_int_Ind = temp_int_Ind + 1
                End If
            End While
            ' indx is the last filled slot, or -1 when no row passed. With -1 the walk below does
            ' not run.
            indx = temp_int_Ind - 1
            rs1.Close()
        ElseIf def_gate = True Then
            'sets ping value as false
            ping_success = False
            'Goes to default gateway check in case of frequently connecting devices
            default_gateway(temp_dest_dev, current_dev_int, defgateip_add, uip_index, uip_index1, used_ip, path, def_dev, nexthop_dev, indx)
            'If the condition of default gateway fails then goes to top of the same function and tries to fetch diferent routing information of the device
            If ping_success = False Then
                GoTo fg
            Else
                Exit Sub
            End If
        ElseIf strout_def = True Then
            'sets ping value as false
            ping_success = False
            'Goes to default gateway check in case of static reoute commands
            default_gateway(temp_dest_dev, current_dev_int, stnxthopip, uip_index, uip_index1, used_ip, path, sta_dev, nexthop_dev, indx)
            'If the condition of default gateway fails then goes to top of the same function and tries to fetch diferent routing information of the device
            If ping_success = False Then
                GoTo fg
            Else
                Exit Sub
            End If
        Else
            'Exit from the loop here by giving temp_int_index=-1 and reinititalise and show mssg to the user
            indx = -1
            ReDim path(0 To 0) : uip_index1 = 0
            GoTo fg
        End If
        '''''''''''''While loop is running only if there are no destination ips are fetched based on the destination''''''''''''
fg:
        ' Candidates are consumed from the highest index down.
        While indx >= 0
            temp_str = temp_dest_dev(indx)
            out_check = False : out_check1 = False : outcheckforname = False
            out_check = in_out_bound_check(temp_str, "outbound_check")
            out_check1 = in_out_bound_check1(temp_str, des_ip, "outbound_check")
            outcheckforname = inoutboundcheckfornamedaclist(temp_str, des_ip, "outbound_check")
            ck_interface = l2_routechecking1(temp_str)
            'checks whether the index value is greater than or equal to 0
            While indx >= 0
                temp_str = temp_dest_dev(indx)
                ck_interface = l2_routechecking1(temp_str)
                'checks whether the next ip is already used or not
                For i = 0 To UBound(used_ip)
                    If temp_str = used_ip(i) Then
                        break_ind = True
                        Exit For
                    End If
                Next
                'if the next ip is already used in the path it willlook for anyother ip of the device
                If break_ind = True Then
                    break_ind = False
                    ' When an address repeats, path is cut back to just before its earlier
                    ' occurrence, which drops the loop.
                    For i = 0 To UBound(path)
                        If path(i) = temp_str Then
                            ReDim Preserve path(0 To i - 1)
                            Exit For
                        End If
                    Next
                    indx = indx - 1
                Else
                    uip_index = uip_index + 1
                    ' When path ends in an empty slot, that slot is reused instead of leaving a
                    ' gap. For example, a path of length 3 with path(2) = "" gives j = 2;
                    ' otherwise j = 3.
                    If path(path.Length - 1) <> "" Then
                        j = path.Length
                    Else
                        j = path.Length - 1
                    End If

                    ReDim Preserve used_ip(0 To uip_index)
                    ReDim Preserve path(0 To j)
                    used_ip(uip_index) = temp_str
                    path(j) = temp_str
                    ' When ck_interface is False, the address is recorded anyway. The next pass
                    ' then finds it in used_ip, trims path and steps back to the previous
                    ' candidate.
                    If ck_interface = True Then
                        Exit While
                    End If
                End If
            End While
            If indx >= 0 Then
                'fetch_therecord_forsrcip1 within this routine find the next ip immediately after detecting an ip address from the device
                temp_str = fetch_therecords_forsrc1_ip(temp_str, temp_ndev, used_ip, uip_index, indx, temp_dest_dev)
                If temp_str <> "" Then
                    temp_arr = Split(temp_str, "#")
                    indx = temp_arr(0)
                    ReDim Preserve temp_dest_dev(0 To indx)
                    temp_dest_dev(indx) = temp_arr(1)
                End If
            End If
        End While
        ' When more than one candidate remains, the rest are handed to condfor_kgreaterthanzero.
        If indx > 0 Then
            condfor_kgreaterthanzero(temp_dest_dev, indx, used_ip, nexthop_dev, uip_index)
        End If
        ReDim temp_dest_dev(0 To 0)
        uip_index = uip_index + 1
    End Sub
End Module
