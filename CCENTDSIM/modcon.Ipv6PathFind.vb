' Searches an IPv6 network model for a route from a source interface to the address des_ip, and
' calls calculatepath when one is reached; the model is the device table named by rdevtble plus
' the interface table IPV_Info. condfor_pathfindforipv6_when_liszero gathers the first candidate
' addresses and passes them to condfor_pathfindforipv6_when_kgreaterthanzero, which pops
' candidates from the top of that array. Each new candidate is tested by
' condforpathfind_for_nexthopip, which has fetch_otheripsfor_nexthopdev1 push the next device's
' addresses onto the same array. used_ip records visited addresses, and the module-level path
' array holds the current hop list, grown on each accepted hop and cut back at dead ends. The
' source interface's protocol code ("r", "e" or "o") picks whether rip_cond_check,
' eigrp_cond_check or ospf_cond_check gates a hop, and all queries run on the shared connection
' con.
Imports System.Data.OleDb
Imports System.IO
Imports System.Management
Partial Module modcon

    ''' <summary>
    ''' Reads every interface row of nexthop_dev. As soon as one holds des_ip while routemode is
    ''' "enable" and the source side passes its check, it calls calculatepath and returns True;
    ''' otherwise it returns False. Rows that are empty, "UA" or equal to nexthop_ip are skipped.
    ''' The source check passes if the protocol check chosen by strSrcIFaceProt succeeds, or failing
    ''' that, if fetch_source_protocol_foripv6 reports "sr" for srcint_ip.
    ''' </summary>
    Private Function find_otherips(ByVal nexthop_dev As String, ByVal routemode As String, ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByVal used_ip() As String, ByVal src_ipaddress() As String, ByVal strSrcIFaceProt As String, ByVal srcint_ip As String) As Boolean
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim othr_ip As String
        Dim srcint_name As String
        Dim src_prot As String
        Dim int_name1, strsql As String
        Dim found_path1 As Boolean
        Dim checkforipv6 As Boolean = False
        Dim same_subnet As Boolean
        Dim eigrp As Boolean
        Dim rip As Boolean
        Dim ospf As Boolean

        ' Both lookups are done once before the loop because srcint_ip does not change per row.
        ' Each returns an empty string when no IPV_Info row has that address.
        srcint_name = fetch_interfacenamefor_ipadd(srcint_ip)
        src_prot = fetch_source_protocol_foripv6(srcint_ip)

        ' Each row is one interface of the next-hop device: column 1 is its full address and
        ' column 2 its interface name.
        cmd = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], IPV_Info.ip_fulladd,IPV_Info.int_name,IPV_Info.subnet_mask FROM " + rdevtble + " INNER JOIN IPV_Info  ON [" + rdevtble + "].[dev_no]=IPV_Info.ref where [" + rdevtble + "].[dev_name] = ?", con)
        cmd.Parameters.AddWithValue("?", If(nexthop_dev, ""))
        dr = cmd.ExecuteReader()
        strsql = "SELECT [" + rdevtble + "].[dev_name], IPV_Info.ip_fulladd,IPV_Info.int_name,IPV_Info.subnet_mask FROM " + rdevtble + " INNER JOIN IPV_Info  ON [" + rdevtble + "].[dev_no]=IPV_Info.ref where [" + rdevtble + "].[dev_name] = ?"
        Do While dr.Read()
            If dr(1) <> "" And dr(1) <> "UA" And dr(1) <> nexthop_ip Then
                othr_ip = dr(1)
                int_name1 = dr(2)
                same_subnet = False
                rip = False
                eigrp = False
                ospf = False
                checkforipv6 = False
                ' Only one protocol check runs. Any other strSrcIFaceProt value leaves all three
                ' flags False, so the row can then pass only through the static-route fallback.
                If strSrcIFaceProt = "r" Then
                    rip = rip_cond_check(srcint_ip, nexthop_ip, srcint_name, int_name1)
                ElseIf strSrcIFaceProt = "e" Then
                    eigrp = eigrp_cond_check(srcint_ip, nexthop_ip, srcint_name, int_name1)
                ElseIf strSrcIFaceProt = "o" Then
                    ospf = ospf_cond_check(srcint_ip, nexthop_ip, srcint_name, int_name1)
                End If
                ' checkforipv6 is cleared for each row, so it holds only this interface's checks.
                If rip Or eigrp Or ospf Then
                    checkforipv6 = True
                Else
                    If src_prot <> "" Then
                        If src_prot = "sr" Then
                            checkforipv6 = True
                        End If
                    End If
                End If
                If dr(1) = des_ip And routemode = "enable" And checkforipv6 Then
                    calculatepath()
                    found_path1 = True
                    Return found_path1
                End If
            End If
        Loop
        dr.Close()
        Return found_path1
    End Function

    ''' <summary>
    ''' Returns the nw_protocol of the first IPV_Info row for the address, or "" if there is none. A
    ''' value of "d" is replaced: it becomes "sr" when the owning device (ref) has any row in
    ''' ipv6_static_route, else "". For example, a "d" interface on device 4 with one static route
    ''' row for refdev 4 gives "sr".
    ''' </summary>
    Private Function fetch_source_protocol_foripv6(ByVal strtmpip As String) As String
        Dim cmdtmp As OleDbCommand
        Dim drtmp As OleDbDataReader
        Dim routfuncip As String = ""
        Dim refno As Integer

        cmdtmp = New OleDbCommand("select nw_protocol,ref from IPV_Info where ip_fulladd=?", con)
        cmdtmp.Parameters.AddWithValue("?", If(strtmpip, ""))
        drtmp = cmdtmp.ExecuteReader()
        If drtmp.HasRows Then
            drtmp.Read()
            routfuncip = drtmp(0)
            refno = drtmp(1)
        End If
        drtmp.Close()
        If routfuncip = "d" Then
            routfuncip = ""
            ' This branch is reached only after a row was read, so refno holds that interface's
            ' device reference and is placed into the SQL text as a number.
            cmdtmp = New OleDbCommand("select * from ipv6_static_route where refdev=" & refno, con)
            drtmp = cmdtmp.ExecuteReader()
            If drtmp.HasRows Then
                routfuncip = "sr"
            End If
            drtmp.Close()
        End If
        Return routfuncip
    End Function

    ''' <summary>
    ''' Returns the int_name of the first IPV_Info row with the given address, or "" if there is
    ''' none.
    ''' </summary>
    Private Function fetch_interfacenamefor_ipadd(ByVal strtmpip As String) As String
        Dim cmdtmp As OleDbCommand
        Dim drtmp As OleDbDataReader
        Dim routfunc As String = ""
        cmdtmp = New OleDbCommand("select int_name from IPV_Info where ip_fulladd=?", con)
        cmdtmp.Parameters.AddWithValue("?", If(strtmpip, ""))
        drtmp = cmdtmp.ExecuteReader()
        If drtmp.HasRows Then
            drtmp.Read()
            routfunc = drtmp(0)
        End If
        drtmp.Close()
        Return routfunc
    End Function

    ''' <summary>
    ''' Builds the first candidate list from the rows of strsql, where column 1 is an address and
    ''' column 2 its interface name, then hands the list to the candidate walk. l must be at least
    ''' the number of rows that qualify, because the list is sized to l entries and each qualifying
    ''' row takes the next slot. When l is zero or less, only the static-route case is tried.
    ''' default_gateway_condfor_ipv6 may reach des_ip directly; otherwise the walk is started with
    ''' nothing to explore.
    ''' </summary>
    Private Sub condfor_pathfindforipv6_when_liszero(ByVal strsql As String, ByVal l As Integer, ByVal nexthop_ip As String, ByVal routemode As String, ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByVal used_ip() As String, ByVal src_ipaddress() As String, ByVal strSrcIFaceProt As String, ByVal blnstaticroute As Boolean, ByVal srcint_ip As String, ByVal nexthop_dev As String)
        Dim sec_othntr_ips() As String
        Dim cmd As OleDbCommand
        Dim k, tmp As Integer
        Dim dr As OleDbDataReader
        Dim tmp_addr, int_name As String
        Dim checkforipv6 As Boolean
        Dim same_subnet As Boolean
        Dim eigrp As Boolean
        Dim rip As Boolean
        Dim ospf As Boolean
        Dim srcint_name As String

        srcint_name = fetch_interfacenamefor_ipadd(srcint_ip)
        cmd = New OleDbCommand(strsql, con)
        dr = cmd.ExecuteReader()
        ' With l = 3 this gives indices 0 to 2; with l = 0 it gives an empty array.
        ReDim Preserve sec_othntr_ips(l - 1)
        tmp = 0

        cmd = New OleDbCommand(strsql, con)
        dr = cmd.ExecuteReader()

        If l > 0 Then
            Do While dr.Read()
                same_subnet = False
                If dr(1) <> "" And dr(1) <> "UA" Then
                    tmp_addr = dr(1)
                    int_name = dr(2)
                    rip = False
                    eigrp = False
                    ospf = False
                    checkforipv6 = False
                    If strSrcIFaceProt = "r" Then
                        rip = rip_cond_check(srcint_ip, nexthop_ip, srcint_name, int_name)
                    ElseIf strSrcIFaceProt = "e" Then
                        eigrp = eigrp_cond_check(srcint_ip, nexthop_ip, srcint_name, int_name)
                    ElseIf strSrcIFaceProt = "o" Then
                        ospf = ospf_cond_check(srcint_ip, nexthop_ip, srcint_name, int_name)
                    End If
                    If rip Or eigrp Or ospf Then
                        checkforipv6 = True
                    End If
                End If
                ' A row is a candidate only if all of these hold: it is a real address (not
                ' nexthop_ip, "UA", "" or "Unassigned" in any letter case), routing is enabled,
                ' and the protocol check passed. For "" or "UA" rows checkforipv6 keeps the
                ' previous row's value, but those rows fail this test anyway.
                If dr(1) <> nexthop_ip And dr(1) <> "UA" And dr(1) <> "" And (StrComp(dr(1), "Unassigned", vbTextCompare) <> 0) And routemode = "enable" And checkforipv6 Then
                    sec_othntr_ips(tmp) = dr(1)
                    tmp = tmp + 1
                End If
            Loop
            ' k is the index of the last candidate stored, or -1 when none qualified. The walk
            ' starts there and moves down, so with no candidates it does nothing.
            k = tmp - 1
            dr.Close()
        Else
            '########This condition gets called when the source is connected to router directly and it has only static route configured #########
            If blnstaticroute Then
                ping_success = False
                ' ping_success is cleared first, so a True afterwards means this call reached
                ' des_ip.
                default_gateway_condfor_ipv6(sec_othntr_ips, current_dev_int, stnxthopip, uip_index, uip_index1, used_ip, path, sta_dev, nexthop_dev, k)
                If ping_success = True Then
                    Exit Sub
                End If
                ' The static next hop did not reach des_ip and no candidate was collected, so
                ' k = -1 skips the candidate loop.
                k = -1
            Else
                k = -1
                ' path is reset to a single empty slot, which the append logic treats as an empty
                ' path.
                ReDim path(0)
                uip_index1 = 0
            End If
        End If
        condfor_pathfindforipv6_when_kgreaterthanzero(k, sec_othntr_ips, uip_index, uip_index1, used_ip, routemode, src_ipaddress, strSrcIFaceProt)
    End Sub


    ''' <summary>
    ''' Sets ping_success and calls calculatepath when the static next hop ip_add1 is des_ip itself,
    ''' or when any interface row of def_dev1's device holds des_ip. Otherwise ping_success is left
    ''' as the caller set it.
    ''' </summary>
    Private Sub default_gateway_condfor_ipv6(ByVal ipaddress1() As String, ByVal current_dev_int1() As String, ByVal ip_add1 As String, ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByVal used_ip() As String, ByVal path() As String, ByVal def_dev1 As String, ByVal current_dev As String, ByVal k As Integer)
        Dim tmp As Integer
        tmp = functoret_devnumfrom_routdevtable(def_dev1)
        If ip_add1 = des_ip Then
            ping_success = True
            calculatepath()
            Exit Sub

        Else
            ' select * returns the table's columns in stored order. The address is read from
            ' column index 1, so this relies on the IPV_Info column layout.
            Dim cmd5 As OleDbCommand = New OleDbCommand("select * from IPV_Info where ref=" & tmp, con)
            Dim dr5 As OleDbDataReader = cmd5.ExecuteReader()
            While dr5.Read()
                Dim tmp_addr1 As String = dr5.Item(1)
                If tmp_addr1 = des_ip Then
                    ping_success = True
                    calculatepath()
                    dr5.Close()
                    Exit Sub

                End If
            End While
            dr5.Close()
        End If
    End Sub
    ''' <summary>
    ''' Runs a depth-first walk over the candidate stack ipaddress, from index k down to 0. The
    ''' inner loop pops candidates already in used_ip, cutting path back to just before each such
    ''' address, until it finds a new one. It records that one in used_ip and appends it to path.
    ''' The candidate is then explored, and the walk restarts at the current top of ipaddress. It
    ''' ends when every entry from the top down is already used.
    ''' </summary>
    Private Sub condfor_pathfindforipv6_when_kgreaterthanzero(ByVal k As Integer, ByVal ipaddress() As String, ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByVal used_ip() As String, ByVal routemode As String, ByVal src_ipaddress() As String, ByVal strSrcIFaceProt As String)
        Dim ub As Integer
        Dim sec_othntr_ip As String
        Dim found As Boolean
        While k >= 0
            sec_othntr_ip = ipaddress(k)
            found = False
            While k >= 0
                sec_othntr_ip = ipaddress(k)
                For m As Integer = 0 To UBound(used_ip)
                    If sec_othntr_ip = used_ip(m) Then
                        found = True
                        Exit For
                    End If
                Next
                If found = True Then
                    found = False
                    ' Example: with path {"A","B","C"} and a used candidate "B", path becomes
                    ' {"A"}. If "A" were the used candidate, path would become one empty slot.
                    If path(0) = sec_othntr_ip Then
                        ReDim path(0)
                    Else
                        For n As Integer = 0 To UBound(path)
                            If path(n) = sec_othntr_ip Then
                                ReDim Preserve path(n - 1)
                                Exit For
                            End If
                        Next
                    End If
                    k = k - 1
                Else
                    uip_index = uip_index + 1
                    ' A trailing empty slot is reused rather than appended after: path {""} plus
                    ' "A" gives {"A"}, then plus "B" gives {"A","B"}.
                    If path(UBound(path)) <> "" Then
                        ub = UBound(path) + 1
                    Else
                        ub = UBound(path)
                    End If
                    ReDim Preserve used_ip(uip_index)
                    ReDim Preserve path(ub)
                    used_ip(uip_index) = sec_othntr_ip
                    path(ub) = sec_othntr_ip
                    Exit While
                End If
            End While
            If k >= 0 Then
                ' This explores the chosen candidate. Since uip_index is ByVal, increments made by
                ' the callee are not seen here. The hop it adds to used_ip and the candidates it
                ' adds to ipaddress are, and the walk goes on from the top of ipaddress, where
                ' the addresses already explored are skipped as used.
                condforpathfind_for_nexthopip(sec_othntr_ip, routemode, src_ipaddress, strSrcIFaceProt, uip_index, uip_index1, used_ip, k, ipaddress)
                k = UBound(ipaddress)
                uip_index = uip_index + 1
            Else
                Exit While
            End If
        End While
    End Sub
    ''' <summary>
    ''' Tests the next hop stored on the interface src1_ip; the row gives the next-hop address,
    ''' device and interface name, and routemode is replaced by that device's IPv6 routing mode. The
    ''' hop is accepted only if it is a real address (not "UA", "" or "NA"), is not a source
    ''' address, and route_subnetcalforipv6 reports the same subnet. The mode must also be "enable"
    ''' and the selected protocol check must pass. An accepted hop goes into used_ip and path, then
    ''' either ends the search at des_ip or has its device's other addresses pushed onto ipaddress.
    ''' A rejected real hop drops the last path entry.
    ''' </summary>
    Private Sub condforpathfind_for_nexthopip(ByVal src1_ip As String, ByVal routemode As String, ByVal src_ipaddress() As String, ByVal strSrcIFaceProt As String, ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByRef used_ip() As String, ByVal k As Integer, ByRef ipaddress() As String)
        Dim cmd As OleDbCommand
        Dim dr2 As OleDbDataReader
        Dim nxthop_dev As String = ""
        Dim tmp_addr As String = ""
        Dim nxthop_ip As String = ""
        Dim same_subnet As Boolean
        Dim sub_mask As String
        Dim src_ip_avlble As Boolean
        Dim int_namefor_nexhtopipv6 As String = ""
        Dim ref_no As String = ""
        Dim ub As String
        Dim eigrp As Boolean
        Dim rip As Boolean
        Dim ospf As Boolean

        cmd = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], IPV_Info.ip_fulladd,IPV_Info.next_hopip,IPV_Info.next_hop_dev,IPV_Info.next_hop_intname,IPV_Info.next_hopmask,IPV_Info.int_name FROM " + rdevtble + " INNER JOIN IPV_Info  ON [" + rdevtble + "].[dev_no]=IPV_Info.ref where IPV_info.ip_fulladd = ? ", con)
        cmd.Parameters.AddWithValue("?", If(src1_ip, ""))
        dr2 = cmd.ExecuteReader()
        ' Only the first matching row is used. With no row, tmp_addr stays "" and the method
        ' changes nothing.
        If dr2.HasRows = True Then
            dr2.Read()
            same_subnet = False
            nxthop_dev = dr2(3)
            tmp_addr = dr2(2)
            sub_mask = dr2(5)
            int_namefor_nexhtopipv6 = dr2(4)
            ref_no = dr2(6)
            If tmp_addr <> "" And tmp_addr <> "UA" Then
                nxthop_ip = tmp_addr
                routemode = fndipv6routingmode(nxthop_dev)
            End If
        End If
        dr2.Close()
        src_ip_avlble = False
        Dim src_ip_exist As Boolean = False
        ' src_ip_exist stops the walk from hopping back onto one of the source addresses.
        For n As Integer = 0 To UBound(src_ipaddress)
            If tmp_addr = src_ipaddress(n) Then
                src_ip_exist = True
                Exit For
            End If
        Next
        If tmp_addr <> "UA" And tmp_addr <> "" And tmp_addr <> "NA" Then
            same_subnet = route_subnetcalforipv6(src1_ip)
        End If
        ' All three flags start True so the protocols not selected do not block the final test;
        ' only the check chosen by strSrcIFaceProt can turn one False. The third argument is this
        ' interface's int_name (column 6), held in ref_no.
        rip = True
        eigrp = True
        ospf = True
        If strSrcIFaceProt = "r" Then
            rip = rip_cond_check(src1_ip, tmp_addr, ref_no, int_namefor_nexhtopipv6)
        ElseIf strSrcIFaceProt = "e" Then
            eigrp = eigrp_cond_check(src1_ip, tmp_addr, ref_no, int_namefor_nexhtopipv6)
        ElseIf strSrcIFaceProt = "o" Then
            ospf = ospf_cond_check(src1_ip, tmp_addr, ref_no, int_namefor_nexhtopipv6)
        End If
        If tmp_addr <> "UA" And tmp_addr <> "" And tmp_addr <> "NA" And src_ip_exist = False And same_subnet = True And routemode = "enable" And ospf = True And rip = True And eigrp = True Then
            uip_index = uip_index + 1
            If path(UBound(path)) <> "" Then
                ub = UBound(path) + 1
            Else
                ub = UBound(path)
            End If
            ' used_ip is ByRef, so growing it here is seen by the walk that called this method.
            ReDim Preserve used_ip(uip_index)
            ReDim Preserve path(ub)
            used_ip(uip_index) = tmp_addr
            path(ub) = tmp_addr
            If tmp_addr = des_ip And ospf = True And eigrp = True And rip = True Then
                calculatepath()
                Exit Sub
            Else
                ' The arrival address tmp_addr is passed so that it is not pushed again as a
                ' candidate.
                fetch_otheripsfor_nexthopdev1(nxthop_dev, tmp_addr, used_ip, ipaddress, routemode)
            End If
        ElseIf tmp_addr <> "UA" And tmp_addr <> "" And tmp_addr <> "NA" Then
            k = k - 1
            ' The rejected candidate is dropped from path. If it was the only entry, path keeps one
            ' empty slot.
            ub = UBound(path) - 1
            If ub >= 0 Then
                ReDim Preserve path(ub)
            Else
                ReDim path(0)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads the interfaces of nexthop_dev1 in three passes over the same query. The first ends the
    ''' search with calculatepath if the device holds des_ip. The second counts addresses that are
    ''' real, differ from the arrival address nexthop_ip1 and are not yet in used_ip. The third
    ''' grows ipaddress by that count and fills the new slots, so the second and third passes must
    ''' use the same filter. With no new address the device is a dead end.
    ''' </summary>
    Private Sub fetch_otheripsfor_nexthopdev1(ByVal nexthop_dev1 As String, ByVal nexthop_ip1 As String, ByVal used_ip() As String, ByRef ipaddress() As String, ByVal routemode As String)
        Dim cmd1 As OleDbCommand
        Dim dr1 As OleDbDataReader
        Dim tmp_addr, str1, int_name1 As String
        Dim found As Boolean
        Dim ipsize, ipindex, ipcnt, cnt3 As Integer
        Dim same_subnet As Boolean
        Dim eigrp As Boolean
        Dim rip As Boolean
        Dim ospf As Boolean

        cmd1 = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], IPV_Info.ip_fulladd,IPV_info.int_name FROM " + rdevtble + " INNER JOIN IPV_Info  ON [" + rdevtble + "].[dev_no]=IPV_Info.ref where [" + rdevtble + "].[dev_name] = ?", con)
        cmd1.Parameters.AddWithValue("?", If(nexthop_dev1, ""))
        dr1 = cmd1.ExecuteReader()
        Do While dr1.Read()
            same_subnet = False
            If dr1(1) <> "" And dr1(1) <> "UA" And dr1(1) <> nexthop_ip1 Then
                tmp_addr = dr1(1)
                int_name1 = dr1(2)
                rip = True
                eigrp = True
                ospf = True
            End If
            ' The protocol flags are never set False here. They start False and become True at the
            ' first row with a usable address other than nexthop_ip1, so des_ip is accepted from
            ' that row on.
            If dr1(1) = des_ip And ospf = True And eigrp = True And rip = True Then
                calculatepath()
                Exit Sub
            End If
        Loop
        dr1.Close()
        cmd1 = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], IPV_Info.ip_fulladd,IPV_info.int_name FROM " + rdevtble + " INNER JOIN IPV_Info  ON [" + rdevtble + "].[dev_no]=IPV_Info.ref where [" + rdevtble + "].[dev_name] = ?", con)
        cmd1.Parameters.AddWithValue("?", If(nexthop_dev1, ""))
        dr1 = cmd1.ExecuteReader()
        ipcnt = 0
        Do While dr1.Read()
            same_subnet = False
            If dr1(1) <> "" And dr1(1) <> "UA" Then
                tmp_addr = dr1(1)
                int_name1 = dr1(2)
                rip = True
                eigrp = True
                ospf = True
            End If
            If dr1(1) <> nexthop_ip1 And dr1(1) <> "UA" And dr1(1) <> "" And (StrComp(dr1(1), "Unassigned", vbTextCompare) <> 0) And rip = True And eigrp = True And ospf = True Then
                found = False
                For m As Integer = 0 To UBound(used_ip)
                    If dr1(1) = used_ip(m) Then
                        found = True
                        Exit For
                    End If
                Next
                If found = False Then
                    ipcnt = ipcnt + 1
                End If
            End If

        Loop
        dr1.Close()
        If ipcnt > 0 Then
            cmd1 = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], IPV_Info.ip_fulladd,IPV_info.int_name FROM " + rdevtble + " INNER JOIN IPV_Info  ON [" + rdevtble + "].[dev_no]=IPV_Info.ref where [" + rdevtble + "].[dev_name] = ?", con)
            cmd1.Parameters.AddWithValue("?", If(nexthop_dev1, ""))
            dr1 = cmd1.ExecuteReader()
            ' Example: ipaddress with UBound 2 and ipcnt 2 gives ipsize 4, and the new addresses
            ' go to indices 3 and 4. They sit on top of the stack, so the caller explores them
            ' next.
            ipsize = ipcnt + UBound(ipaddress)
            ipindex = UBound(ipaddress) + 1
            ReDim Preserve ipaddress(ipsize)
            Do While dr1.Read()
                same_subnet = False
                If dr1(1) <> "" And dr1(1) <> "UA" Then
                    tmp_addr = dr1(1)
                    int_name1 = dr1(2)
                    rip = True
                    eigrp = True
                    ospf = True
                End If
                If dr1(1) <> nexthop_ip1 And dr1(1) <> "UA" And dr1(1) <> "" And (StrComp(dr1(1), "Unassigned", vbTextCompare) <> 0) And rip = True And eigrp = True And ospf = True Then
                    found = False
                    For n As Integer = 0 To UBound(used_ip)
                        If dr1(1) = used_ip(n) Then
                            found = True
                            Exit For
                        End If
                    Next
                    If found = False Then
                        ipaddress(ipindex) = dr1(1)
                        ipindex = ipindex + 1
                    End If
                End If
            Loop
            dr1.Close()
            cnt3 = ipindex - 1
        ElseIf ipcnt = 0 Then
            same_subnet = False
            tmp_addr = nexthop_ip1
            If tmp_addr <> "" And tmp_addr <> "UA" Then
            End If
            If nexthop_ip1 = des_ip And routemode = "enable" Then
                calculatepath()
            Else
                ' At this dead end, path is cut back to just before the current hop.
                str1 = nexthop_ip1
                cnt3 = cnt3 - 1
                For n As Integer = 0 To UBound(path)
                    If path(n) = str1 Then
                        ReDim Preserve path(n - 1)
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

End Module
