' Decides, from rows in an OleDb database reached through the shared connection con, whether two
' interfaces can exchange routes under RIP, EIGRP or OSPF, keeps found routes in module-level
' arrays, and rewrites IPv6 addresses into padded or bit-string forms for prefix comparison. Each
' protocol check reads IPV_Info for both addresses to get a protocol code and a device ref, then
' uses those refs in protocol tables, giving False at the first failed condition. calculatepath
' works only on shared state (path, all_paths, all_paths_ind, path_intiindex, currentip_index,
' des_ip, path_exists), which must be filled before it runs. route_subnetcalforipv6 relies on
' converttobinary, which needs colon groups of four hex digits. Option Strict Off lets reader
' values and strings convert late to the declared types.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports System.Math

Partial Module modcon
    ''' <summary>
    ''' Builds temp_path from the all_paths entries between path_intiindex and currentip_index - 1
    ''' (leaving out des_ip), followed by all of path. It then appends that route to all_paths only
    ''' when it is not already present as a contiguous run and no prefix entry reappears in path.
    ''' Example: prefix entries A, des_ip, B and path C, D give temp_path A, B, C, D.
    ''' </summary>
    Private Sub calculatepath()
        Dim i, j, k As Integer
        Dim branch_path As Boolean
        Dim branch_prefix As String
        ' Sized for every prefix entry plus every path entry; when prefix entries equal to des_ip
        ' are skipped, the last slots are never assigned and stay Nothing.
        ReDim temp_path(UBound(path) + (currentip_index - path_intiindex))
        j = 0
        For i = path_intiindex To currentip_index - 1
            If all_paths(i) <> des_ip Then
                temp_path(j) = all_paths(i)
                j = j + 1
            End If
        Next
        For i = 0 To UBound(path)
            temp_path(j) = path(i)
            j = j + 1
        Next
        ' Scans all_paths for temp_path(0) followed immediately by temp_path(1) onward. The inner
        ' loop advances i itself while elements match, so after a partial match the outer scan
        ' resumes past the compared entries. A temp_path of one element never sets path_exists,
        ' because the inner loop does not run.
        branch_prefix = temp_path(0)
        path_exists = False
        For i = 0 To UBound(all_paths)
            If branch_prefix = all_paths(i) Then
                i = i + 1
                For k = 1 To UBound(temp_path)
                    If temp_path(k) = all_paths(i) Then
                        path_exists = True
                        i = i + 1
                    Else
                        path_exists = False
                        Exit For
                    End If
                Next
                If path_exists Then Exit For
            End If
        Next
        ' branch_path becomes True when any prefix entry other than des_ip also appears in path,
        ' so the joined route would contain that address twice.
        branch_path = False
        For i = path_intiindex To currentip_index - 1
            If all_paths(i) <> des_ip Then
                For j = 0 To UBound(path)
                    If path(j) = all_paths(i) Then
                        branch_path = True
                        Exit For
                    End If
                Next
            End If
        Next
        ' Only a route that is both new and free of repeats is appended. Afterwards all_paths_ind
        ' receives the new upper bound of all_paths, marking where this route ends.
        If branch_path = False And path_exists = False Then
            k = UBound(all_paths)
            ReDim Preserve all_paths(UBound(path) + UBound(all_paths) + 1 + (currentip_index - path_intiindex))
            For i = path_intiindex To currentip_index - 1
                If all_paths(i) <> des_ip Then
                    all_paths(k) = all_paths(i)
                    k = k + 1
                End If
            Next
            For j = 0 To UBound(path)
                all_paths(k) = path(j)
                k = k + 1
            Next
            ReDim Preserve all_paths_ind(UBound(all_paths_ind) + 1)
            all_paths_ind(UBound(all_paths_ind)) = UBound(all_paths)
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when both addresses are marked 'r' in IPV_Info, both interfaces have
    ''' int_status True in the table named by riptbl, and both interfaces carry the same rip_name in
    ''' IPV6_rip_info. Each Exit Function leaves the result at the function's default of False.
    ''' </summary>
    Private Function rip_cond_check(ByVal strIp As String, ByVal strNxtHopIP As String, ByVal strIFace As String, ByVal strNxtIFace As String) As Boolean
        Dim ref As Integer = 0
        Dim ref1 As Integer
        Dim rip_name, rip_name1 As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim int_status, int_status1 As Boolean
        Dim pkt_fwd As Boolean = False
        rip_name = ""
        rip_name1 = ""
        Dim nw_proc, nw_proc1 As String
        nw_proc = ""
        nw_proc1 = ""
        pkt_fwd = False
        ' OleDb binds ? placeholders by position, so the name given to AddWithValue is only a
        ' label. ref from the same row selects this device in the later queries. A missing row
        ' leaves nw_proc empty, which fails the 'r' test.
        cmd = New OleDbCommand("select nw_protocol,ref from IPV_Info where ip_fulladd=?", con)
        cmd.Parameters.AddWithValue("@ip_fulladd", strIp)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            nw_proc = reader(0)
            ref = CInt(reader(1))
        End If
        reader.Close()
        If nw_proc = "r" Then
            pkt_fwd = True
        End If
        If pkt_fwd = False Then
            Exit Function
        End If
        pkt_fwd = False
        ' Same lookup for the next hop; ref1 identifies the neighbouring device.
        cmd = New OleDbCommand("select nw_protocol,ref from IPV_Info where ip_fulladd=?", con)
        cmd.Parameters.AddWithValue("@ip_fulladd", strNxtHopIP)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            nw_proc1 = reader(0)
            ref1 = CInt(reader(1))
        End If
        reader.Close()
        If nw_proc1 = "r" Then
            pkt_fwd = True
        End If
        If pkt_fwd = False Then
            Exit Function
        End If
        ' The table name comes from riptbl and ref is concatenated as an integer; only the
        ' interface name is a parameter. A missing row leaves int_status at False.
        cmd = New OleDbCommand("select int_status from " & riptbl & " where int_name=? and ref=" & ref, con)
        cmd.Parameters.AddWithValue("@int_name", strIFace)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            int_status = reader(0)
        End If
        reader.Close()
        If int_status = True Then
            pkt_fwd = True
        Else
            pkt_fwd = False
            Exit Function
        End If

        cmd = New OleDbCommand("select int_status from " & riptbl & " where int_name=? and ref=" & ref1, con)
        cmd.Parameters.AddWithValue("@int_name", strNxtIFace)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            int_status1 = reader(0)
        End If
        reader.Close()
        If int_status1 = True Then
            pkt_fwd = True
        Else
            pkt_fwd = False
            Exit Function
        End If
        pkt_fwd = False
        ' rip_name is read for each side using that side's ref and interface, and the pair passes
        ' when the two names are equal.
        cmd = New OleDbCommand("select rip_name from IPV6_rip_info where ref=" & ref & " and int_name=?", con)
        cmd.Parameters.AddWithValue("@int_name", strIFace)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            rip_name = reader(0)
        End If
        reader.Close()
        cmd = New OleDbCommand("select rip_name from IPV6_rip_info where ref=" & ref1 & " and int_name=?", con)
        cmd.Parameters.AddWithValue("@int_name", strNxtIFace)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            rip_name1 = reader(0)
        End If
        reader.Close()
        If rip_name = rip_name1 Then
            pkt_fwd = True
        End If
L1:
        rip_cond_check = pkt_fwd
    End Function
    ''' <summary>
    ''' Returns True only when both addresses are marked 'e', both interfaces have int_status True
    ''' in the table named by eiiptbl, neither side's router_id in IPV6_eigrp_info is 'UA', both
    ''' shut_down values are True, and both EIGRP numbers match.
    ''' </summary>
    Private Function eigrp_cond_check(ByVal strIp As String, ByVal strNxtHopIP As String, ByVal strIFace As String, ByVal strNxtIFace As String) As Boolean
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim pkt_fwd As Boolean
        Dim ref As Integer
        Dim ref1 As Integer
        Dim eigrp_num As Integer
        Dim eigrp_num1 As Integer
        Dim int_status As Boolean
        Dim int_status1 As Boolean
        Dim router_id As String = ""
        Dim router_id1 As String = ""
        Dim nw_proc1 As String = ""
        Dim nw_proc As String = ""
        pkt_fwd = False
        cmd = New OleDbCommand("select nw_protocol,ref from IPV_Info where ip_fulladd=?", con)
        cmd.Parameters.AddWithValue("@ip_fulladd", strIp)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            nw_proc = reader(0)
            ref = CInt(reader(1))
        End If
        reader.Close()
        If nw_proc = "e" Then
            pkt_fwd = True
        End If
        If pkt_fwd = False Then
            Exit Function
        End If
        pkt_fwd = False
        cmd = New OleDbCommand("select nw_protocol,ref from IPV_Info where ip_fulladd=?", con)
        cmd.Parameters.AddWithValue("@ip_fulladd", strNxtHopIP)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            nw_proc1 = reader(0)
            ref1 = CInt(reader(1))
        End If
        reader.Close()
        If nw_proc1 = "e" Then
            pkt_fwd = True
        End If
        If pkt_fwd = False Then
            Exit Function
        End If
        pkt_fwd = False
        ' Reject at the first interface whose status row is missing or False.
        cmd = New OleDbCommand("select int_status from " & eiiptbl & " where int_name=? and ref=" & ref, con)
        cmd.Parameters.AddWithValue("@int_name", strIFace)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            int_status = reader(0)
        End If
        reader.Close()
        If int_status = True Then
            pkt_fwd = True
        Else
            pkt_fwd = False
            Exit Function
        End If
        pkt_fwd = False
        cmd = New OleDbCommand("select int_status from " & eiiptbl & " where int_name=? and ref=" & ref1, con)
        cmd.Parameters.AddWithValue("@int_name", strNxtIFace)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            int_status1 = reader(0)
        End If
        reader.Close()
        If int_status1 = True Then
            pkt_fwd = True
        Else
            pkt_fwd = False
            Exit Function
        End If
        pkt_fwd = False
        ' The shut_down column is read into int_status, replacing the status checked above, so the
        ' later test uses these values.
        cmd = New OleDbCommand("select eigrp_num,shut_down,router_id from IPV6_eigrp_info where ref=" & ref & " and int_name=?", con)
        cmd.Parameters.AddWithValue("@int_name", strIFace)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            eigrp_num = reader(0)
            int_status = reader(1)
            router_id = reader(2)
        End If
        reader.Close()
        cmd = New OleDbCommand("select eigrp_num,shut_down,router_id from IPV6_eigrp_info where ref=" & ref1 & " and int_name=?", con)
        cmd.Parameters.AddWithValue("@int_name", strNxtIFace)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            eigrp_num1 = reader(0)
            int_status1 = reader(1)
            router_id1 = reader(2)
        End If
        reader.Close()
        ' 'UA' in either router_id rejects the pair before the numbers are compared.
        If router_id <> "UA" And router_id1 <> "UA" Then
            pkt_fwd = True
        Else
            pkt_fwd = False
            Exit Function
        End If
        pkt_fwd = False
        ' = binds tighter than And, so this reads int_status And (int_status1 = True). Both
        ' shut_down values must be True; then eigrp_num 10 and 10 pass, while 10 and 20 fail.
        If int_status And int_status1 = True Then
            If eigrp_num = eigrp_num1 Then
                pkt_fwd = True
            Else
                pkt_fwd = False
            End If
        Else
            pkt_fwd = False
        End If
