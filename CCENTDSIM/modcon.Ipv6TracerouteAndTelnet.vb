' Handles the simulator's IPv6 traceroute and telnet commands by querying the device and address
' tables over the shared connection `con` and writing the text shown to the user into `response`
' (and sometimes `prompt`). Traceroute picks source and destination, returns a one-hop answer when
' the destination is local or loopback, and otherwise runs the path finder, which fills
' `all_paths` and `all_paths_ind`, before printing each hop. Telnet resolves a typed name or takes
' a dotted address and builds a list of candidate addresses. It tries `route_telnet` on each
' candidate from the right starting device and stops at the first success. Both features work
' through module-level state such as `src_dev`, `start_dev`, `des_ip`, `ip_current` and
' `ping_success`, so callers must not expect those values to survive a call.
Partial Module modcon

#Region " Route Trace Implementation"

#Region "Route Trace for IPV6"
    ''' <summary>
    ''' Returns True when a route can be reported, with the text in `response`, and False when no
    ''' path reaches `des_ip`.
    ''' </summary>
    Private Function routetrace_foripv6() As Boolean
        Dim cm As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim counter, ndevind As Integer
        Dim master_dev As String
        Dim nhip, master_ip As String
        Dim msg, routingmode As String
        Dim host As String
        ' The command text is split on single spaces, so the target host is taken as the third
        ' token (index 2).
        Dim param() = Split(query_rec, " ")
        host = param(2)
        ' Only "::1" bypasses `format_nxthopipv6addr`; the loopback test further down also accepts
        ' the expanded spellings.
        If host <> "::1" Then
            des_ip = format_nxthopipv6addr(host)
        Else
            des_ip = host
        End If
        start_dev = deviceused
        src_dev = deviceused
        Dim flg As Boolean
        flg = False
        ' A device id of 3 switches the trace to start from a master device, and routing is
        ' treated as enabled whatever the current device's IPv6 routing mode is.
        ndevind = fetch_deviceid(start_dev)

        routingmode = fndipv6routingmode(deviceused)

        If ndevind = 3 Then
            routingmode = "enable"
            master_dev = functoret_masterdev_foripv6route()
            start_dev = master_dev
            src_dev = master_dev
            master_ip = functoret_masterip_foripv6route()
            ' In both branches a master address that is neither empty nor "UA" replaces the
            ' destination parsed from the command.
            If master_ip <> "" And master_ip <> "UA" Then
                des_ip = master_ip
            End If
        Else
            master_ip = functoret_masterip_foripv6route()
            If master_ip <> "" And master_ip <> "UA" Then
                des_ip = master_ip
            End If
        End If

        ' Pairs each device name with its full IPv6 addresses so the loop can tell whether the
        ' destination belongs to the starting device.
        cm = New OleDb.OleDbCommand("select [" & rdevtble & "].[dev_name],IPV_Info.ip_fulladd from " & rdevtble & " inner join IPV_Info on [" & rdevtble & "].[dev_no]=IPV_Info.ref", con)


        dr = cm.ExecuteReader()
        While dr.Read()
            ' A destination owned by the start device answers as a single hop, but only when
            ' routing is enabled and the address is not the "UA" placeholder.
            If (dr(1) = des_ip And dr(0) = start_dev And dr(1) <> "UA" And routingmode = "enable") Then
                response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Tracing route to  " & des_ip & " 1000 msec 8 msec 4 msec"
                flg = True
                dr.Close()
                Return flg
            ElseIf (des_ip = "::1" Or des_ip = "0000:0000:0000:0000:0000:0000:0000:0001" Or des_ip = "0:0:0:0:0:0:0:1") Then
                response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Tracing route to  " & des_ip & " 1000 msec 8 msec 4 msec"
                flg = True
                dr.Close()
                Return flg
            End If
        End While
        dr.Close()
        ' The path arrays are reset to one slot each, with the first segment boundary at 0, before
        ' `pathfind_foripv6` fills them.
        ReDim all_paths_ind(0)
        all_paths_ind(0) = 0
        ReDim all_paths(0)
        pathfind_foripv6()
        ' The returned value is the first index to print; it is converted implicitly to the loop
        ' start below.
        msg = alternate_pathexist_fortraceroot()
        ' `leaset_path_end` is set from the second entry of `all_paths_ind`; if it stays at 0 or
        ' below, the trace reports failure.
        If leaset_path_end > 0 Then
            If UBound(all_paths) > 0 Then
                ' Hops are appended to whatever `response` already holds and numbered from one, so
                ' stored index 0 prints as hop 1.
                For counter = msg To leaset_path_end
                    response = response & vbCrLf & (counter + 1) & " " & all_paths(counter) & " " & ",1000 msec 8 msec 4 msec"
                    flg = True
                Next
            End If
            ' The header is prepended only when at least one hop line was written, which keeps a
            ' bare header from appearing on failure.
            If flg = True Then
                nhip = vbCrLf & "Type escape sequence to abort." & vbCrLf & _
                "Tracing route to " & des_ip & ", 1000 msec 8 msec 4 msec "
                response = nhip & response
            End If
        Else
            flg = False
        End If
        Return flg
    End Function
