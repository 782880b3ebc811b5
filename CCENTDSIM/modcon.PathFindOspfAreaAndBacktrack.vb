' Extends a path search one hop by testing every interface of a next-hop device against the
' destination, and otherwise choosing further candidate addresses. fetch_therecords_for_otherip
' reads the device's interfaces from one of three table pairs chosen by src_prot: 'r', 'e', or any
' other value for the OSPF tables with area columns. It applies routing, interface, NAT, area and
' inbound access-list tests to each interface, and calls calculatepath on the first that reaches
' the destination. Otherwise condfor_l_check2 branches on a count from condfor_l_check1 to append
' candidates, handle the zero case, try a default gateway, or back up through
' procto_elsecheckfor_l. Area fields, the in_check flags, path and ping_success are shared module
' state, and the result comes back as a "k#address" string.
Imports System.Data.OleDb
Partial Module modcon

    'these variables are for ospf areas
    '***************************
    Private Function fetch_therecords_for_otherip(ByVal nexthop_ip1 As String, ByVal nexthop_dev1 As String, ByVal l2_route As Boolean, ByVal used_ip() As String, ByVal ipaddress() As String, ByVal k As Integer, ByVal nexthop_mask1 As String, ByVal uip_index As Integer, ByVal protocol As String) As String
        ' Returns Nothing when a destination interface completes the path, and otherwise the
        ' "k#address" string from condfor_l_check2.
        Dim no1, no2 As Integer
        Dim tempstr As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim same_int_area, dest_nat_status As Boolean
        Dim nexthop_ip As String
        Dim inc_route, inc_nat As Boolean
        Dim odstrsql As String
        ' Moves the area state of the interface reached in the previous hop into the current
        ' slots; the OSPF loop below overwrites the nxt_ values row by row, so the next call
        ' starts from whichever row was read last.
        int_area_num = nxt_int_area_num
        int_area_type = nxt_int_area_type
        con_to_backbone = nxt_con_to_backbone

        'For in out bound check. We initialise a variable
        'whether to go further with configuration for the request protocol
        'if the ip in record is not an inbound check ip then we query back end to check is it is
        'inbound check ip. The backend query is perofrmed only once and the result is stored
        'inbound check ip is an ip of the form 1.1.1.1 0.0.255.255 if there are address
        'which can be summaried based on such masking then we do not select such a gateway
        'into routing table which has a requested protocol inbound access list applied....if there
        'is another gateway from which such an ip can be summaried.....
        If (nexthop_ip1 <> "UA") And (nexthop_ip1 <> "") Then
            ' The three flags are module-level, so when nexthop_ip1 is "UA" or empty they keep the
            ' values from the previous call.
            in_check = False
            in_check1 = False
            incheckforname = False
            in_check = in_out_bound_check(nexthop_ip1, "inbound_check")
            in_check1 = in_out_bound_check1(nexthop_ip1, des_ip, "inbound_check")
            incheckforname = inoutboundcheckfornamedaclist(nexthop_ip1, des_ip, "inbound_check")
        End If
        ' Doubling single quotes lets a device name containing an apostrophe sit inside the quoted
        ' SQL literal.
        Dim devname_sql As String = Replace(nexthop_dev1, "'", "''")
        If src_prot = "r" Then
            odstrsql = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = '" & devname_sql & "' "
            cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = '" & devname_sql & "' ", con)
            dr = cmd.ExecuteReader
        ElseIf src_prot = "e" Then
            odstrsql = "SELECT [" & eidevtble & "].[dev_name], [" & eiiptbl & "].[ip], [" & eiiptbl & "].[next_hopip],[" & eiiptbl & "].[next_hop_devname],[" & eiiptbl & "].[next_hop_intname],[" & eiiptbl & "].[int_status],[" & eiiptbl & "].[mask] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name] = '" & devname_sql & "' "
            cmd = New OleDbCommand("SELECT [" & eidevtble & "].[dev_name], [" & eiiptbl & "].[ip], [" & eiiptbl & "].[next_hopip],[" & eiiptbl & "].[next_hop_devname],[" & eiiptbl & "].[next_hop_intname],[" & eiiptbl & "].[int_status],[" & eiiptbl & "].[mask] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name] = '" & devname_sql & "' ", con)
            dr = cmd.ExecuteReader
            ' Only the 'e' branch reads a row here, comparing the AS number of nexthop_dev1 with
            ' that of the first returned device; in the other branches no1 and no2 both stay 0, so
            ' the no1 = no2 test always passes.
            dr.Read()
            no1 = fetchasnum(nexthop_dev1)
            no2 = fetchasnum(dr.Item(0))
        Else
            odstrsql = "SELECT [" & osdevtble & "].[dev_name], [" & osiptbl & "].[ip], [" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[mask],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = '" & devname_sql & "'  "
            cmd = New OleDbCommand("SELECT [" & osdevtble & "].[dev_name], [" & osiptbl & "].[ip], [" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[mask],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = '" & devname_sql & "'  ", con)
            dr = cmd.ExecuteReader
        End If
        ' The reader opened in the branch is closed and the same SQL is run again, so the loop
        ' below starts from the first row whatever the branch consumed.
        dr.Close()
        cmd = New OleDbCommand(odstrsql, con)
        dr = cmd.ExecuteReader()
        Dim defgateway As Boolean
        Dim vlink As Boolean
        While dr.Read()
            inc_route = False
            inc_nat = False
            If ((dr.Item(1) <> "") And (dr.Item(1) <> "UA")) Then
                nexthop_ip = dr.Item(1)
                ' inc_route is only evaluated when the requested protocol matches src_prot;
                ' otherwise it stays False and this row cannot satisfy the destination test below.
                If protocol = src_prot And (src_prot <> "") Then
                    inc_route = check_routing(protocol, nexthop_ip)
                End If
                inc_nat = interfaceup_check(nexthop_ip)
            End If
            ' Only OSPF rows carry area number, area type, backbone link and the device's
            ' virtual_link flag; for 'r' and 'e' the area values stay equal to those copied at the
            ' start, so same_int_area stays True.
            If (src_prot = "o") Then
                nxt_int_area_num = dr.Item(6)
                nxt_int_area_type = dr.Item(7)
                nxt_con_to_backbone = dr.Item(8)
                vlink = dr.Item(10)
            End If
            ' Different area numbers still count as reachable when both sides are N or S areas
            ' linked to the backbone, when the current side is N or S and the next is T with both
            ' linked to the backbone, or when either side is off the backbone but a virtual link
            ' exists.
            same_int_area = True
            If (int_area_num <> nxt_int_area_num) Then
                same_int_area = False
                If ((nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S")) And (nxt_con_to_backbone = True And con_to_backbone = True) Then
                    'This happens when PC connedted to main interface of any one of NSSA
                    same_int_area = True
                ElseIf ((int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone = True And con_to_backbone = True) Then 'this condition is satisfied when PC is in normal internal or nssa and the router in backbone has part of backbone
                    same_int_area = True
                ElseIf ((con_to_backbone = False Or nxt_con_to_backbone = False) And vlink = True) Then
                    same_int_area = True
                End If
            End If
            'addition for dest nat
            dest_nat_status = True
            ' Only devices that have destination NAT are restricted; such a device qualifies only
            ' if this interface's address and mask put des_ip in the same subnet, and an
            ' unassigned address fails.
            If check_dest_nat(CStr(dr.Item("dev_name"))) = True Then
                dest_nat_status = False
                If ((dr.Item("ip") <> "UA") And (dr.Item("ip") <> "")) Then
                    dest_nat_status = same_subnet_check(dr.Item("ip"), dr.Item("Mask"), des_ip, dr.Item("dev_name"))
                End If
            End If
            ' Reaching the destination on an interface whose name contains LOOPBACK ends the
            ' search at once, skipping every routing, NAT and area test.
            If (dr.Item(1) = des_ip) Then
                tempstr = functoret_destipintname(des_ip)
                If InStr(UCase(tempstr), "LOOPBACK") > 0 Then
                    dr.Close()
                    calculatepath()
                    Exit Function
                End If
            End If
            ' The first group accepts an exact destination match with no NAT on either side, a
            ' passing destination-NAT subnet, or an exact match with out_glob_des, and also needs
            ' routing, interface and L2 checks. The second group needs a same-area pass when the
            ' address differs from nexthop_ip1 (equal area numbers when it is the same), passing
            ' inbound checks unless nexthop_ip1 is des_ip, and equal AS numbers.
            If (((((dr.Item(1) = des_ip) And (dest_nat = False) And (src_nat = False)) Or ((dest_nat = True) And dest_nat_status) Or ((dr.Item(1) = des_ip) And out_glob_des = True)) And inc_route = True And inc_nat = True And l2_route = True) And _
              ((((nexthop_ip1 <> dr.Item(1)) And same_int_area = True) Or ((nexthop_ip1 = dr.Item(1)) And (nxt_int_area_num = int_area_num))) And (in_check = True Or nexthop_ip1 = des_ip) And (in_check1 = True Or nexthop_ip1 = des_ip) And (incheckforname = True Or nexthop_ip1 = des_ip) And no1 = no2)) Then
                dr.Close()
                calculatepath()
                Exit Function
            End If
        End While
        dr.Close()
        ' Reached only when no interface completed the path; x chooses the branch taken in
        ' condfor_l_check2.
        Dim x As Integer = condfor_l_check1(odstrsql, nexthop_ip1, used_ip, protocol)
        defgateway = condtocheck_defaultgateway(used_ip, nexthop_dev1, current_dev)
        Dim temp5 As String = condfor_l_check2(x, odstrsql, ipaddress, nexthop_ip1, used_ip, k, nexthop_dev1, nexthop_mask1, defgateway, uip_index, protocol)
        fetch_therecords_for_otherip = temp5
    End Function
    ''' <summary>
    ''' The sign of l chooses the branch: positive adds candidates, zero hands off to
    ''' condfor_l_check_forliszero, negative tries a default gateway or backs up one candidate.
    ''' </summary>
    Private Function condfor_l_check2(ByVal l As Integer, ByVal strsql As String, ByVal ipaddress() As String, ByVal nexthop_ip1 As String, ByVal used_ip() As String, ByVal k As Integer, ByVal nexthop_dev1 As String, ByVal nexthop_mask1 As String, ByVal def_gate As Boolean, ByVal uip_index As Integer, ByVal protocol As String) As String
        Dim ipaddress_ub, nou As Integer
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim tempbool1 As Boolean
        Dim same_int_area As Boolean
        Dim a As String
        Dim nexthop_ip As String
        Dim vlink As Boolean
        If l > 0 Then
            cmd = New OleDbCommand(strsql, con)
            dr = cmd.ExecuteReader()
            ' Grows the candidate array by l slots past its old end and writes new entries from
            ' there: with UBound 3 and l = 2, slots 4 and 5 are added and filling starts at 4.
            ipaddress_ub = l + UBound(ipaddress)
            nou = UBound(ipaddress) + 1
            ReDim Preserve ipaddress(ipaddress_ub)
            While dr.Read()
                Dim inc_route, inc_nat As Boolean
                inc_route = False
                inc_nat = False
                If ((dr.Item(1) <> "") And (dr.Item(1) <> "UA")) Then
                    nexthop_ip = dr.Item(1)
                    If protocol = src_prot And (src_prot <> "") Then
                        inc_route = check_routing(protocol, nexthop_ip)
                    End If
                    inc_nat = interfaceup_check(nexthop_ip)
                End If
                If (src_prot = "o") Then
                    nxt_int_area_num = dr.Item(6)
                    nxt_int_area_type = dr.Item(7)
                    nxt_con_to_backbone = dr.Item(8)
                    vlink = dr.Item(10)
                End If
                ' Same area rule as in fetch_therecords_for_otherip, using the area values of this
                ' row against the current ones.
                same_int_area = True
                If (int_area_num <> nxt_int_area_num) Then
                    same_int_area = False
                    If ((nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S")) And (nxt_con_to_backbone = True And con_to_backbone = True) Then
                        'This part is for shortest path first routing protocol of OSPF
                        same_int_area = True
                    ElseIf ((int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone = True And con_to_backbone = True) Then
                        'This part is for shortest path first routing protocol of OSPF
                        same_int_area = True
                    ElseIf ((con_to_backbone = False Or nxt_con_to_backbone = False) And vlink = True) Then
                        same_int_area = True
                    End If
                End If
                ' A candidate must be a real address ("UA", empty and, ignoring case, "Unassigned"
                ' are skipped), must differ from the previous next hop, ip_current and ip_prev,
                ' and must pass routing, interface, area and all three inbound checks.
                If (((dr.Item(1) <> nexthop_ip1) And ((dr.Item(1) <> "UA") And (dr.Item(1) <> "")) _
                    And ((StrComp(dr.Item(1), "Unassigned", CompareMethod.Text) <> 0)) And (dr.Item(1) <> ip_current) And (dr.Item(1) <> ip_prev) And (inc_route = True And inc_nat = True) And (same_int_area = True) And (in_check = True) And (in_check1 = True) And (incheckforname = True))) Then
                    tempbool1 = False
                    ' Addresses already in used_ip are not added again, so a loop through the same
                    ' interface cannot be revisited.
                    For i As Integer = 0 To UBound(used_ip)
                        If dr.Item(1) = used_ip(i) Then
                            tempbool1 = True
                            Exit For
                        End If
                    Next
                    If tempbool1 = False Then
                        ipaddress(nou) = dr.Item(1)
                        nou = nou + 1
                    End If
                End If
            End While
            dr.Close()
            ' k points at the last entry written; if nothing was added it is the old last index,
            ' e.g. 3 in the example above.
            k = nou - 1
        ElseIf l = 0 Then
            ' ipaddress and k are left unchanged here, so the result string repeats the current
            ' entry.
            condfor_l_check_forliszero(nexthop_ip1, nexthop_mask1, nexthop_dev1)
        Else
            If def_gate Then
                ping_success = False
                def_called_from = "all_int_down"
                default_gateway1(ipaddress, current_dev_int, defgateip_add, uip_index, used_ip, path, def_dev, nexthop_dev1, k)
                ' A successful default-gateway route ends the function without a result, so the
                ' caller gets Nothing.
                If ping_success = True Then
                    Exit Function
                End If
            Else
                a = ipaddress(k)
                ' k is passed ByRef, so the backtracked index returned by procto_elsecheckfor_l is
                ' what the result string uses.
                procto_elsecheckfor_l(ipaddress, k, used_ip, nexthop_dev1, uip_index)
            End If
        End If
        Dim tempstr As String = CStr(k) + "#" + ipaddress(k)
        condfor_l_check2 = tempstr
    End Function
    ''' <summary>
    ''' Backs up the search by one candidate: it finds the device owning ipaddress(k), the first
    ''' later candidate on another device, and the device of the entry before k, then trims path and
    ''' may try a default gateway if the device changes.
    ''' </summary>
    Private Sub procto_elsecheckfor_l(ByVal ipaddress() As String, ByRef k As Integer, ByVal used_ip() As String, ByVal nexthop_dev1 As String, ByVal uip_index As Integer)
        Dim tempstr As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim tempbool As Boolean
        Dim strdevno, nodevno1, nodevno As String

        nodevno1 = ""
        strdevno = ""
        nodevno = ""
        Dim iip As String
        ' All three device lookups in this routine use the rdevtble and riptbl pair regardless of
        ' src_prot; an address with no row leaves its device name empty.
        iip = ipaddress(k)
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = '" & (CStr(iip)) + "'", con)
        dr = cmd.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            strdevno = dr.Item(0)
        End If
        dr.Close()
        ' The scan begins at k itself, whose device always equals strdevno when found, so only a
        ' later entry on another device sets nodevno. Example: candidates A1 on R1, B1 and B2 on
        ' R2, C1 on R3 with k = 1 gives strdevno R2 and nodevno R3.
        For kcount As Integer = k To UBound(ipaddress)
            tempstr = ipaddress(kcount)
            cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = '" & (CStr(tempstr)) + "'", con)
            dr = cmd.ExecuteReader()
            If dr.HasRows Then
                dr.Read()
                If strdevno <> dr.Item(0) Then
                    nodevno = dr.Item(0)
                    dr.Close()
                    Exit For
                End If
            End If
            dr.Close()
        Next
        ' Steps back one candidate; in the example k becomes 0 and A1 is now the current entry.
        k = k - 1
        ' path is cut to the entries before the one equal to iip; if that is the first entry, path
        ' keeps one empty slot.
        For j As Integer = 0 To UBound(path)
            If CStr(path(j)) = iip Then
                If j > 0 Then
                    ReDim Preserve path(j - 1)
                Else
                    ReDim path(0)
                End If
                Exit For
            End If
        Next
        ' Looks up the device of the entry before the backed-up one: R1 in the example, which
        ' differs from R2 and so leads to the default-gateway check.
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = '" & (CStr(ipaddress(k))) + "'", con)
        dr = cmd.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            nodevno1 = dr.Item(0)
        End If
        dr.Close()
        ' When both addresses lie on one device no gateway is tried, and the caller continues with
        ' the reduced k.
        If strdevno <> nodevno1 Then
            tempbool = condtocheck_defaultgateway1(used_ip, strdevno, nodevno1, nodevno, nexthop_dev1)
            If tempbool Then
                tempbool = True
                ping_success = False
                def_called_from = "device_changed"
                ' def_called_from tells default_gateway1 this call comes from a device change
                ' rather than from all interfaces being down.
                default_gateway1(ipaddress, current_dev_int, defgateip_add, uip_index, used_ip, path, def_dev, nexthop_dev1, k)
                If ping_success = True Then
                    Exit Sub
                End If
            End If
        End If
    End Sub
End Module
