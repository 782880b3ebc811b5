' Decides whether one hop of a simulated network path is usable, using OleDb queries against the
' module's shared connection `con` and device/IP tables whose names come from module variables.
' condtocheck_defaultgateway1 tests a device's configured default gateway, and condfor_l_check1
' counts candidate next-hop addresses from a caller-supplied query. condfor_l_check_forliszero
' tests whether the next hop reaches the destination and, if so, calls calculatepath.
' l2_routechecking1 and l2_routechecking2 apply the same layer-2 rule: a frame-relay serial
' interface needs its l2_frame flag, and an IsdnBri interface needs its l2_isdn flag. Results also
' pass through module-level state such as defgateip_add, def_dev and the area fields, which
' l2_routechecking1 fills and condfor_l_check1 compares against.
Imports System.Data.OleDb
Partial Module modcon

    ''' <summary>
    ''' Returns True only when the default gateway stored for present_dev passes every test at the
    ''' end. Otherwise it returns False, which includes the cases where the variables table has no
    ''' rows or has no column named after present_dev.
    ''' </summary>
    Private Function condtocheck_defaultgateway1(used_ip() As String, present_dev As String, previous_dev As String, next_dev As String, nexthop_dev As String) As Boolean
        Dim strSQL As String
        Dim values As New DataTable
        Dim created_dr As OleDbDataAdapter
        Dim link_already_created As Boolean
        ' Each device appears as a column of the default_gateway row, so the gateway for
        ' present_dev is read from the cell whose column name equals that device name.
        created_dr = New OleDbDataAdapter(" SELECT * from " & rvblestble & " where Config_Variable = 'default_gateway' ", con)
        created_dr.Fill(values)
        For Each row As DataRow In values.Rows
            For Each col As DataColumn In values.Columns
                If col.ColumnName = present_dev Then
                    ' defgateip_add is module-level, so the gateway just read stays visible to
                    ' other code after this function returns.
                    defgateip_add = row(col)
                    condtocheck_defaultgateway1 = False
                    link_already_created = False
                    ' A gateway already recorded in used_ip is rejected so the path does not reuse
                    ' a link it has already crossed.
                    For i = 0 To UBound(used_ip)
                        If defgateip_add = used_ip(i) Then
                            link_already_created = True
                            Exit For
                        End If
                    Next
                    Dim interface_exist As Boolean = False
                    ' The gateway is also rejected when it is one of the current device's own
                    ' interface addresses or one of the source device's addresses.
                    For j = 0 To UBound(current_dev_int)
                        If defgateip_add = current_dev_int(j) Then
                            interface_exist = True
                            Exit For
                        End If
                    Next
                    Dim interface_isin_source As Boolean = False
                    For k = 0 To UBound(source_dev_int)
                        If defgateip_add = source_dev_int(k) Then
                            interface_isin_source = True
                            Exit For
                        End If
                    Next
                    Dim interface_isup As Boolean
                    ' The up-check runs only for assigned addresses; for "Unassigned"
                    ' interface_isup stays False, and the test at the end fails anyway.
                    If StrComp(defgateip_add, "Unassigned", vbTextCompare) <> 0 Then
                        interface_isup = interfaceup_check(defgateip_add)
                    End If
                    ' *** checking from the code is the next hop of present device is layer2 correct or not
                    strSQL = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? "
                    Dim cmd1 As New OleDbCommand(strSQL, con)
                    cmd1.Parameters.AddWithValue("@ip", If(defgateip_add, ""))
                    Dim rs1 As OleDbDataReader = cmd1.ExecuteReader
                    ' def_dev is overwritten only when some interface owns the gateway IP; if none
                    ' does, it keeps whatever an earlier call left and is still compared against
                    ' previous_dev and next_dev below.
                    If rs1.HasRows Then
                        rs1.Read()
                        def_dev = rs1(0)
                    End If
                    rs1.Close()
                    ' *** end changes (checking from the code is the next hop of present device is layer2 correct or not)
                    Dim defaultgatewaysnet_issame As Boolean = False
                    ' *** do not consider the default gateway if it is in same network on which present device is soure
                    strSQL = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[next_hopip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? "
                    cmd1 = New OleDbCommand(strSQL, con)
                    cmd1.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
                    rs1 = cmd1.ExecuteReader
                    ' Scans the interfaces of nexthop_dev for one whose next_hopip equals the
                    ' gateway. The first match decides defaultgatewaysnet_issame through
                    ' route_subnetcal, and with no match the flag stays False.
                    While rs1.Read
                        If (rs1(2) = defgateip_add And rs1(2) <> "UA" And StrComp(defgateip_add, "Unassigned", vbTextCompare) <> 0) Then
                            defaultgatewaysnet_issame = route_subnetcal(defgateip_add)
                            Exit While
                        End If
                    End While
                    rs1.Close()
                    If ((StrComp(defgateip_add, "Unassigned", vbTextCompare) <> 0) And Not link_already_created And def_dev <> previous_dev And def_dev <> next_dev And Not interface_exist And Not interface_isin_source And interface_isup And defaultgatewaysnet_issame) Then
                        condtocheck_defaultgateway1 = True
                        Exit Function
                    Else
                        ' Leaving the column loop here, plus the Exit For below, means only the
                        ' first default_gateway row is ever examined.
                        Exit For
                    End If
                End If
            Next
            Exit For
        Next
    End Function
    ''' <summary>
    ''' When the next hop is the destination, or a destination-NAT device on the destination's
    ''' subnet, and its interface is up and passes the layer-2 rule, this calls calculatepath.
    ''' Otherwise it does nothing.
    ''' </summary>
    Private Sub condfor_l_check_forliszero(nexthop_ip1 As String, nexthop_mask1 As String, nexthop_dev1 As String)

        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim strSQL As String
        Dim des_inter As String = ""
        Dim net_ip As String = ""
        Dim des_net As String
        Dim l2_cond As Boolean
        Dim l2_isdn As Boolean = False
        Dim l2_frame As Boolean = False
        Dim dest_nat_same_subnet As Boolean
        Dim interfaceup_cond As Boolean = False
        des_net = nexthop_ip1

        ' An empty or "UA" next-hop address skips the up-check, leaving interfaceup_cond False so
        ' calculatepath cannot be reached.
        If ((des_net <> "") And des_net <> "UA") Then
            interfaceup_cond = interfaceup_check(des_net)
        End If
        l2_cond = True
        strSQL = "SELECT [" & rdevtble & "].[dev_name],[" & riptbl & "].[int_name],[" & riptbl & "].[l2_isdn],[" & riptbl & "].[l2_frame] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? "
        cmd = New OleDbCommand(strSQL, con)
        cmd.Parameters.AddWithValue("@ip", If(nexthop_ip1, ""))
        rs = cmd.ExecuteReader
        ' If no interface owns nexthop_ip1, des_inter stays empty, neither interface-type branch
        ' below matches, and l2_cond stays True.
        If rs.HasRows Then
            rs.Read()
            des_inter = rs(1)
            net_ip = rs(0)
            l2_isdn = rs(2)
            l2_frame = rs(3)
        End If
        rs.Close()
        ' InStr returns a position, so "Serial0/0" gives 1, which counts as True. The comparison
        ' is binary, so a lowercase "serial0/0" would not match.
        If InStr(des_inter, "Serial", CompareMethod.Binary) Then
            strSQL = "SELECT int_det.encap_short FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? "
            cmd = New OleDbCommand(strSQL, con)
            cmd.Parameters.AddWithValue("@dev_name", If(net_ip, ""))
            cmd.Parameters.AddWithValue("@int_name", If(des_inter, ""))
            rs = cmd.ExecuteReader
            If rs.HasRows Then
                rs.Read()
                ' Only frame-relay encapsulation on a serial interface depends on the l2_frame
                ' flag; any other encapsulation, or no encapsulation row, leaves l2_cond True.
                If rs(0) = "framerelay" Then
                    l2_cond = False
                    If l2_frame = True Then
                        l2_cond = True
                    End If
                End If
            End If
            rs.Close()

        ElseIf InStr(des_inter, "IsdnBri", CompareMethod.Binary) Then
            ' An IsdnBri interface passes only when its l2_isdn flag is set.
            l2_cond = False
            If l2_isdn = True Then
                l2_cond = True
            End If
        End If

        ' Starts True so that, when check_dest_nat is False, the flag cannot be what blocks the
        ' NAT alternative below.
        dest_nat_same_subnet = True

        If check_dest_nat(nexthop_dev1) Then
            dest_nat_same_subnet = False
            If nexthop_ip1 <> "UA" And nexthop_ip1 <> "" Then
                ' With destination NAT on the next-hop device, the next hop must share a subnet
                ' with des_ip under nexthop_mask1; an empty or "UA" address leaves the flag False.
                dest_nat_same_subnet = same_subnet_check(nexthop_ip1, nexthop_mask1, des_ip, nexthop_dev1)
            End If
        End If

        ' The three alternatives are: an exact match with no NAT at all, destination NAT on the
        ' same subnet, or an exact match with out_glob_des set. All three also require the
        ' interface to be up and the layer-2 check to pass.
        If ((nexthop_ip1 = des_ip And dest_nat = False And src_nat = False) Or (dest_nat And dest_nat_same_subnet) Or (nexthop_ip1 = des_ip And out_glob_des = True)) And interfaceup_cond = True And l2_cond = True Then ' this check is performed here because it is not possible to check dest ip is vpn ip if evversa
            calculatepath()
            Exit Sub
        End If
    End Sub

    ' no is_connected_to_dev_or_not check here is because already it is checked job from caller function
    Private Function condfor_l_check1(strsql As String, nexthop_ip1 As String, used_ip() As String, protocol As String) As Integer
        Dim cmd As OleDbCommand
        Dim counter As Integer
        Dim rs As OleDbDataReader
        Dim link_already_created As Boolean
        Dim next_ip As String
        Dim protocol_activated As Boolean
        Dim int_isup As Boolean
        Dim curronl_first_area_true_false As Boolean
        Dim loopback_ints_type As Boolean
        ' The caller's SQL must return the candidate IP in column 1. When src_prot is "o", it must
        ' also return the area fields in columns 6, 7, 8 and 10.
        cmd = New OleDbCommand(strsql, con)
        rs = cmd.ExecuteReader
        While rs.Read
            protocol_activated = False
            int_isup = False
            If rs(1) <> "" And rs(1) <> "UA" Then
                next_ip = rs(1)
                ' protocol_activated is computed only when protocol equals a non-empty src_prot;
                ' otherwise it stays False and the row can never be counted.
                If protocol = src_prot And src_prot <> "" Then
                    protocol_activated = check_routing(protocol, next_ip)
                End If
                int_isup = interfaceup_check(next_ip)
            End If
            ' For other protocols the nxt_* fields are not refreshed here, so the area comparison
            ' below uses whatever module values are already set.
            If src_prot = "o" Then
                nxt_int_area_num = rs(6)
                nxt_int_area_type = rs(7)
                nxt_con_to_backbone = rs(8)
                loopback_ints_type = rs(10)
            End If
            curronl_first_area_true_false = True  ' bcoz i want to declare curr_cfa_tof once while entering in while loop
            ' int_area_num, int_area_type and con_to_backbone are the current interface's values,
            ' which l2_routechecking1 stores. Equal area numbers always pass.
            If int_area_num <> nxt_int_area_num Then
                curronl_first_area_true_false = False
                ' Example: current area 1 type "N", next area 2 type "S", both connected to the
                ' backbone, so the row passes.
                If ((nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone = True And con_to_backbone = True) Then
                    curronl_first_area_true_false = True
                ElseIf ((int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone = True And con_to_backbone = True) Then
                    curronl_first_area_true_false = True
                ElseIf (con_to_backbone = False Or nxt_con_to_backbone = False) And loopback_ints_type = True Then
                    curronl_first_area_true_false = True
                End If
            End If
            ' Besides its own checks, the row needs the module flags in_check, in_check1 and
            ' incheckforname to already be True, and it must not be the next hop, current or
            ' previous IP.
            If (rs(1) <> nexthop_ip1 And (rs(1) <> "UA" And rs(1) <> "") And Not (StrComp(rs(1), "Unassigned", vbTextCompare) = 0) And rs(1) <> ip_current And rs(1) <> ip_prev And protocol_activated = True And int_isup = True And curronl_first_area_true_false = True And in_check = True And in_check1 = True And incheckforname = True) Then
                ' ** check that net ip is already used in path or not
                link_already_created = False
                For i = 0 To UBound(used_ip)
                    If rs(1) = used_ip(i) Then
                        link_already_created = True
                        Exit For
                    End If
                Next
                If link_already_created = False Then
                    counter = counter + 1
                End If
            End If
        End While
        rs.Close()

        ' counter starts at zero, so a query with no qualifying rows returns 0.
        condfor_l_check1 = counter
    End Function
    ''' <summary>
    ''' Returns the layer-2 verdict for the interface owning nexthop_ip1 using the same rule as
    ''' condfor_l_check_forliszero. It returns True when the IP is unknown or the interface is
    ''' neither Serial nor IsdnBri.
    ''' </summary>
    Private Function l2_routechecking2(nexthop_ip1 As String) As Boolean
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim strSQL As String
        Dim des_inter As String = ""
        Dim net_ip As String = ""
        Dim l2_frame As Boolean = False
        Dim l2_isdn As Boolean = False
        l2_routechecking2 = True
        l2_frame = False
        l2_isdn = False
        strSQL = "SELECT [" & rdevtble & "].[dev_name],[" & riptbl & "].[int_name],[" & riptbl & "].[l2_isdn],[" & riptbl & "].[l2_frame] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? "
        cmd = New OleDbCommand(strSQL, con)
        cmd.Parameters.AddWithValue("@ip", If(nexthop_ip1, ""))
        rs = cmd.ExecuteReader
        If rs.HasRows Then
            rs.Read()
            des_inter = rs(1)
            net_ip = rs(0)
            l2_isdn = rs(2)
            l2_frame = rs(3)
        End If
        rs.Close()
        ' Example: an interface "Serial0/1" with encapsulation "framerelay" and l2_frame False
        ' returns False, while an "Ethernet0" interface returns True without further queries.
        If InStr(des_inter, "Serial", CompareMethod.Binary) Then
            strSQL = "SELECT int_det.encap_short FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? "
            cmd = New OleDbCommand(strSQL, con)
            cmd.Parameters.AddWithValue("@dev_name", If(net_ip, ""))
            cmd.Parameters.AddWithValue("@int_name", If(des_inter, ""))
            rs = cmd.ExecuteReader
            If rs.HasRows Then
                rs.Read()
                If rs(0) = "framerelay" Then
                    l2_routechecking2 = False
                    If l2_frame = True Then
                        l2_routechecking2 = True
                    End If
                End If
            End If
            rs.Close()
        ElseIf InStr(des_inter, "IsdnBri", CompareMethod.Binary) Then
            l2_routechecking2 = False
            If l2_isdn = True Then
                l2_routechecking2 = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Applies the layer-2 rule to the interface owning src1_ip, choosing the tables by src_prot.
    ''' For protocols other than "r" and "e", it also stores that interface's area data in module
    ''' fields that condfor_l_check1 later compares against.
    ''' </summary>
    Private Function l2_routechecking1(src1_ip As String) As Boolean

        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim strSQL As String
        Dim strSQL1 As String
        Dim des_inter As String = ""
        Dim net_ip As String = ""
        Dim for_l2_types1 As Boolean = False
        Dim for_l2_types2 As Boolean
        Dim virtual_link As Boolean
        l2_routechecking1 = True

        ' "r" and "e" select their own device and IP tables; any other value, including an empty
        ' one, falls through to the os tables.
        If src_prot = "r" Then
            strSQL = "SELECT [" & rdevtble & "].[dev_name],[" & riptbl & "].[int_name],[" & riptbl & "].[l2_isdn],[" & riptbl & "].[l2_frame] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? "
            strSQL1 = "SELECT [" & rdevtble & "].[dev_name],[" & riptbl & "].[int_name],[" & riptbl & "].[l2_isdn],[" & riptbl & "].[l2_frame] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? "
            cmd = New OleDbCommand(strSQL1, con)
            cmd.Parameters.AddWithValue("@ip", If(src1_ip, ""))
            rs = cmd.ExecuteReader
        ElseIf src_prot = "e" Then
            strSQL = "SELECT [" & eidevtble & "].[dev_name],[" & eiiptbl & "].[int_name],[" & eiiptbl & "].[l2_isdn],[" & eiiptbl & "].[l2_frame] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eiiptbl & "].[ip] = ? "
            strSQL1 = "SELECT [" & eidevtble & "].[dev_name],[" & eiiptbl & "].[int_name],[" & eiiptbl & "].[l2_isdn],[" & eiiptbl & "].[l2_frame] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eiiptbl & "].[ip] = ? "
            cmd = New OleDbCommand(strSQL1, con)
            cmd.Parameters.AddWithValue("@ip", If(src1_ip, ""))
            rs = cmd.ExecuteReader
        Else
            strSQL = "SELECT [" & osdevtble & "].[dev_name],[" & osiptbl & "].[int_name],[" & osiptbl & "].[l2_isdn],[" & osiptbl & "].[l2_frame],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[ip] = ? "
            strSQL1 = "SELECT [" & osdevtble & "].[dev_name],[" & osiptbl & "].[int_name],[" & osiptbl & "].[l2_isdn],[" & osiptbl & "].[l2_frame],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[ip] = ? "
            cmd = New OleDbCommand(strSQL1, con)
            cmd.Parameters.AddWithValue("@ip", If(src1_ip, ""))
            rs = cmd.ExecuteReader
            ' Area fields are overwritten only when the IP is found; otherwise the values from an
            ' earlier call remain in module state.
            If rs.HasRows Then
                rs.Read()
                int_area_num = rs(4)
                int_area_type = rs(5)
                con_to_backbone = rs(6)
                virtual_link = rs(10)
                nxt_int_area_num = rs(7)
                nxt_int_area_type = rs(8)
                nxt_con_to_backbone = rs(9)
            End If
        End If
        rs.Close()
        ' Reads the interface name, device name and flags; column 3 is l2_frame and column 2 is
        ' l2_isdn, so for_l2_types1 holds the frame-relay flag.
        cmd = New OleDbCommand(strSQL, con)
        cmd.Parameters.AddWithValue("@ip", If(src1_ip, ""))
        rs = cmd.ExecuteReader
        If rs.HasRows Then
            rs.Read()
            des_inter = rs(1)
            net_ip = rs(0)
            for_l2_types1 = rs(3)
            for_l2_types2 = rs(2)
        End If
        rs.Close()
        If InStr(des_inter, "Serial", CompareMethod.Binary) Then
            ' The encapsulation lookup uses the int_device and int_det tables whichever protocol's
            ' tables supplied the interface.
            strSQL = "SELECT int_det.encap_short FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? "
            cmd = New OleDbCommand(strSQL, con)
            cmd.Parameters.AddWithValue("@dev_name", If(net_ip, ""))
            cmd.Parameters.AddWithValue("@int_name", If(des_inter, ""))
            rs = cmd.ExecuteReader
            If rs.HasRows Then
                rs.Read()
                If rs(0) = "framerelay" Then
                    l2_routechecking1 = False
                    If for_l2_types1 = True Then
                        l2_routechecking1 = True
                    End If
                End If
            End If
            rs.Close()
        ElseIf InStr(des_inter, "IsdnBri", CompareMethod.Binary) Then
            ' As with frame relay, an IsdnBri interface passes only when its ISDN flag from column
            ' 2 is set.
            l2_routechecking1 = False
            If for_l2_types2 = True Then
                l2_routechecking1 = True
            End If
        End If

    End Function
End Module