#End Region

#Region "Alternate Path Functionality Implementation"
    ''' <summary>
    ''' Same walk as `alternate_pathexist_fortraceroot`, but it reruns `pathfind_foripv4mpls` for
    ''' each hop instead of the IPv6 path finder.
    ''' </summary>
    Private Function alternate_pathexist_fortraceroot1() As String
        Dim loop1, counter As Integer
        ' `all_paths_ind` holds segment start positions in `all_paths`; segment `loop1` spans from
        ' `all_paths_ind(loop1 - 1)` up to `all_paths_ind(loop1) - 1`.
        For loop1 = 1 To UBound(all_paths_ind)
            ' Walks the segment backwards two entries at a time, starting two before its end; with
            ' boundaries {0, 6} the counter visits 4, 2 and 0.
            For counter = all_paths_ind(loop1) - 2 To all_paths_ind(loop1 - 1) Step -2
                ip_prev = ""
                path_intiindex = all_paths_ind(loop1 - 1)
                ' The destination itself is never used as a pivot; `ip_next` is the entry right
                ' after the pivot.
                If all_paths(counter) <> des_ip Then
                    ip_current = all_paths(counter)
                    currentip_index = counter
                    ip_next = all_paths(counter + 1)
                    ' `ip_prev` is filled only when the pivot is past the segment start, so the
                    ' first hop of a segment has no predecessor.
                    If counter > all_paths_ind(loop1 - 1) And counter > 0 Then
                        If all_paths(counter - 1) <> des_ip Then
                            ip_prev = all_paths(counter - 1)

                        End If
                    End If

                    pathfind_foripv4mpls()
                End If
            Next
            ' Setting the loop variable to the upper bound makes the outer loop end after its
            ' first pass, so only the first segment is walked.
            loop1 = UBound(all_paths_ind)
        Next
        ' The pivot globals are cleared so later path searches do not see the last hop's values.
        ip_next = ""
        ip_prev = ""
        ip_current = ""

        ' Returns the first segment's start, and `leaset_path_end` becomes the last index before
        ' the second boundary; with boundaries {0, 6} that gives 0 and 5.
        alternate_pathexist_fortraceroot1 = all_paths_ind(0)

        If UBound(all_paths_ind) > 0 Then
            leaset_path_end = CInt(all_paths_ind(1) - 1)
        End If

    End Function

    ''' <summary>
    ''' Revisits each hop of the first path found and reruns `pathfind_foripv6` around it through
    ''' `ip_current`, `ip_prev` and `ip_next`, then reports the span of the first path.
    ''' </summary>
    Private Function alternate_pathexist_fortraceroot() As String
        Dim loop1, counter As Integer
        For loop1 = 1 To UBound(all_paths_ind)
            ' With boundaries {0, 6} the counter visits 4, 2 and 0, so each pivot's next hop sits
            ' at the following odd index.
            For counter = all_paths_ind(loop1) - 2 To all_paths_ind(loop1 - 1) Step -2
                ip_prev = ""
                path_intiindex = all_paths_ind(loop1 - 1)
                If all_paths(counter) <> des_ip Then
                    ip_current = all_paths(counter)
                    currentip_index = counter
                    ip_next = all_paths(counter + 1)
                    If counter > all_paths_ind(loop1 - 1) And counter > 0 Then
                        If all_paths(counter - 1) <> des_ip Then
                            ip_prev = all_paths(counter - 1)
                        End If
                    End If
                    ' The path finder reads the pivot globals set just above and may append
                    ' further entries to `all_paths` and `all_paths_ind`.
                    pathfind_foripv6()
                End If
            Next
            ' Forces the outer loop to end after the first segment.
            loop1 = UBound(all_paths_ind)
        Next
        ip_next = ""
        ip_prev = ""
        ip_current = ""
        ' The return value is the print start used by `routetrace_foripv6`; `leaset_path_end` is
        ' its print end.
        alternate_pathexist_fortraceroot = all_paths_ind(0)
        If UBound(all_paths_ind) > 0 Then
            leaset_path_end = CInt(all_paths_ind(1) - 1)
        End If
    End Function
