' Traces a route through MPLS-enabled interfaces from a source interface toward the destination
' address held in module state, reading the device table and interface table named by rdevtble and
' riptbl over the shared OLE DB connection. fetch_nexthopdev_detail_formpls checks the first hop
' and then hands off either to fetch_otheripsformpls or to condfor_l_formpls. condfor_l_formpls
' lists candidate interfaces of the next device and tries them depth-first, last one first. Each
' candidate goes to fetch_therecords_forsrc1_ip_formpls, which follows that interface's recorded
' next hop and tests the following device in fetch_therecords_for_otherip_formpls. Progress is
' kept in the module-level path array and in used_ip, which stops an address being tried twice,
' and the acceptance tests reject addresses equal to ip_current or ip_prev.
Imports AxAcroPDFLib
Imports System.Data.OleDb
Imports System.Data
Imports System.Array

Partial Module modcon

    ''' <summary>
    ''' Returns True only when the first accepted hop is des_ip itself, and False in every other
    ''' case, including when the search continues through condfor_l_formpls. A continued search
    ''' reports its progress through path and other module-level state. The function also writes the
    ''' module-level nexthop_ip, nexthop_mask and current_dev, which later steps read.
    ''' </summary>
    Private Function fetch_nexthopdev_detail_formpls(ByVal srcint_ip As String, ByVal src_ipaddress As String(), ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByVal used_ip As String()) As Boolean
        Dim nexthop_dev, int_name, nexthop_int As String
        Dim devnum_nh As Integer
        Dim mplsenable As Boolean
        Dim dbcmd912 As OleDbCommand
        Dim rs_91 As OleDbDataReader
        nexthop_dev = ""
        int_name = ""
        ' With dev_used_ind = 1, the row for srcint_ip supplies its recorded next hop: address,
        ' device, mask and interface. Otherwise srcint_ip itself is taken as the hop and its own
        ' device becomes nexthop_dev. If no row matches in either mode, the module-level
        ' nexthop_ip keeps its earlier value.
        If dev_used_ind = 1 Then
            dbcmd912 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[next_hopmask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? ", con)
            dbcmd912.Parameters.AddWithValue("@ip", If(srcint_ip, ""))
            rs_91 = dbcmd912.ExecuteReader
            If rs_91.HasRows Then
                rs_91.Read()
                nexthop_dev = rs_91.GetValue(3)
                nexthop_ip = rs_91.GetValue(2)
                nexthop_mask = rs_91.GetValue(6)
                current_dev = rs_91.GetValue(0)
                int_name = rs_91.GetValue(4)
            End If
            rs_91.Close()
        ElseIf dev_used_ind <> 1 Then
            dbcmd912 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[mask], [" & riptbl & "].[int_name] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? ", con)
            dbcmd912.Parameters.AddWithValue("@ip", If(srcint_ip, ""))
            rs_91 = dbcmd912.ExecuteReader
            If rs_91.HasRows Then
                rs_91.Read()
                nexthop_dev = rs_91.GetValue(0)
                nexthop_ip = srcint_ip
                nexthop_mask = rs_91.GetValue(1)
                current_dev = rs_91.GetValue(0)
                int_name = rs_91.GetValue(2)
            End If
            rs_91.Close()
        End If
        Dim k As Integer
        Dim l2_route, l3_route, state_ind As Boolean
        state_ind = 0
        ' UA, NA and empty mark an interface with no usable address, so no lookups are done.
        ' l2_route, state_ind and mplsenable then stay False, and the acceptance test below fails.
        If nexthop_ip <> "UA" And nexthop_ip <> "" And nexthop_ip <> "NA" Then
            nexthop_int = nexthop_ip
            devnum_nh = functoret_devnumfrom_routdevtable(nexthop_dev)
            mplsenable = checkmplsenabled(int_name, devnum_nh, nexthop_dev)
            state_ind = interfaceup_check(nexthop_int)
            ' Outside the dev_used_ind = 1 mode the subnet check is skipped and the layer-2
            ' condition counts as met.
            l2_route = 1
            If dev_used_ind = 1 Then
                l2_route = 0
                l2_route = route_subnetcal(nexthop_int)
            End If
        End If
        l3_route = 1
        ' A hop is accepted only if it is a real address, is neither the current nor the previous
        ' address, passes the subnet check, and is both up and MPLS-enabled.
        If nexthop_ip <> "UA" And nexthop_ip <> "" And nexthop_ip <> "NA" And nexthop_ip <> ip_current And nexthop_ip <> ip_prev And l2_route And state_ind And mplsenable Then
            uip_index = uip_index + 1
            uip_index1 = uip_index1 + 1
            uip_index1 = uip_index1
            ' used_ip records every address tried, while path holds the route in order.
            ReDim Preserve used_ip(uip_index)
            ReDim Preserve path(uip_index1)
            used_ip(uip_index) = nexthop_ip
            path(uip_index1) = nexthop_ip
            If nexthop_ip = des_ip Then
                Return 1
            Else
                ' When fetch_otheripsformpls succeeds, the next device's area data becomes the
                ' current area data. Otherwise the device's interfaces are expanded, with k from
                ' function_toreturn_levels_formpls giving the number of candidate slots.
                If fetch_otheripsformpls(nexthop_dev) Then
                    int_area_num = nxt_int_area_num
                    int_area_type = nxt_int_area_type
                    con_to_backbone = nxt_con_to_backbone
                Else
                    k = function_toreturn_levels_formpls(nexthop_dev)
                    Call condfor_l_formpls(k, nexthop_dev, uip_index, uip_index1, used_ip)
                End If
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Collects candidate exit interfaces of nexthop_dev and explores them depth-first, last
    ''' collected first, trimming path when a branch is rejected. l must be at least the number of
    ''' qualifying rows, because ipaddress1 is sized to l entries.
    ''' </summary>
    Private Sub condfor_l_formpls(ByVal l As Integer, ByVal nexthop_dev As String, ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByVal used_ip As String())
        Dim rs_91 As OleDbDataReader
        Dim mpls_nexthop1, ip_found1 As Boolean
        Dim ip_temp, int_name1 As String
        Dim nb_match, i1, rem_tptr, tptr As Integer
        Dim l2_route1 As Boolean
        Dim ipaddress1() As String
        Dim total_path As Integer = 0
        ip_found1 = 0
        int_name1 = ""
        l2_route1 = True
        ReDim ipaddress1(0)
        Dim dbcmd91 As OleDbCommand
        Dim detail_nexthop, store_rec, split_st As String
        Dim arr_storerec() As String
        If l > 0 Then
            store_rec = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_name], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[ip] <> ? "
            detail_nexthop = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_name],[" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[ip] <> ? "
            dbcmd91 = New OleDbCommand(detail_nexthop, con)
            dbcmd91.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
            dbcmd91.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
            rs_91 = dbcmd91.ExecuteReader
            rs_91.Close()
            Dim nexthop_ip1 As String
            Dim state_ind As Boolean
            Dim devno As Integer
            ReDim Preserve ipaddress1(l - 1)
            i1 = 0
            dbcmd91 = New OleDbCommand(store_rec, con)
            dbcmd91.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
            dbcmd91.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
            rs_91 = dbcmd91.ExecuteReader
            While rs_91.Read
                state_ind = 0
                If (rs_91.GetValue(1) <> "") And (rs_91.GetValue(1) <> "UA") Then
                    nexthop_ip1 = rs_91.GetValue(1)
                    int_name1 = rs_91.GetValue(2)
                    devno = functoret_devnumfrom_routdevtable(rs_91.GetValue(0))
                    mpls_nexthop1 = checkmplsenabled(int_name1, devno, rs_91.GetValue(0))
                    state_ind = interfaceup_check(nexthop_ip1)
                End If
                ' A row becomes a candidate unless it is one of the following: the interface just
                ' entered through (module-level nexthop_ip), blank, UA, Unassigned in any case,
                ' ip_current, ip_prev, or a loopback interface. InStr returns 0 when LOOPBACK is
                ' absent, which equals Nothing for an Integer.
                If (rs_91.GetValue(1) <> nexthop_ip And (rs_91.GetValue(1) <> "UA" And rs_91.GetValue(1) <> "") And StrComp(rs_91.GetValue(1), "Unassigned", Microsoft.VisualBasic.CompareMethod.Text) <> 0 And rs_91.GetValue(1) <> ip_current And rs_91.GetValue(1) <> ip_prev) AndAlso InStr(UCase(int_name1), "LOOPBACK") = Nothing Then
                    ipaddress1(i1) = rs_91.GetValue(1)
                    i1 = i1 + 1
                End If
            End While
            ' nb_match is the index of the last candidate, so -1 means none were found and the
            ' search loop is skipped.
            nb_match = i1 - 1
            rs_91.Close()
        Else
            nb_match = -1
            ' With no levels, path is reset to a single empty slot, which the append logic below
            ' treats as free.
            ReDim path(0)
            uip_index1 = 0
        End If
        While nb_match >= 0
            ip_temp = ipaddress1(nb_match)
            While nb_match >= 0
                ip_temp = ipaddress1(nb_match)
                ' An address already in used_ip was explored before, so the route is not extended.
                ' Instead path is cut back to just before that address, or to one empty slot if
                ' the address came first, and the next lower candidate is tried.
                For tptr = 0 To UBound(used_ip)
                    If ip_temp = used_ip(tptr) Then
                        ip_found1 = 1
                        Exit For
                    End If
                Next tptr
                If ip_found1 Then
                    ip_found1 = 0
                    For rem_tptr = 0 To UBound(path)
                        If path(rem_tptr) = ip_temp Then
                            If rem_tptr > 0 Then
                                ReDim Preserve path(rem_tptr - 1)
                            Else
                                ReDim path(0)
                            End If
                            Exit For
                        End If
                    Next
                    nb_match = nb_match - 1
                Else
                    uip_index = uip_index + 1
                    If path(UBound(path)) <> "" Then
                        total_path = UBound(path) + 1
                    Else
                        total_path = UBound(path)
                    End If
                    ReDim Preserve used_ip(uip_index)
                    ReDim Preserve path(total_path)
                    used_ip(uip_index) = ip_temp
                    path(total_path) = ip_temp
                    ' l2_route1 is always True here, so the inner loop stops after the first new
                    ' candidate and that candidate is followed before any other.
                    If l2_route1 Then Exit While
                End If
            End While
            If nb_match >= 0 Then
                split_st = fetch_therecords_forsrc1_ip_formpls(ip_temp, used_ip, uip_index, nb_match, ipaddress1)
                If Not split_st = "" Then
                    arr_storerec = Split(split_st, "#")
                    nb_match = arr_storerec(0)
                    ReDim Preserve ipaddress1(nb_match)
                    ipaddress1(nb_match) = arr_storerec(1)
                End If
            End If
        End While
        If nb_match > 0 Then
            Call condfor_kgreaterthanzero(ipaddress1, nb_match, used_ip, nexthop_dev, uip_index)
        End If
        ReDim ipaddress1(0)
        uip_index = uip_index + 1
    End Sub

    ''' <summary>
    ''' Looks up the device that owns ipaddress(k + 1), then scans ipaddress from index k upward for
    ''' the first address on a different device, whose name ends up in int_name. k + 1 must be a
    ''' valid index of ipaddress.
    ''' </summary>
    Private Sub condfor_kgreaterthanzero_formpls(ByVal ipaddress As String(), ByVal k As Integer, ByVal used_ip As String(), ByVal nexthop_dev As String, ByVal uip_index As Integer)
        Dim int_name As String
        Dim rs_91 As OleDbDataReader
        Dim dbcmd91 As OleDbCommand
        Dim old_int_dev As String = ""
        Dim new_int_dev As String
        Dim nb As Integer
        Dim ip_i As String = ipaddress(k + 1)
        dbcmd91 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ?", con)
        dbcmd91.Parameters.AddWithValue("@ip", If(ip_i, ""))
        rs_91 = dbcmd91.ExecuteReader
        If rs_91.HasRows Then
            rs_91.Read()
            old_int_dev = rs_91.GetValue(0)
        End If
        rs_91.Close()
        For nb = k To UBound(ipaddress)
            new_int_dev = ipaddress(nb)
            dbcmd91 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ?", con)
            dbcmd91.Parameters.AddWithValue("@ip", If(new_int_dev, ""))
            rs_91 = dbcmd91.ExecuteReader
            If rs_91.HasRows Then
                rs_91.Read()
                If old_int_dev <> rs_91.GetValue(0) Then
                    int_name = rs_91.GetValue(0)
                    Exit For
                End If
            End If
            rs_91.Close()
        Next nb
        Dim nexthop_dev1 As String = int_name
    End Sub


    ''' <summary>
    ''' Follows the recorded next hop of candidate interface src1_ip. If the hop qualifies, it is
    ''' appended to used_ip and path and the search continues into the next device, and the result
    ''' of fetch_therecords_for_otherip_formpls is returned. Otherwise an empty string is returned.
    ''' </summary>
    Private Function fetch_therecords_forsrc1_ip_formpls(ByVal src1_ip As String, ByVal used_ip As String(), ByVal uip_index As Integer, ByVal k As Integer, ByVal ipaddress As String()) As String
        Dim detailed_rec, nexthop_dev, nexthop_ip, nexthop_int, nexthop_maskip As String
        Dim state_ind, route_check, route_check1, loop_ind, mplsenable, l2_route As Boolean
        Dim devnum_nh, nb, i As Integer
        Dim dbcmd91 As OleDbCommand
        Dim rs_91 As OleDbDataReader
        Dim total_path As Integer
        detailed_rec = ""
        nexthop_dev = ""
        nexthop_ip = ""
        nexthop_maskip = ""
        Dim get_basic, get_ip As String
        get_basic = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_name], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[next_hopmask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? "
        get_ip = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_name], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[next_hopmask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? "
        dbcmd91 = New OleDbCommand(get_ip, con)
        dbcmd91.Parameters.AddWithValue("@ip", If(src1_ip, ""))
        rs_91 = dbcmd91.ExecuteReader
        rs_91.Close()
        dbcmd91 = New OleDbCommand(get_basic, con)
        dbcmd91.Parameters.AddWithValue("@ip", If(src1_ip, ""))
        rs_91 = dbcmd91.ExecuteReader
        If rs_91.HasRows Then
            rs_91.Read()
            state_ind = 0
            nexthop_dev = rs_91.GetValue(4)
            nexthop_ip = rs_91.GetValue(3)
            nexthop_maskip = rs_91("next_hopmask")

            If nexthop_ip <> "" And nexthop_ip <> "UA" Then
                nexthop_int = nexthop_ip
                state_ind = interfaceup_check(nexthop_int)
                devnum_nh = functoret_devnumfrom_routdevtable(nexthop_dev)
                ' MPLS is checked on the next hop's interface name (column 5) on the next hop
                ' device, not on src1_ip's own interface.
                mplsenable = checkmplsenabled(rs_91.GetValue(5), devnum_nh, nexthop_dev)
            End If
        End If
        rs_91.Close()
        route_check1 = False
        ' route_check1 and route_check flag a next hop that lands back on an interface of the
        ' current or the source device, which would turn the route back on itself. Both arrays
        ' must be dimensioned before this runs.
        For i = 0 To UBound(current_dev_int)
            If nexthop_ip = current_dev_int(i) Then
                route_check1 = True
                Exit For
            End If
        Next
        route_check = False
        For nb = 0 To UBound(source_dev_int)
            If nexthop_ip = source_dev_int(nb) Then
                route_check = True
                Exit For
            End If
        Next
        If nexthop_ip <> "UA" And nexthop_ip <> "" And nexthop_ip <> "NA" Then
            ' loop_ind is set only for a real next hop and otherwise stays False, which blocks
            ' acceptance.
            loop_ind = route_subnetcal(src1_ip)
        End If
        If nexthop_ip <> "UA" And nexthop_ip <> "" And nexthop_ip <> "NA" And nexthop_ip <> ip_current And nexthop_ip <> ip_prev And route_check1 = 0 And route_check = 0 And loop_ind And state_ind And mplsenable Then
            uip_index = uip_index + 1
            If path(UBound(path)) <> "" Then
                total_path = UBound(path) + 1
            Else
                total_path = UBound(path)
            End If
            ReDim Preserve used_ip(uip_index)
            ReDim Preserve path(total_path)
            used_ip(uip_index) = nexthop_ip
            path(total_path) = nexthop_ip
            l2_route = l2_routechecking2(nexthop_ip)
            detailed_rec = fetch_therecords_for_otherip_formpls(nexthop_ip, nexthop_dev, l2_route, used_ip, ipaddress, k, nexthop_maskip, uip_index)
        ElseIf nexthop_ip <> "UA" And nexthop_ip <> "" And nexthop_ip <> "NA" Then
            k = k - 1
            total_path = UBound(path) - 1
            ReDim Preserve path(total_path)
        End If

        Return detailed_rec
    End Function

    ''' <summary>
    ''' Scans every interface of nexthop_dev1, and a row whose address equals des_ip while MPLS is
    ''' enabled completes the route through calculatepath. Otherwise the results of
    ''' condfor_l_check1_formpls and condfor_l_check2_formpls decide what is returned.
    ''' </summary>
    Private Function fetch_therecords_for_otherip_formpls(ByVal nexthop_ip1 As String, ByVal nexthop_dev1 As String, ByVal l2_route As Boolean, ByVal used_ip As String(), ByVal ipaddress As String(), ByVal k As Integer, ByVal nexthop_mask1 As String, ByVal uip_index As Integer) As String
        Dim l3_route, state_ind As Boolean
        Dim devnum_nh As Integer
        Dim nb_match As Integer
        Dim get_basic1, get_basic As String
        ' get_basic1 carries the device name inside the SQL text and is passed as a ready query
        ' string to both check functions, whereas get_basic binds the name as a parameter.
        get_basic1 = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_name],[" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = '" & nexthop_dev1 & "' "
        get_basic = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_name], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? "
        Dim rs_91 As OleDbDataReader
        Dim dbcmd91 As OleDbCommand
        dbcmd91 = New OleDbCommand(get_basic, con)
        dbcmd91.Parameters.AddWithValue("@dev_name", If(nexthop_dev1, ""))
        rs_91 = dbcmd91.ExecuteReader
        Dim mpls_nexthop As Boolean
        Dim int_ip, nexthop_int As String
        Dim MYret As String
        While rs_91.Read
            state_ind = 0
            ' int_ip and mpls_nexthop keep the values from the last row with a real address, and
            ' these are the values passed on after the loop.
            If (rs_91.GetValue(1) <> "") And (rs_91.GetValue(1) <> "UA") Then
                int_ip = rs_91.GetValue(1)
                nexthop_int = rs_91.GetValue(2)
                devnum_nh = functoret_devnumfrom_routdevtable(rs_91.GetValue(0))
                mpls_nexthop = checkmplsenabled(nexthop_int, devnum_nh, rs_91.GetValue(0))
                state_ind = interfaceup_check(int_ip)
            End If
            ' The reader is closed before calculatepath runs. Exit Function then returns Nothing,
            ' which the caller's comparison with "" treats as an empty result.
            If rs_91.GetValue(1) = des_ip And mpls_nexthop Then
                rs_91.Close()
                Call calculatepath()
                Exit Function
            End If
        End While
        nb_match = condfor_l_check1_formpls(get_basic1, int_ip, used_ip, mpls_nexthop)
        MYret = condfor_l_check2_formpls(nb_match, get_basic1, ipaddress, int_ip, used_ip, k, nexthop_dev1, nexthop_mask1, l3_route, uip_index, mpls_nexthop)
        fetch_therecords_for_otherip_formpls = MYret
    End Function
End Module