L1:
        eigrp_cond_check = pkt_fwd
    End Function
    ''' <summary>
    ''' Needs both addresses marked 'o' in IPV_Info and an equal int_area_num for the two interfaces
    ''' in IPV6_OSPF_Info. Unlike the RIP and EIGRP checks, no interface status table is read.
    ''' </summary>
    Private Function ospf_cond_check(ByVal strIp As String, ByVal strNxtHopIP As String, ByVal strIFace As String, ByVal strNxtIFace As String) As Boolean
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim pkt_fwd As Boolean
        Dim ref As Integer
        Dim ref1 As Integer
        Dim ospf_area_num As Integer
        Dim ospf_area_num1 As Integer
        Dim nw_proc1 As String = ""
        Dim nw_proc As String = ""
        pkt_fwd = False
        cmd = New OleDbCommand("select nw_protocol,ref from IPV_Info where ip_fulladd=?", con)
        cmd.Parameters.AddWithValue("@ip_fulladd", strIp)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            nw_proc = reader(0)
            ref = CInt(reader(1))
        End If
        reader.Close()
        If nw_proc = "o" Then
            pkt_fwd = True
        End If
        If pkt_fwd = False Then
            Exit Function
        End If
        pkt_fwd = False
        cmd = New OleDbCommand("select nw_protocol,ref from IPV_Info where ip_fulladd=?", con)
        cmd.Parameters.AddWithValue("@ip_fulladd", strNxtHopIP)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            nw_proc1 = reader(0)
            ref1 = CInt(reader(1))
        End If
        reader.Close()
        If nw_proc1 = "o" Then
            pkt_fwd = True
        End If
        If pkt_fwd = False Then
            Exit Function
        End If
        pkt_fwd = False
        ' A missing area row leaves that side's number at 0, which then takes part in the equality
        ' test as is.
        cmd = New OleDbCommand("select int_area_num from IPV6_OSPF_Info where ref=" & ref & " and int_name=?", con)
        cmd.Parameters.AddWithValue("@int_name", strIFace)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            ospf_area_num = reader(0)
        End If
        reader.Close()
        cmd = New OleDbCommand("select int_area_num from IPV6_OSPF_Info where ref=" & ref1 & " and int_name=?", con)
        cmd.Parameters.AddWithValue("@int_name", strNxtIFace)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            ospf_area_num1 = reader(0)
        End If
        reader.Close()
        If ospf_area_num = ospf_area_num1 Then
            pkt_fwd = True
        End If