#End Region

#End Region

#Region "Telnet Implementation"
    ''' <summary>
    ''' Entry point for telnet: the second token of the command is the target, treated as a host
    ''' name when it has no dot and as an address otherwise.
    ''' </summary>
    Private Sub procfor_telnet()
        Dim ddpos As Integer
        Dim host, address As String
        Dim param() = Split(query_rec, " ")
        address = param(1)
        host = param(1)
        ' `InStr` returns 0 when there is no dot, which is what marks the input as a name rather
        ' than a dotted address.
        ddpos = InStr(address, ".")
        If ddpos = 0 Then
            host = hostname_resolve(host)
            Dim devno As Integer
            ping_success = False
            devno = 0
            ' `hostname_resolve` yields a column name that is used as the device name; id 2 takes
            ' the switch route, which reads its address from the variables table instead of the IP
            ' table.
            devno = fetch_deviceid(host)
            If devno = 2 Then
                condfor_telnetwhen_devind_istwo(host)
            Else
                condfor_telnetwhen_devind_isnot_two(host)
            End If
        Else
            procfor_telnet_whenipaddresstyped(address)
        End If
    End Sub
    ''' <summary>
    ''' Looks up the named device's addresses, then tries to reach one of them, either by going
    ''' through each listed master router or directly from the current device.
    ''' </summary>
    Private Sub condfor_telnetwhen_devind_isnot_two(ByVal host_name As String)
        Dim cm As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim ip_address As String
        Dim mstip As String
        Dim flg As Boolean
        Dim mast() As String
        Dim switch_mast() As String
        ReDim mast(0)
        ReDim switch_mast(0)
        ' The host name is bound as a parameter and the table names are spliced into the text;
        ' each row joins the device to one of its addresses.
        cm = New OleDb.OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
        cm.Parameters.AddWithValue("?", If(host_name, ""))
        dr = cm.ExecuteReader
        flg = False
        While (dr.Read())
            ' Empty and "UA" addresses are skipped, and `flg` records that at least one usable
            ' address existed.
            If (dr(1) <> "" And dr(1) <> "UA") Then
                ip_address = dr(1)
                flg = True
                Dim ind, ind1, ind2 As Integer
                ' When the current device is not the router type (1), every router from
                ' `mast_rout_lookup` becomes the source in turn; if that list is empty, no attempt
                ' is made and `ping_success` keeps its earlier False.
                If dev_used_ind <> 1 Then
                    mast = mast_rout_lookup()
                    If UBound(mast) > 0 Then
                        mstip = ip_address
                        For ind = 1 To UBound(mast)
                            src_dev = mast(ind)
                            start_dev = mast(ind)
                            ip_address = mstip
                            ' `mast_lookup` maps the target address to the addresses that stand
                            ' for it from this source; with no match, the original address is
                            ' tried directly.
                            switch_mast = mast_lookup(ip_address)
                            If UBound(switch_mast) > 0 Then
                                For ind1 = 1 To UBound(switch_mast)
                                    ip_address = switch_mast(ind1)

                                    ping_success = route_telnet(ip_address)
                                    If ping_success = True Then
                                        Exit For
                                    End If
                                Next
                            Else
                                ping_success = route_telnet(ip_address)
                            End If
                            ' The first success stops the router loop, so `src_dev` and
                            ' `start_dev` stay on the router that worked until they are cleared at
                            ' the end.
                            If ping_success Then Exit For
                        Next
                    End If
                Else
                    ' On a router the current device is the source and no master list is
                    ' consulted.
                    src_dev = deviceused
                    start_dev = deviceused
                    mstip = ip_address
                    switch_mast = mast_lookup(ip_address)
                    If UBound(switch_mast) > 0 Then
                        For ind2 = 1 To UBound(switch_mast)
                            ip_address = switch_mast(ind2)
                            ping_success = route_telnet(ip_address)
                            If ping_success = True Then
                                Exit For
                            End If
                        Next
                    Else
                        ping_success = route_telnet(ip_address)
                    End If
                End If
            End If
            ' Later address rows for the same host are tried only while every earlier one has
            ' failed.
            If ping_success Then Exit While
        End While
        dr.Close()
        ' The failure text covers both an unknown or unaddressed host and an unreachable one; the
        ' prompt is reset only for device types 1 and 3.
        If Not flg Or Not ping_success Then
            response = "% Unrecognized host or address, or protocol not running."
            If dev_used_ind = 1 Then
                prompt = "#"
            ElseIf dev_used_ind = 3 Then
                prompt = ":"
            End If
        End If

        ' Source and start devices are cleared so the next command does not inherit this attempt's
        ' route context.
        src_dev = ""
        start_dev = ""

    End Sub
    ''' <summary>
    ''' The variables table keeps one column per device, so the switch's address is the value under
    ''' the column named after the host in the first matching row; an unmatched name returns an
    ''' empty string.
    ''' </summary>
    Private Function functo_ret_switchipaddress(ByVal host_name As String) As String
        Dim ip_add As String
        Dim cm As OleDb.OleDbDataAdapter
        Dim sw_table As System.Data.DataTable
        ip_add = ""
        sw_table = New DataTable
        cm = New OleDb.OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'FastEthernet1_ip_address' ", con)
        cm.Fill(sw_table)
        For Each row As DataRow In sw_table.Rows
            For Each col As DataColumn In sw_table.Columns
                If col.ColumnName = host_name Then
                    ip_add = CStr(row(col))
                    Exit For
                End If
            Next
            ' Only the first row is examined, whichever column matched.
            Exit For
        Next
        functo_ret_switchipaddress = ip_add
    End Function
    Private Function functo_ret_switchmaskaddress(ByVal host_name As String) As String
        Dim mask_add As String
        Dim cm As OleDb.OleDbDataAdapter
        Dim sw_table As System.Data.DataTable
        mask_add = ""
        sw_table = New DataTable
        cm = New OleDb.OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'FastEthernet1_dec_mask' ", con)
        cm.Fill(sw_table)
        For Each row As DataRow In sw_table.Rows
            For Each col As DataColumn In sw_table.Columns
                If col.ColumnName = host_name Then
                    mask_add = CStr(row(col))
                    Exit For
                End If
            Next
            Exit For
        Next
        functo_ret_switchmaskaddress = mask_add
    End Function
    ''' <summary>
    ''' Returns True only when the stored shutdown setting for the host's column is exactly "up"; a
    ''' missing column or any other value gives False.
    ''' </summary>
    Private Function functo_ret_switch_interfacestate(ByVal host_name As String) As Boolean
        Dim cm As OleDb.OleDbDataAdapter
        Dim sw_table As System.Data.DataTable
        Dim int_status As String
        Dim return_bool As Boolean
        int_status = ""
        sw_table = New DataTable
        return_bool = False
        cm = New OleDb.OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'FastEthernet1_shutdown' ", con)
        cm.Fill(sw_table)
        For Each row As DataRow In sw_table.Rows
            For Each col As DataColumn In sw_table.Columns
                If col.ColumnName = host_name Then
                    int_status = CStr(row(col))
                    Exit For
                End If
            Next
            Exit For
        Next
        If int_status = "up" Then
            return_bool = True
        End If
        functo_ret_switch_interfacestate = return_bool
    End Function
    ''' <summary>
    ''' Same reachability search as the non-switch variant, but the single address comes from the
    ''' switch's variables column rather than from the IP table.
    ''' </summary>
    Private Sub condfor_telnetwhen_devind_istwo(ByVal host_name As String)
        Dim ip_add As String
        Dim mstip As String
        Dim flg As Boolean
        Dim mast() As String
        Dim switch_mast() As String
        ReDim mast(0)
        ReDim switch_mast(0)
        ip_add = functo_ret_switchipaddress(host_name)
        ' "UA" and "Unassigned" (compared case-insensitively) count as no address, which leads to
        ' the failure message.
        If ip_add <> "" And ip_add <> "UA" And StrComp(ip_add, "Unassigned", CompareMethod.Text) <> 0 Then
            flg = True
            Dim ind, ind1, ind2 As Integer
            If dev_used_ind <> 1 Then
                mast = mast_rout_lookup()
                If UBound(mast) > 0 Then
                    mstip = ip_add
                    For ind = 1 To UBound(mast)
                        src_dev = mast(ind)
                        start_dev = mast(ind)
                        ip_add = mstip
                        switch_mast = mast_lookup(ip_add)
                        If UBound(switch_mast) > 0 Then
                            For ind1 = 1 To UBound(switch_mast)
                                ip_add = switch_mast(ind1)
                                ping_success = route_telnet(ip_add)
                                If ping_success = True Then
                                    Exit For
                                End If
                            Next
                        Else
                            ping_success = route_telnet(ip_add)
                        End If
                        If ping_success Then Exit For
                    Next
                End If
            Else
                src_dev = deviceused
                start_dev = deviceused
                mstip = ip_add
                switch_mast = mast_lookup(ip_add)
                If UBound(switch_mast) > 0 Then
                    For ind2 = 1 To UBound(switch_mast)
                        ip_add = switch_mast(ind2)
                        ping_success = route_telnet(ip_add)
                        If ping_success = True Then
                            Exit For
                        End If
                    Next
                Else
                    ping_success = route_telnet(ip_add)
                End If
            End If

        End If
        ' `ping_success` was set False by `procfor_telnet` before this call, so an empty master
        ' list also ends here.
        If Not flg Or Not ping_success Then
            response = "% Unrecognized host or address, or protocol not running."
            If dev_used_ind = 1 Then
                prompt = "#"
            ElseIf dev_used_ind = 3 Then
                prompt = ":"
            End If
        End If

        src_dev = ""
        start_dev = ""

    End Sub
    ''' <summary>
    ''' Returns a 1-based list with an empty slot at index 0, so `UBound` &gt; 0 means at least one
    ''' match; for example, two matching rows where one belongs to another NAT-enabled device give
    ''' an upper bound of 1.
    ''' </summary>
    Private Function mast_lookup(ByVal ip_add As String) As String()
        Dim cm As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim compare_dr As OleDb.OleDbDataReader
        Dim ct_compare As Integer
        Dim ret_val() As String
        Dim dev_name, eth_ip As String
        ReDim ret_val(0)
        ret_val(0) = ""
        Dim ignore_if_nat As Boolean
        cm = New OleDb.OleDbCommand("SELECT * from eth_iplist where sub_ip = ? ", con)
        cm.Parameters.AddWithValue("?", If(ip_add, ""))
        dr = cm.ExecuteReader
        ct_compare = 1
        While (dr.Read())
            ' The first column of `eth_iplist` holds the candidate address; it is used to find the
            ' owning device and is also what gets returned.
            eth_ip = (CStr(dr(0)))
            cm = New OleDb.OleDbCommand("SELECT [" & rdevtble & "].[dev_name] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ?  ", con)
            cm.Parameters.AddWithValue("?", If(eth_ip, ""))
            compare_dr = cm.ExecuteReader()
            dev_name = ""
            If compare_dr.HasRows = True Then
                compare_dr.Read()
                dev_name = (compare_dr(0))
            End If
            compare_dr.Close()
            ' A device with no NAT row is treated as not using NAT.
            cm = New OleDb.OleDbCommand("SELECT nat_status FROM " & tbl_nat_dev & " where dev_name = ?  ", con)
            cm.Parameters.AddWithValue("?", If(dev_name, ""))
            compare_dr = cm.ExecuteReader()
            ignore_if_nat = False
            If compare_dr.HasRows = True Then
                compare_dr.Read()
                ignore_if_nat = (compare_dr(0))
            End If
            compare_dr.Close()
            ' A NAT-enabled owner is kept only when it is the current source device, so a route
            ' through another device's NAT address is not offered.
            If ignore_if_nat = False Or dev_name = src_dev Then
                ReDim Preserve ret_val(ct_compare)
                ret_val(ct_compare) = (CStr(dr(0)))
                ct_compare = ct_compare + 1
            End If
        End While
        dr.Close()
        mast_lookup = ret_val
    End Function
    ''' <summary>
    ''' Lists the fourth column of each `sw_riplist` row whose `sub_dev` is the current device, as a
    ''' 1-based array with an empty slot 0; these names become the source devices for telnet
    ''' attempts.
    ''' </summary>
    Private Function mast_rout_lookup() As String()
        Dim cm As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim ct_compare As Integer
        Dim ret_val() As String
        ReDim ret_val(0)
        ret_val(0) = ""
        cm = New OleDb.OleDbCommand("SELECT * from sw_riplist where sub_dev = ? ", con)
        cm.Parameters.AddWithValue("?", If(deviceused, ""))
        dr = cm.ExecuteReader

        ct_compare = 1
        While (dr.Read())
            ReDim Preserve ret_val(ct_compare)
            ret_val(ct_compare) = (CStr(dr(3)))
            ct_compare = ct_compare + 1
        End While
        dr.Close()
        mast_rout_lookup = ret_val
    End Function
    ''' <summary>
    ''' Finds which device column of the hostname row holds the given name and returns that column's
    ''' name, or Nothing when no column matches.
    ''' </summary>
    Private Function hostname_resolve(ByVal host_name1 As String) As String
        Dim cm As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        cm = New OleDb.OleDbCommand("select * from " & rvblestble & " where Config_Variable = 'hostname'  ", con)
        dr = cm.ExecuteReader()
        dr.Read()
        hostname_resolve = Nothing
        Dim ct_count, i As Integer
        ct_count = dr.FieldCount()
        ' In the router variables table every column after the first is a device; otherwise
        ' devices are taken from every second column starting at index 2.
        If rvblestble = "routervariables" Then
            For i = 1 To ct_count - 1
                If dr(i) = host_name1 Then
                    hostname_resolve = (dr.GetName(i))
                    Exit For
                End If
            Next
        Else
            For i = 2 To ct_count - 1 Step 2
                If dr(i) = host_name1 Then
                    hostname_resolve = (dr.GetName(i))
                    Exit For
                End If
            Next
        End If
        dr.Close()
    End Function
    ''' <summary>
    ''' Handles a dotted address: non-router devices go through their master routers as in the
    ''' name-based case, and routers hand off to the router-specific routine.
    ''' </summary>
    Private Sub procfor_telnet_whenipaddresstyped(ByVal ip_add As String)
        Dim mstip As String
        Dim mast() As String
        Dim switch_mast() As String
        ReDim mast(0)
        ReDim switch_mast(0)

        If dev_used_ind <> 1 Then
            ping_success = False
            mast = mast_rout_lookup()
            ' With no master routers listed, nothing is attempted and the failure message is
            ' shown.
            If UBound(mast) > 0 Then
                mstip = ip_add
                For ind = 1 To UBound(mast)
                    src_dev = mast(ind)
                    start_dev = mast(ind)
                    ip_add = mstip
                    switch_mast = mast_lookup(ip_add)
                    If UBound(switch_mast) > 0 Then
                        For ind1 = 1 To UBound(switch_mast)
                            ip_add = switch_mast(ind1)
                            ping_success = route_telnet(ip_add)
                            If ping_success = True Then
                                Exit For
                            End If
                        Next
                    Else
                        ping_success = route_telnet(ip_add)
                    End If
                    If ping_success Then Exit For
                Next
            End If
            ' Only device type 3 gets a prompt change here, because this branch never runs for
            ' type 1.
            If Not ping_success Then
                response = "% Unrecognized host or address, or protocol not running."
                If dev_used_ind = 3 Then prompt = ":"
            End If
            src_dev = ""
            start_dev = ""
        Else
            procfor_telnet_whenipaddresstyped_forrouter(ip_add)
        End If

    End Sub
    ''' <summary>
    ''' Tries the typed address, or each address `mast_lookup` maps it to, from the current device
    ''' and stops at the first success.
    ''' </summary>
    Private Sub procfor_telnet_whenipaddresstyped_forrouter(ByVal ip_add As String)
        Dim mstip As String
        Dim switch_mast() As String
        ReDim switch_mast(0)
        src_dev = deviceused
        start_dev = deviceused
        mstip = ip_add
        ' `mstip` keeps the typed address, while `ip_add` is overwritten by each candidate in
        ' turn.
        switch_mast = mast_lookup(ip_add)
        If UBound(switch_mast) > 0 Then
            For ind1 = 1 To UBound(switch_mast)
                ip_add = switch_mast(ind1)
                ping_success = route_telnet(ip_add)
                If ping_success = True Then
                    Exit For
                End If
            Next
        Else
            ping_success = route_telnet(ip_add)
        End If

        ' `ping_success` is always assigned above, so this reflects only the attempts made in this
        ' routine.
        If Not ping_success Then
            response = "% Unrecognized host or address, or protocol not running."
            If dev_used_ind = 1 Then
                prompt = "#"
            ElseIf dev_used_ind = 3 Then
                prompt = ":"
            End If
        End If
        src_dev = ""
        start_dev = ""

    End Sub
#End Region

End Module
