' Walks hop by hop through the default gateways of a simulated network kept in OleDb tables,
' looking for a route from a device to des_ip. Each step reads the current device's interfaces and
' tests them with interfaceup_check, check_routing and, when src_prot is "o", an area rule.
' Reaching des_ip sets ping_success and calls calculatepath. Usable interfaces are appended to the
' caller's ipaddress1 and the walk stops. Otherwise condfor_defgatewayaddress1 picks the next
' gateway through module fields (current_dev, defgateip_add, def_dev) and the loop repeats.
' functoret_interfacecombination separately reformats interface command text.
Imports System.Data.OleDb
Partial Module modcon
    ''' <summary>
    ''' Declares no return type and never assigns one, so the caller gets its results only through
    ''' the ByRef ipaddress1, path and k and through module fields such as ping_success.
    ''' </summary>
    Private Function default_gateway1(ByRef ipaddress1() As String, current_dev_int1() As String, ip_add1 As String, uip_index As Integer,
                                             used_ip() As String, ByRef path() As String, def_dev1 As String, current_dev1 As String, ByRef k As Integer)
        Dim uphop, uophop, uphop2 As Boolean
        Dim cmd As OleDbCommand
        Dim default_gateway_dev, temp_current_dev As String
        Dim condforgateway As Boolean
        default_gateway_dev = ""
        ' Records the device the walk came from. It is passed on as def_dev_prev so that the
        ' gateway check refuses to step straight back to it.
        temp_current_dev = current_dev1
        Dim nw_protocol As String
        nw_protocol = ""

        ' Loops until a destination hit or an empty gateway check leaves through Exit Function, or
        ' until collected candidates leave through GoTo endt.
        While 1
            ' Each step first tests the address it stands on, including a gateway address adopted
            ' at the end of the previous step.
            If ip_add1 = des_ip Then
                ping_success = True
                calculatepath()
                Exit Function
            Else
                Dim rs, rs1 As OleDbDataReader
                Dim q, q1 As String
                Dim nip As String
                If src_prot = "o" Then
                    cmd = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name],[" + osiptbl + "].[ip],[" + osiptbl + "].[int_area_num],[" + osiptbl + "].[int_area_type],[" + osiptbl + "].[con_to_backbone] FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[ip] = ? ", con)
                    ' A Nothing address is sent as an empty string, which matches no row.
                    cmd.Parameters.AddWithValue("?", If(ip_add1, ""))
                    rs = cmd.ExecuteReader
                    If rs.HasRows Then
                        rs.Read()
                        ' The area fields are module-level. If ip_add1 has no row, the values from
                        ' an earlier step or call stay in place.
                        int_area_num = rs.Item(2)
                        int_area_type = rs.Item(3)
                        con_to_backbone = rs.Item(4)
                    End If
                    rs.Close()
                End If
                If src_prot <> "o" Then
                    ' q1 has the same text as q. It is kept for the counting and collecting
                    ' passes, which rerun the query after the first reader has been consumed.
                    q1 = "SELECT [" + rdevtble + "].[dev_name], [" + riptbl + "].[ip], [" + riptbl + "].[next_hopip],[" + riptbl + "].[next_hop_devname],[" + riptbl + "].[next_hop_intname],[" + riptbl + "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? "
                    q = "SELECT [" + rdevtble + "].[dev_name], [" + riptbl + "].[ip], [" + riptbl + "].[next_hopip],[" + riptbl + "].[next_hop_devname],[" + riptbl + "].[next_hop_intname],[" + riptbl + "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? "
                    cmd = New OleDbCommand(q, con)
                    cmd.Parameters.AddWithValue("?", If(def_dev1, ""))
                    rs = cmd.ExecuteReader()
                Else
                    q1 = "SELECT [" & rdevtble & "].[dev_name],[" & osiptbl & "].[ip],[" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone] FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? "
                    q = "SELECT [" & rdevtble & "].[dev_name],[" & osiptbl & "].[ip],[" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone] FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? "
                    cmd = New OleDbCommand(q, con)
                    cmd.Parameters.AddWithValue("?", If(def_dev1, ""))
                    rs = cmd.ExecuteReader()
                End If

                ' Reset on every step so that a protocol found for the previous address is not
                ' reused when rout_tabl has no row for this one.
                nw_protocol = ""
                If src_prot = "r" Or src_prot = "o" Or src_prot = "e" Then
                    cmd = New OleDbCommand("SELECT nw_protocol from " & rout_tabl & " where ip = ? ", con)
                    cmd.Parameters.AddWithValue("?", If(ip_add1, ""))
                    rs1 = cmd.ExecuteReader
                    If rs1.HasRows Then
                        rs1.Read()
                        nw_protocol = rs1.Item(0)
                    End If
                    rs1.Close()
                End If
                While rs.Read()
                    ' Empty and "UA" addresses skip the checks. The flags are reset only inside
                    ' this branch, so such a row keeps the flags of the row before it.
                    If rs.Item(1) <> "" And rs.Item(1) <> "UA" Then
                        nip = rs.Item(1)
                        uphop = False
                        uophop = False
                        uphop2 = False
                        uophop = interfaceup_check(nip)
                        ' check_routing runs only when the address's protocol equals src_prot.
                        ' Otherwise uphop stays False and the interface cannot qualify.
                        If nw_protocol = src_prot And src_prot <> "" Then
                            uphop = check_routing(nw_protocol, nip)
                        End If
                    End If
                    uphop2 = True
                    If src_prot = "o" Then
                        nxt_int_area_num = rs.Item(6)
                        nxt_int_area_type = rs.Item(7)
                        nxt_con_to_backbone = rs.Item(8)
                        uphop2 = True
                        ' In a different area, the hop passes in two cases. Both sides may be type
                        ' N or S and both connected to the backbone, or this side may be N or S
                        ' and the next side T, with both connected. Example: area 1 type S
                        ' backbone True against area 2 type T backbone True passes through the
                        ' second rule.
                        If int_area_num = nxt_int_area_num Then
                            REM Same area
                        Else
                            uphop2 = False
                            If (nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone = True And con_to_backbone = True Then
                                uphop2 = True
                            ElseIf (int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone = True And con_to_backbone = True Then
                                uphop2 = True
                            End If
                        End If
                    End If

                    ' The first pass succeeds only when an interface of the gateway device is the
                    ' destination itself and all three checks pass.
                    If rs.Item(1) = des_ip And uphop = True And uophop = True And uphop2 = True Then

                        rs.Close()
                        ping_success = True
                        calculatepath()
                        Exit Function
                    End If
                End While
                rs.Close()
                ' k1 counts the interfaces that qualify as next candidates. The rule is the same
                ' as the first pass, but it also excludes "UA", "Unassigned" in any letter case,
                ' ip_current and ip_prev.
                Dim k1 = 0
                cmd = New OleDbCommand(q1, con)
                cmd.Parameters.AddWithValue("?", If(def_dev1, ""))
                rs = cmd.ExecuteReader()
                While rs.Read()

                    uphop = False : uophop = False
                    If rs.Item(1) <> "" And rs.Item(1) <> "UA" Then
                        nip = rs.Item(1)
                        If nw_protocol = src_prot And src_prot <> "" Then
                            uphop = check_routing(nw_protocol, nip)
                        End If
                        uophop = interfaceup_check(nip)
                    End If
                    uphop2 = True
                    If src_prot = "o" Then
                        nxt_int_area_num = rs.Item(6)
                        nxt_int_area_type = rs.Item(7)
                        nxt_con_to_backbone = rs.Item(8)
                        uphop2 = True
                        If int_area_num = nxt_int_area_num Then
                            REM Same area
                        Else
                            uphop2 = False
                            If (nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone = True And con_to_backbone = True Then
                                uphop2 = True
                            ElseIf (int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone = True And con_to_backbone = True Then
                                uphop2 = True
                            End If
                        End If
                    End If

                    If rs.Item(1) <> "UA" And rs.Item(1) <> "" And StrComp(rs.Item(1), "Unassigned", CompareMethod.Text) <> 0 And rs.Item(1) <> ip_current And rs.Item(1) <> ip_prev And uphop = True And uophop = True And uphop2 = True Then
                        k1 = k1 + 1
                    End If
                End While
                rs.Close()

                ' Runs whether or not k1 is zero. It therefore sets current_dev, and possibly
                ' defgateip_add and def_dev, even on steps that go on to collect candidates.
                condforgateway = condfor_defgatewayaddress1(def_dev1, used_ip, current_dev_int1, ip_add1, temp_current_dev)

                If k1 > 0 Then
                    Dim t1, t2 As Integer
                    cmd = New OleDbCommand(q1, con)
                    cmd.Parameters.AddWithValue("?", If(def_dev1, ""))
                    rs = cmd.ExecuteReader()
                    ' The array grows by k1 slots, and writing starts right after the old last
                    ' element. Example: UBound 2 and k1 = 2 give ReDim to 4, with writes at 3 and
                    ' 4.
                    t1 = k1 + UBound(ipaddress1)
                    t2 = UBound(ipaddress1) + 1
                    ReDim Preserve ipaddress1(t1)
                    ' The third pass repeats the counting rule exactly, so it writes into the
                    ' slots reserved from k1.
                    While rs.Read()
                        uphop = False : uophop = False
                        If rs.Item(1) <> "" And rs.Item(1) <> "UA" Then
                            nip = rs.Item(1)
                            If nw_protocol = src_prot And src_prot <> "" Then
                                uphop = check_routing(nw_protocol, nip)
                            End If
                            uophop = interfaceup_check(nip)
                        End If
                        uphop2 = True
                        If src_prot = "o" Then
                            nxt_int_area_num = rs.Item(6)
                            nxt_int_area_type = rs.Item(7)
                            nxt_con_to_backbone = rs.Item(8)
                            uphop2 = True
                            If int_area_num = nxt_int_area_num Then
                                REM Same area
                            Else
                                uphop2 = False
                                If (nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone = True And con_to_backbone = True Then
                                    uphop2 = True
                                ElseIf (int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone = True And con_to_backbone = True Then
                                    uphop2 = True
                                End If
                            End If
                        End If

                        If rs.Item(1) <> "UA" And rs.Item(1) <> "" And StrComp(rs.Item(1), "Unassigned", CompareMethod.Text) <> 0 And rs.Item(1) <> ip_current And rs.Item(1) <> ip_prev And uphop = True And uophop = True And uphop2 = True Then
                            ipaddress1(t2) = rs.Item(1)
                            t2 = t2 + 1
                        End If
                    End While
                    ' k ends as the index of the last address written, which is 4 in the example
                    ' above.
                    k = t2 - 1
                    rs.Close()
                    ' Jumps past the loop to the end of the function, leaving the candidates for
                    ' the caller.
                    GoTo endt
                Else
                    If condforgateway = True Then
                        ' current_dev holds the device whose default gateway was just examined,
                        ' defgateip_add that gateway and def_dev the device that owns it, where
                        ' the walk goes on.
                        temp_current_dev = current_dev
                        ip_add1 = defgateip_add
                        def_dev1 = def_dev
                    Else
                        ' When called from "all_int_down", the last collected address is popped.
                        ' The caller's path (passed ByRef) is cut to end before that
                        ' address. If the address is path(0), path keeps one empty slot.
                        If def_called_from = "all_int_down" Then
                            Dim val1 As String
                            ' k must be the index of the last collected address for this pop to
                            ' take the right entry.
                            val1 = ipaddress1(k)
                            k = k - 1
                            ' Only the first occurrence of the address in path is used for the
                            ' cut.
                            For i = 0 To UBound(path)
                                If path(i) = val1 Then
                                    If i > 0 Then
                                        ReDim Preserve path(i - 1)
                                    Else
                                        ReDim path(0)
                                    End If
                                    Exit For
                                End If
                            Next
                        End If
                        Exit Function
                    End If
                End If
            End If
        End While
endt:
    End Function
    ''' <summary>
    ''' Reads each device's default gateway from the columns of the "default_gateway" rows and
    ''' decides whether the walk may continue through it. When it may, defgateip_add and def_dev
    ''' are set to the gateway and the device that owns it.
    ''' </summary>
    Private Function condfor_defgatewayaddress1(def_dev1 As String, used_ip() As String, current_dev_int1() As String, ip_add1 As String, def_dev_prev As String) As Boolean
        ' Finds the default gateway of def_dev1 and judges it. The answer depends on the module
        ' arrays source_dev_int, ip_current and ip_prev as well as on the parameters.
        Dim dt1 As New DataTable()
        Dim da1 As OleDbDataAdapter
        ' The gateway rows hold one column per device, named by the device name, so the gateway is
        ' found by matching a column name rather than a row value.
        da1 = New OleDbDataAdapter(" SELECT * from " & rvblestble & " where Config_Variable = 'default_gateway' ", con)
        da1.Fill(dt1)
        Dim current_def_ip As String
        Dim visit_dev As Boolean
        Dim match, match1, match4, condforgateway As Boolean
        For Each row As DataRow In dt1.Rows
            For Each col As DataColumn In dt1.Columns
                If col.ColumnName = def_dev1 Then
                    current_def_ip = row(col)
                    condforgateway = False
                    visit_dev = False
                    ' visit_dev marks a gateway already in used_ip. match and match1 mark one that
                    ' is an interface of the current device or of the source device.
                    For i = 0 To UBound(used_ip)
                        If current_def_ip = used_ip(i) Then
                            visit_dev = True : Exit For
                        End If
                    Next
                    match = False
                    For i = 0 To UBound(current_dev_int1)
                        If current_def_ip = current_dev_int1(i) Then
                            match = True : Exit For
                        End If
                    Next
                    match1 = False
                    For i = 0 To UBound(source_dev_int)
                        If current_def_ip = source_dev_int(i) Then
                            match1 = True : Exit For
                        End If
                    Next
                    ' match4 tests ip_add1, the address the walk stands on, not the gateway. It is
                    ' not reset per row, but it is only read when the gateway is not "Unassigned",
                    ' which the final test already rejects.
                    If StrComp(current_def_ip, "Unassigned", CompareMethod.Text) <> 0 Then
                        match4 = interfaceup_check(ip_add1)
                    End If
                    ' Set before def_dev1 is replaced, so current_dev names the device whose
                    ' gateway is being examined. default_gateway1 copies it into temp_current_dev.
                    current_dev = def_dev1
                    Dim cmd2 As OleDbCommand = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], [" + riptbl + "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? ", con)
                    cmd2.Parameters.AddWithValue("?", If(current_def_ip, ""))
                    Dim dr2 As OleDbDataReader = cmd2.ExecuteReader()
                    If dr2.HasRows Then
                        dr2.Read()
                        ' def_dev1 is ByVal, so the caller's value is untouched. If no interface
                        ' has the gateway address, def_dev1 keeps the original device name for the
                        ' tests below.
                        def_dev1 = dr2.Item(0)
                    End If
                    dr2.Close()
                    Dim match2 As Boolean : match2 = False
                    cmd2 = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], [" + riptbl + "].[ip],[" + riptbl + "].[next_hopip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
                    cmd2.Parameters.AddWithValue("?", If(def_dev1, ""))
                    dr2 = cmd2.ExecuteReader()
                    ' Only the first interface of the gateway's device whose next_hopip equals the
                    ' gateway address is passed to route_subnetcal. With no such row, match2 stays
                    ' False.
                    While dr2.Read()
                        If dr2.Item(2) = current_def_ip And dr2.Item(2) <> "UA" And StrComp(current_def_ip, "Unassigned", CompareMethod.Text) <> 0 Then
                            match2 = route_subnetcal(current_def_ip)
                            Exit While
                        End If
                    End While
                    dr2.Close()
                    ' Every test must hold. The gateway must be a real address, unvisited, off the
                    ' current and source devices, and not ip_current or ip_prev. Its device must
                    ' differ from the one just left, and both the interface and subnet checks must
                    ' pass.
                    If StrComp(current_def_ip, "Unassigned", CompareMethod.Text) <> 0 And current_def_ip <> "<>" And visit_dev = False And def_dev1 <> def_dev_prev And match = False And match1 = False And match4 = True And current_def_ip <> ip_current And current_def_ip <> ip_prev And match2 = True Then
                        condforgateway = True
                        defgateip_add = current_def_ip
                        def_dev = def_dev1
                        ' Both Exit For statements leave only the column loop. Remaining rows are
                        ' still read, and condforgateway is reset for each row holding the column.
                        Exit For
                    End If
                    Exit For
                End If
            Next
        Next
        ' With no gateway row or no column for the device, this returns False.
        Return condforgateway
    End Function
    ''' <summary>
    ''' Adds a space before the interface number in interface and show-interfaces command text.
    ''' Anything it does not recognise is returned unchanged.
    ''' </summary>
    Private Function functoret_interfacecombination(ByVal qrec As String) As String
        Dim int_types() As String
        Dim c1, c2 As Integer
        Dim s1, s2, s3 As String
        ' A single word, including an empty string, gives UBound 0 and falls through unchanged.
        int_types = Split(qrec, " ")
        If UBound(int_types) > 0 Then
            If UBound(int_types) = 1 Then
                If int_types(0) = "interface" Then
                    s1 = qrec
                    ' The first "/" takes priority over the first "." as the place to split.
                    c1 = InStr(s1, "/")
                    c2 = InStr(s1, ".")
                    If c1 > 0 Then
                        ' The split starts one character before the separator, so only a single
                        ' digit moves into the number. Example: "interface Serial0/0" has "/" at
                        ' 18, so s2 = "0/0", s3 = "interface Serial", and the result is "interface
                        ' Serial 0/0". "Gig10/0" would split as "Gig1 0/0".
                        s2 = Mid(s1, c1 - 1)
                        s3 = Left(s1, Len(s1) - Len(s2))
                    ElseIf c2 > 0 Then
                        s2 = Mid(s1, c2 - 1)
                        s3 = Left(s1, Len(s1) - Len(s2))
                    Else
                        ' With no separator, only the last character is split off, so "interface
                        ' Loopback0" becomes "interface Loopback 0".
                        s3 = Left(s1, Len(s1) - 1)
                        s2 = Right(s1, 1)
                    End If
                    s3 = s3 + " " + s2
                Else
                    s3 = qrec
                End If
            ElseIf UBound(int_types) = 2 Then
                ' For the three-word point-to-point form, the separator search covers the whole
                ' string, so the trailing word stays in s2. "interface Serial0/0.1 point-to-point"
                ' becomes "interface Serial 0/0.1 point-to-point".
                If int_types(0) = "interface" And int_types(2) = "point-to-point" Then
                    s1 = qrec
                    c1 = InStr(s1, "/")
                    c2 = InStr(s1, ".")
                    If c1 > 0 Then
                        s2 = Mid(s1, c1 - 1)
                        s3 = Left(s1, Len(s1) - Len(s2))
                    ElseIf c2 > 0 Then
                        s2 = Mid(s1, c2 - 1)
                        s3 = Left(s1, Len(s1) - Len(s2))
                    Else
                        s3 = Left(s1, Len(s1) - 1)
                        s2 = Right(s1, 1)
                    End If
                    s3 = s3 + " " + s2
                Else
                    ' "show interfaces" followed by a name is reformatted the same way, except
                    ' when the third word is "trunk".
                    If int_types(0) = "show" And int_types(1) = "interfaces" And int_types(2) <> "trunk" And UBound(int_types) = 2 Then
                        s1 = qrec
                        c1 = InStr(s1, "/")
                        c2 = InStr(s1, ".")
                        If c1 > 0 Then
                            s2 = Mid(s1, c1 - 1)
                            s3 = Left(s1, Len(s1) - Len(s2))
                        ElseIf c2 > 0 Then
                            s2 = Mid(s1, c2 - 1)
                            s3 = Left(s1, Len(s1) - Len(s2))
                        Else
                            s3 = Left(s1, Len(s1) - 1)
                            s2 = Right(s1, 1)
                        End If
                        s3 = s3 + " " + s2
                    Else
                        s3 = qrec
                    End If
                End If
            Else
                ' Four or more words are returned as given.
                s3 = qrec
            End If
        Else
            s3 = qrec
        End If
        functoret_interfacecombination = s3
    End Function


End Module