L1:
        ospf_cond_check = pkt_fwd
    End Function
    ''' <summary>
    ''' Compares the first subnet_mask bits of cur_ipadd with the first next_hopmask bits of the
    ''' stored next-hop address, and returns True when the two bit strings are equal as text. With
    ''' no IPV_Info row for cur_ipadd, the function returns its default False.
    ''' </summary>
    Private Function route_subnetcalforipv6(ByVal cur_ipadd As String) As Boolean
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim temp_ipadd, temp_nxtipadd, subnet As String
        Dim subnet1, subnet2, ipadd, nxtipadd As String
        cmd = New OleDbCommand("SELECT subnet_mask,next_hopip, next_hopmask,ip_fulladd from IPV_Info where ip_fulladd = ?", con)
        cmd.Parameters.AddWithValue("@ip_fulladd", cur_ipadd)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            subnet = reader(0)
            ' Passes unless both next-hop fields are empty or both are 'UA'.
            If (reader(1) <> "" Or reader(2) <> "") And (reader(1) <> "UA" Or reader(2) <> "UA") Then
                nxtipadd = reader(1)
                subnet1 = converttobinary(nxtipadd)
                subnet2 = reader(2)
                ipadd = cur_ipadd
                temp_ipadd = converttobinary(ipadd)
                ' subnet holds text that Left converts to a count. With subnet 64, the first 64
                ' bits are kept, which is the first four groups when each group is four hex
                ' digits.
                temp_ipadd = Left(temp_ipadd, subnet)
                subnet1 = Left(subnet1, subnet2)
                If StrComp(temp_ipadd, subnet1, CompareMethod.Text) = 0 Then
                    route_subnetcalforipv6 = True
                Else
                    route_subnetcalforipv6 = False
                End If
            Else
                route_subnetcalforipv6 = False
            End If
        End If
        reader.Close()
    End Function
    ''' <summary>
    ''' Turns each colon-separated group into four bits per hex digit. Exactly four characters are
    ''' read per group, so '2001:0db8' gives '0010000000000001' followed by '0000110110111000'. A
    ''' trailing '/64' after the last group's four digits is ignored. Input with no colon yields an
    ''' empty string.
    ''' </summary>
    Private Function converttobinary(ByVal ipadd As String) As String
        Dim multi_ipadd() As String
        Dim temp_ipaddstr, temp_bin_ipaddstr, binary_ipaddstr As String
        Dim k As Integer
        Dim char_val As Integer
        binary_ipaddstr = ""
        multi_ipadd = Split(ipadd, ":")
        If UBound(multi_ipadd) > 0 Then
            For k = 0 To UBound(multi_ipadd)
                temp_ipaddstr = multi_ipadd(k)
                ' Each pass takes the first character and then drops it with Right. A group
                ' shorter than four characters sends a negative length to Right on a later pass,
                ' and Right raises ArgumentException for that, so groups must already be padded to
                ' four digits.
                For char_val = 1 To 4
                    temp_bin_ipaddstr = Left(temp_ipaddstr, 1)
                    Select Case temp_bin_ipaddstr
                        ' Digit cases compare as text. Letters match
                        ' in either case. Any other character adds no bits and shortens the
                        ' result.
                        Case 0
                            temp_bin_ipaddstr = "0000"
                            binary_ipaddstr = binary_ipaddstr & temp_bin_ipaddstr
                        Case 1
                            temp_bin_ipaddstr = "0001"
                            binary_ipaddstr = binary_ipaddstr & temp_bin_ipaddstr
                        Case 2
                            temp_bin_ipaddstr = "0010"
                            binary_ipaddstr = binary_ipaddstr & temp_bin_ipaddstr
                        Case 3
                            temp_bin_ipaddstr = "0011"
                            binary_ipaddstr = binary_ipaddstr & temp_bin_ipaddstr
                        Case 4
                            temp_bin_ipaddstr = "0100"
                            binary_ipaddstr = binary_ipaddstr & temp_bin_ipaddstr
                        Case 5
                            temp_bin_ipaddstr = "0101"
                            binary_ipaddstr = binary_ipaddstr & temp_bin_ipaddstr
                        Case 6
                            temp_bin_ipaddstr = "0110"
                            binary_ipaddstr = binary_ipaddstr & temp_bin_ipaddstr
                        Case 7
                            temp_bin_ipaddstr = "0111"
                            binary_ipaddstr = binary_ipaddstr & temp_bin_ipaddstr
                        Case 8
                            temp_bin_ipaddstr = "1000"
                            binary_ipaddstr = binary_ipaddstr & temp_bin_ipaddstr
                        Case 9
                            temp_bin_ipaddstr = "1001"
                            binary_ipaddstr = binary_ipaddstr & temp_bin_ipaddstr
                        Case "A", "a"
                            temp_bin_ipaddstr = "1010"
                            binary_ipaddstr = binary_ipaddstr & temp_bin_ipaddstr
                        Case "B", "b"
                            temp_bin_ipaddstr = "1011"
                            binary_ipaddstr = binary_ipaddstr & temp_bin_ipaddstr
                        Case "C", "c"
                            temp_bin_ipaddstr = "1100"
                            binary_ipaddstr = binary_ipaddstr & temp_bin_ipaddstr
                        Case "D", "d"
                            temp_bin_ipaddstr = "1101"
                            binary_ipaddstr = binary_ipaddstr & temp_bin_ipaddstr
                        Case "E", "e"
                            temp_bin_ipaddstr = "1110"
                            binary_ipaddstr = binary_ipaddstr & temp_bin_ipaddstr
                        Case "F", "f"
                            temp_bin_ipaddstr = "1111"
                            binary_ipaddstr = binary_ipaddstr & temp_bin_ipaddstr
                    End Select
                    temp_ipaddstr = Right(temp_ipaddstr, Len(temp_ipaddstr) - 1)
                Next
            Next
        End If
        converttobinary = binary_ipaddstr
    End Function
    ''' <summary>
    ''' Returns each ip_fulladd of the device named src_dev that is neither empty nor 'UA', joining
    ''' the device table named by rdevtble to IPV_Info on dev_no = ref. The same query runs twice
    ''' because the data reader only moves forward: the first pass counts matches to size the array,
    ''' and the second fills it.
    ''' </summary>
    Private Function fetch_all_srcipaddresses() As String()
        Dim num_items As Integer
        Dim src_ipadd_arr() As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        ' With no match, the result stays a one-element array whose element is Nothing.
        ReDim src_ipadd_arr(0)
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], IPV_Info.ip_fulladd,IPV_Info.next_hopip,IPV_Info.next_hop_dev,IPV_Info.next_hop_intname FROM " & rdevtble & " INNER JOIN IPV_Info ON [" & rdevtble & "].[dev_no]=IPV_Info.ref", con)
        reader = cmd.ExecuteReader
        num_items = 0
        While reader.Read
            If reader(0) = src_dev And reader(1) <> "" And reader(1) <> "UA" Then
                num_items = num_items + 1
            End If
        End While
        reader.Close()
        If num_items > 0 Then ReDim src_ipadd_arr(num_items - 1)
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], IPV_Info.ip_fulladd,IPV_Info.next_hopip,IPV_Info.next_hop_dev,IPV_Info.next_hop_intname FROM " & rdevtble & " INNER JOIN IPV_Info ON [" & rdevtble & "].[dev_no]=IPV_Info.ref", con)
        reader = cmd.ExecuteReader
        num_items = 0
        While reader.Read
            If reader(0) = src_dev And reader(1) <> "" And reader(1) <> "UA" Then
                src_ipadd_arr(num_items) = reader(1)
                num_items = num_items + 1
            End If
        End While
        reader.Close()
        fetch_all_srcipaddresses = src_ipadd_arr
    End Function
    ''' <summary>
    ''' Expands an address that carries a '/' prefix into eight four-digit groups and drops the
    ''' prefix. Input without '/' comes back unchanged.
    ''' </summary>
    Private Function formatipv6add(ByVal ip_add As String) As String
        Dim sub_ipadds(), ip_add_parts() As String
        Dim inst_pos, i As Integer
        Dim complete_ipadd, part_add1, part_add2, part_sum As String
        Dim part_add3 As String
        formatipv6add = ""
        Dim part_add As String = ""
        part_add1 = ""
        part_add2 = ""
        part_add3 = ""
        part_sum = ""
        sub_ipadds = Split(ip_add, "/")
        If UBound(sub_ipadds) > 0 Then
            inst_pos = InStr(sub_ipadds(0), "::")
            If inst_pos = 0 Then
                ' Each group is left-padded with zeros. For example, '2001:db8:0:0:0:0:0:1/64'
                ' becomes '2001:0db8:0000:0000:0000:0000:0000:0001'. A group longer than three
                ' characters, or an empty one, is kept as it is.
                ip_add_parts = Split(sub_ipadds(0), ":")
                If UBound(ip_add_parts) > 0 Then
                    For i = 0 To UBound(ip_add_parts)
                        If Len(ip_add_parts(i)) = 1 Then
                            ip_add_parts(i) = "000" & ip_add_parts(i)
                        ElseIf Len(ip_add_parts(i)) = 2 Then
                            ip_add_parts(i) = "00" & ip_add_parts(i)
                        ElseIf Len(ip_add_parts(i)) = 3 Then
                            ip_add_parts(i) = "0" & ip_add_parts(i)
                        End If
                        part_add = part_add & ip_add_parts(i) & ":"
                    Next i
                End If
                If Len(part_add) > 0 And Len(part_add) = 4 Then
                    part_add = part_add & ":0000:0000:0000"
                ElseIf Len(part_add) > 0 And Len(part_add) = 9 Then
                    part_add = part_add & ":0000:0000"
                ElseIf Len(part_add) > 0 And Len(part_add) = 14 Then
                    part_add = part_add & ":0000"
                End If
                ' Removes the colon appended after the last group.
                part_add = Left(part_add, Len(part_add) - 1)
            ElseIf inst_pos > 0 Then
                Dim cur_ipadd_parts(), part_join As String
                ' Each side of '::' goes through insertzeros. If insertzeros returns four-digit
                ' groups joined by colons, part_sum has 5n - 1 characters for n groups. So length
                ' 4 means one group and seven zero groups are inserted, and length 34 means seven
                ' groups and one zero group is inserted.
                cur_ipadd_parts = Split(sub_ipadds(0), "::")
                part_join = cur_ipadd_parts(0) & ":" & cur_ipadd_parts(1)
                part_add1 = insertzeros(cur_ipadd_parts(0))
                If cur_ipadd_parts(1) <> "" Then
                    part_add2 = insertzeros(cur_ipadd_parts(1))
                End If
                If part_add2 <> "" Then
                    part_sum = part_add1 & ":" & part_add2
                Else
                    part_sum = part_add1
                End If
                If Len(part_sum) = 4 Then
                    part_add3 = ":0000:0000:0000:0000:0000:0000:0000:"
                ElseIf Len(part_sum) = 9 Then
                    part_add3 = ":0000:0000:0000:0000:0000:0000:"
                ElseIf Len(part_sum) = 14 Then
                    part_add3 = ":0000:0000:0000:0000:0000:"
                ElseIf Len(part_sum) = 19 Then
                    part_add3 = ":0000:0000:0000:0000:"
                ElseIf Len(part_sum) = 24 Then
                    part_add3 = ":0000:0000:0000:"
                ElseIf Len(part_sum) = 34 Then
                    part_add3 = ":0000:"
                ElseIf Len(part_sum) = 29 Then
                    part_add3 = ":0000:0000:"
                End If
                ' part_add3 starts and ends with a colon, so it fits between the two sides. When
                ' nothing follows '::', its trailing colon is cut instead. For '2001:db8::/32', if
                ' insertzeros gives '2001:0db8', the length is 9, so six zero groups follow.
                If part_add2 <> "" Then
                    complete_ipadd = part_add1 & part_add3 & part_add2
                    part_add = complete_ipadd
                Else
                    complete_ipadd = part_add1 & part_add3
                    complete_ipadd = Left(complete_ipadd, Len(complete_ipadd) - 1)
                    part_add = complete_ipadd
                End If
            End If
        ElseIf UBound(sub_ipadds) = 0 Then
            part_add = ip_add
        End If
        formatipv6add = part_add
    End Function
End Module
