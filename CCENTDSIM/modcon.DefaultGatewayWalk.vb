' Finds the next hops a simulated packet can take from a device toward the destination address.
' When no direct next hop qualifies, it falls back to the device's configured default gateway.
' default_gateway reads the device's interface rows and succeeds at once if an interface holds
' des_ip; otherwise it collects qualifying interface addresses into ipaddress1. When none qualify,
' it asks condfor_defgatewayaddress whether a usable gateway exists and, if so, moves to the
' gateway's device and repeats. The two functions share module state: condfor_defgatewayaddress
' leaves the chosen gateway in defgateip_add, which default_gateway reads right after, and the
' OSPF area fields are set before each interface row is compared against them.
Imports System.Data.OleDb

Partial Module modcon


    ''' <summary>
    ''' Results reach the caller through ByRef arguments: ipaddress1 holds the candidate addresses
    ''' and k the index of the last one, or k = -1 with path cut to one element when the walk
    ''' dead-ends; reaching des_ip sets ping_success and calls calculatepath instead.
    ''' </summary>
    Private Function default_gateway(ByRef ipaddress1() As String, current_dev_int1() As String, ByVal ip_add1 As String, ByVal uip_index As Integer, ByVal uip_index1 As Integer, used_ip() As String, ByRef path() As String, def_dev1 As String, current_dev As String, ByRef k As Integer)
        Dim ip_add_temp As String
        ip_add_temp = ""
        Dim current_device As String = current_dev

        ' Each pass handles one device (def_dev1) reached at address ip_add1; only the
        ' default-gateway branch continues the loop, and every other outcome exits it.
        Do
            ' Checked first so that a hop into a gateway whose address is the destination ends the
            ' walk before any query runs.
            If ip_add1 = des_ip Then
                ping_success = True
                Call calculatepath()
                Exit Do
            End If

            Dim cmd As OleDb.OleDbCommand
            ' For source protocol "o" the area number, area type and backbone flag of the arriving
            ' interface go into module fields, which the area checks in the three passes below
            ' compare against. If no row matches, the values left by an earlier call remain.
            If src_prot = "o" Then
                cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name],[" & osiptbl & "].[ip],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone] FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[ip] = ? ", con)
                cmd.Parameters.AddWithValue("?", If(ip_add1, ""))
                Dim rd1 As OleDb.OleDbDataReader
                rd1 = cmd.ExecuteReader
                If rd1.HasRows = True Then
                    rd1.Read()
                    int_area_num = rd1.Item(2)
                    int_area_type = rd1.Item(3)
                    con_to_backbone = rd1.Item(4)
                End If
                rd1.Close()
            End If

            Dim cmd_r As String
            ' cmd_r keeps the same query text so the interface list can be re-run for the counting
            ' and filling passes, since a data reader cannot be rewound.
            If Not src_prot = "o" Then
                cmd_r = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? "
                cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
            Else
                cmd_r = "SELECT [" & rdevtble & "].[dev_name],[" & osiptbl & "].[ip],[" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone] FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? "
                cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name],[" & osiptbl & "].[ip],[" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone] FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)

            End If
            cmd.Parameters.AddWithValue("?", If(def_dev1, ""))
            Dim dr As OleDbDataReader = cmd.ExecuteReader

            Dim nw_proto As String = ""

            ' nw_proto stays empty unless the protocol is "r", "o" or "e"; then dev_routing below
            ' can never become True, so no interface counts as a candidate.
            If src_prot = "r" Or src_prot = "o" Or src_prot = "e" Then
                Dim cmd1 As OleDbCommand
                cmd1 = New OleDbCommand("SELECT nw_protocol from " & rout_tabl & " where ip = ? ", con)
                cmd1.Parameters.AddWithValue("?", If(ip_add1, ""))
                Dim rd1 As OleDbDataReader
                rd1 = cmd1.ExecuteReader

                If rd1.HasRows = True Then
                    rd1.Read()
                    nw_proto = rd1.Item(0)
                End If
                rd1.Close()
            End If

            ' First pass looks only for an interface whose address is the destination itself;
            ' column 1 is the interface IP, held in nxt_hop_devname and passed to the helper
            ' checks.
            While dr.Read

                Dim nxt_hop_devname As String
                Dim dev_routing As Boolean = False
                Dim dev_intstatus As Boolean

                If dr.Item(1) <> "" And dr.Item(1) <> "UA" Then

                    nxt_hop_devname = dr.Item(1)
                    dev_intstatus = interfaceup_check(nxt_hop_devname)

                    If nw_proto = src_prot And src_prot <> "" Then
                        dev_routing = check_routing(nw_proto, nxt_hop_devname)
                    End If

                End If

                ' Interfaces in different areas match only when both ends are backbone-connected
                ' and either both area types are N or S, or the arriving side is N or S and the
                ' outgoing side is T. Example: arriving area 1 type N, outgoing area 2 type T,
                ' both backbone flags True gives a match; swapping the two types gives none.
                Dim area_match_point As Boolean = True
                If src_prot = "o" Then
                    nxt_int_area_num = dr.Item(6)
                    nxt_int_area_type = dr.Item(7)
                    nxt_con_to_backbone = dr.Item(8)
                    If (int_area_num <> nxt_int_area_num) Then

                        area_match_point = False

                        If ((nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone = True And con_to_backbone = True) Then
                            area_match_point = True
                        ElseIf ((int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone = True And con_to_backbone = True) Then
                            area_match_point = True
                        End If
                    End If

                End If

                ' The reader is closed here because Exit Do skips the Close that follows the loop.
                If dr.Item(1) = des_ip And dev_intstatus = True And area_match_point = True Then
                    dr.Close()
                    ping_success = True
                    Call calculatepath()
                    Exit Do

                End If

            End While
            dr.Close()

            ' Second pass counts qualifying interfaces so the array can be sized exactly before
            ' the third pass fills it.
            cmd = New OleDbCommand(cmd_r, con)
            cmd.Parameters.AddWithValue("?", If(def_dev1, ""))
            dr = cmd.ExecuteReader
            Dim u As Integer = 0

            Do While dr.Read
                Dim nxt_hop_devname As String
                Dim dev_routing As Boolean = False
                Dim dev_intstatus As Boolean = False

                If dr.Item(1) <> "" And dr.Item(1) <> "UA" Then

                    nxt_hop_devname = dr.Item(1)
                    If nw_proto = src_prot And src_prot <> "" Then
                        dev_routing = check_routing(nw_proto, nxt_hop_devname)
                    End If

                    dev_intstatus = interfaceup_check(nxt_hop_devname)
                End If

                Dim area_match_point As Boolean = True
                If src_prot = "o" Then
                    nxt_int_area_num = dr.Item(6)
                    nxt_int_area_type = dr.Item(7)
                    nxt_con_to_backbone = dr.Item(8)
                    If (int_area_num <> nxt_int_area_num) Then

                        area_match_point = False

                        If ((nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone = True And con_to_backbone = True) Then
                            area_match_point = True
                        ElseIf ((int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone = True And con_to_backbone = True) Then
                            area_match_point = True
                        End If
                    End If

                End If

                ' An interface qualifies when its address is assigned (not empty, "UA" or
                ' "Unassigned" in any letter case), is neither ip_current nor ip_prev, runs the
                ' same routing protocol, is up and passes the area check.
                If dr.Item(1) <> "UA" And dr.Item(1) <> "" And Not (StrComp(dr.Item(1), "Unassigned", CompareMethod.Text) = 0) And dr.Item(1) <> ip_current And dr.Item(1) <> ip_prev And dev_routing = True And dev_intstatus = True And area_match_point = True Then
                    u = u + 1

                End If

            Loop
            dr.Close()

            ' Evaluated before u is tested, so the gateway lookup runs and defgateip_add is
            ' refreshed even when direct candidates exist.
            Dim def_route_exist = condfor_defgatewayaddress(def_dev1, used_ip, current_dev_int1, current_dev, current_device)
            If u > 0 Then
                ' Example: three interface rows where one is "UA" and one equals ip_prev leave u =
                ' 1, so ipaddress1 gets one slot and k ends as 0.
                ReDim Preserve ipaddress1(u - 1)
                Dim i As Integer = 0
                cmd = New OleDbCommand(cmd_r, con)
                cmd.Parameters.AddWithValue("?", If(def_dev1, ""))
                dr = cmd.ExecuteReader

                Do While dr.Read


                    Dim nxt_hop_devname As String
                    Dim dev_routing As Boolean = False
                    Dim dev_intstatus As Boolean = False

                    If dr.Item(1) <> "" And dr.Item(1) <> "UA" Then

                        nxt_hop_devname = dr.Item(1)
                        If nw_proto = src_prot And src_prot <> "" Then
                            dev_routing = check_routing(nw_proto, nxt_hop_devname)
                        End If
                        dev_intstatus = interfaceup_check(nxt_hop_devname)
                    End If


                    Dim area_match_point As Boolean = True
                    If src_prot = "o" Then
                        nxt_int_area_num = dr.Item(6)
                        nxt_int_area_type = dr.Item(7)
                        nxt_con_to_backbone = dr.Item(8)

                        area_match_point = True
                        If (int_area_num <> nxt_int_area_num) Then
                            area_match_point = False

                            If ((nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone = True And con_to_backbone = True) Then
                                area_match_point = True
                            ElseIf ((int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone = True And con_to_backbone = True) Then
                                area_match_point = True
                            End If

                        End If

                    End If

                    ' Must stay identical to the counting condition; if it accepted more rows than
                    ' were counted, ipaddress1(i) would run past the end of the resized array.
                    If dr.Item(1) <> "UA" And dr.Item(1) <> "" And Not (StrComp(dr.Item(1), "Unassigned", CompareMethod.Text) = 0) And dr.Item(1) <> ip_current And dr.Item(1) <> ip_prev And dev_routing = True And dev_intstatus = True And area_match_point = True Then
                        ipaddress1(i) = dr.Item(1)
                        i = i + 1

                    End If
                Loop
                dr.Close()
                k = i - 1
                Exit Do
            Else
                ' Moves to the gateway: the device owning defgateip_add becomes def_dev1 and the
                ' gateway becomes the new arriving address. If no device owns it, def_dev1 is left
                ' unchanged and the same device is queried again.
                If def_route_exist = True Then
                    current_device = current_dev
                    ip_add_temp = defgateip_add
                    cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? ", con)
                    cmd.Parameters.AddWithValue("?", If(ip_add_temp, ""))
                    dr = cmd.ExecuteReader
                    If dr.Read Then
                        def_dev1 = dr.Item(0)
                    End If
                    dr.Close()
                    ip_add1 = ip_add_temp
                Else
                    ' Dead end: k = -1 tells the caller there are no candidates, and path is cut
                    ' to a single element.
                    k = -1
                    ReDim path(0)
                    uip_index1 = 0
                    Exit Do
                End If
            End If
        Loop
    End Function

    ''' <summary>
    ''' Returns True only when def_dev1 has a default gateway configured that passes every check
    ''' below; as a side effect it leaves the gateway address in defgateip_add.
    ''' </summary>
    Private Function condfor_defgatewayaddress(def_dev1 As String, used_ip() As String, current_dev_int1() As String, current_dev As String, def_dev_prev As String) As Boolean
        Dim ans As Boolean
        Dim dt As New DataTable
        ' Settings are stored column-wise: the first row of the default_gateway settings holds one
        ' column per device name, and the cell under def_dev1's column is that device's gateway.
        ' Only the first row is examined, and with no row or no matching column the result is
        ' False.
        Dim rvbledt As OleDbDataAdapter = New OleDbDataAdapter(" SELECT * from " & rvblestble & " where Config_Variable = 'default_gateway' ", con)
        rvbledt.Fill(dt)

        For Each dtr As DataRow In dt.Rows
            For Each dtc As DataColumn In dt.Columns

                If dtc.ColumnName = def_dev1 Then
                    defgateip_add = dtr(dtc)
                    ans = False
                    Dim defgateway_ip_used_bool As Boolean = False
                    Dim defgateway_in_current_dev_int As Boolean
                    Dim defgateway_in_source_dev_int As Boolean
                    Dim defgateway_intstatus_down As Boolean = False

                    ' Rejects a gateway already used on this walk, one on the current device's own
                    ' interfaces, or one on the source device's interfaces.
                    For ia1 = 0 To UBound(used_ip)
                        If defgateip_add = used_ip(ia1) Then
                            defgateway_ip_used_bool = True
                            Exit For
                        End If
                    Next

                    defgateway_in_current_dev_int = False
                    For ia2 = 0 To UBound(current_dev_int1)
                        If defgateip_add = current_dev_int1(ia2) Then
                            defgateway_in_current_dev_int = True
                            Exit For
                        End If
                    Next
                    defgateway_in_source_dev_int = False
                    For ia3 = 0 To UBound(source_dev_int)
                        If defgateip_add = source_dev_int(ia3) Then
                            defgateway_in_source_dev_int = True
                            Exit For
                        End If
                    Next
                    ' Interface status is checked only for an assigned address; for "Unassigned"
                    ' the flag stays False and the final test fails.
                    If StrComp(defgateip_add, "Unassigned", CompareMethod.Text) <> 0 Then
                        defgateway_intstatus_down = interfaceup_check(defgateip_add)
                    End If

                    ' From here def_dev1 means the gateway's owning device and current_dev the
                    ' device whose gateway is being tested; both are ByVal, so the caller's values
                    ' are unaffected.
                    current_dev = def_dev1
                    Dim cmd1 As OleDb.OleDbCommand
                    cmd1 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? ", con)
                    cmd1.Parameters.AddWithValue("?", If(defgateip_add, ""))
                    Dim dr1 As OleDb.OleDbDataReader

                    dr1 = cmd1.ExecuteReader
                    If dr1.HasRows = True Then
                        dr1.Read()
                        def_dev1 = dr1.Item(0)
                    End If
                    dr1.Close()

                    Dim def_int_net_present As Boolean = False
                    ' The gateway must appear as the next hop on one of the current device's
                    ' interfaces, and route_subnetcal must then confirm it.
                    cmd1 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[next_hopip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
                    cmd1.Parameters.AddWithValue("?", If(current_dev, ""))
                    dr1 = cmd1.ExecuteReader
                    Do Until dr1.Read = False
                        If dr1.Item(2) = defgateip_add And dr1.Item(2) <> "UA" And StrComp(defgateip_add, "Unassigned", CompareMethod.Text) <> 0 Then
                            def_int_net_present = route_subnetcal(defgateip_add)
                            Exit Do
                        End If

                    Loop

                    dr1.Close()

                    ' Every condition must hold; besides the ones above, the gateway's owning
                    ' device must differ from def_dev_prev, and the address must not be "<>",
                    ' ip_current or ip_prev.
                    If StrComp(defgateip_add, "Unassigned", CompareMethod.Text) <> 0 And defgateip_add <> "<>" And defgateway_ip_used_bool = False And def_dev1 <> def_dev_prev And defgateway_in_current_dev_int = False And defgateway_in_source_dev_int = False And defgateway_intstatus_down = True And defgateip_add <> ip_current And defgateip_add <> ip_prev And def_int_net_present = True Then
                        ans = True
                    End If
                    ' Only the first column matching the device name is used.
                    Exit For
                End If
            Next
            Exit For
        Next
        condfor_defgatewayaddress = ans
    End Function
End Module
