' Produces simulated ping and traceroute output for a device CLI by looking up devices and their
' addresses in OleDb tables and writing canned text into the shared response variable. For
' traceroute, procfortracerout takes the target from query_rec and treats it as a hostname when it
' has no dot; it then chooses a handler by device id, or by whether an IP address was typed. Each
' handler tries source devices from mast_rout_lookup and candidate addresses from mast_lookup
' until route_trace succeeds. route_trace builds all_paths and all_paths_ind through path_find,
' picks the lowest-metric path with find_shortpath and prints one "Tracing route" line per
' distinct hop. The handlers share module-level state (src_dev, start_dev, des_ip, ping_success,
' ping_same, response), so src_dev and start_dev are set before routing and most handlers clear
' them afterwards.
Partial Module modcon
    ''' <summary>
    ''' Returns the cell from the first row whose Config_Variable equals fndvlannum, taken from the
    ''' column whose name matches nxtdev_used without regard to case. If there is no row or no
    ''' matching column, it returns 0, because vlanint is never assigned.
    ''' </summary>
    Private Function srcvlan_numfor_switch(fndvlannum As String, nxtdev_used As String) As Integer
        Dim vlanint As Integer
        Dim dtatabvlan As New DataTable
        Dim da As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = ? ", con)
        ' If(..., "") turns a Nothing argument into an empty string, so the OleDb parameter always
        ' has a value.
        da.SelectCommand.Parameters.AddWithValue("?", If(fndvlannum, ""))
        da.Fill(dtatabvlan)
        If (dtatabvlan.Rows.Count > 0) Then
            For Each row1 As DataRow In dtatabvlan.Rows

                For Each column As DataColumn In dtatabvlan.Columns

                    If StrComp(column.ColumnName, nxtdev_used, CompareMethod.Text) = 0 Then
                        ' The cell value is converted to Integer on assignment, so the column is
                        ' expected to hold a number.
                        vlanint = row1(column)
                        Exit For
                    End If

                Next
                ' Only the first returned row is examined, even when several rows share the same
                ' Config_Variable.
                Exit For
            Next

        End If
        Return vlanint
    End Function
    ''' <summary>
    ''' Answers a ping to a named host. It reads every address of host_name from the device/IP join
    ''' and routes toward each usable one with route_ping. It stops at the first success and then
    ''' writes either a success block or an unreachable message into response.
    ''' </summary>
    Private Sub condforping_when_devindisnottwo_fordotfindzero(host_name As String, strquerysplit As String)

        Dim mast_ip As String = ""
        Dim des_ip As String = ""
        Dim cmdmast As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
        cmdmast.Parameters.AddWithValue("?", If(host_name, ""))
        Dim dtarembool As OleDb.OleDbDataReader = cmdmast.ExecuteReader
        Dim dta_ftfzbl As Boolean = False
        While dtarembool.Read
            ' Rows whose address is empty or "UA" are skipped, and they do not set dta_ftfzbl, so
            ' a host with only such rows is reported unreachable.
            If dtarembool.Item(1) <> "" And dtarembool.Item(1) <> "UA" Then
                mast_ip = dtarembool.Item(1)
                ' des_ip1 is module-level and is overwritten by every usable address read, not
                ' only the first one.
                des_ip1 = mast_ip
                dta_ftfzbl = True
                ' Loops start at index 1, so slot 0 of every lookup array is ignored; UBound > 0
                ' means there is at least one real entry.
                If dev_used_ind <> 1 Then
                    Dim mast_dev() As String = New String() {""}
                    Dim mas_dev1() As String = New String() {""}
                    mast_dev = mast_rout_lookup()
                    If UBound(mast_dev) > 0 Then
                        For i As Integer = 1 To UBound(mast_dev)

                            src_dev = mast_dev(i)
                            start_dev = mast_dev(i)
                            If i = 1 Then des_ip = mast_ip Else mast_ip = des_ip
                            mas_dev1 = mast_lookup(mast_ip)
                            If UBound(mas_dev1) > 0 Then
                                For j As Integer = 1 To UBound(mas_dev1)
                                    mast_ip = mas_dev1(j)
                                    ping_success = route_ping(mast_ip)
                                    If ping_success = True Then Exit For
                                Next
                            Else
                                ' When mast_lookup returns no entries past slot 0, the host
                                ' address itself is tried.
                                ping_success = route_ping(mast_ip)
                            End If

                            If ping_success = True Then Exit For
                        Next
                    End If
                Else

                    ' With dev_used_ind = 1, the current device is the only source, and no other
                    ' source devices are looked up.
                    src_dev = deviceused
                    start_dev = deviceused
                    des_ip = mast_ip
                    Dim mas_dev1() As String = New String() {""}
                    mas_dev1 = mast_lookup(mast_ip)
                    If UBound(mas_dev1) > 0 Then
                        For j As Integer = 1 To UBound(mas_dev1)
                            mast_ip = mas_dev1(j)
                            ping_success = route_ping(mast_ip)
                            If ping_success = True Then Exit For
                        Next

                    Else
                        ping_success = route_ping(mast_ip)
                    End If
                End If
            End If
            ' A success stops further rows; otherwise the host's next address is tried with the
            ' same source loop.
            If ping_success = True Then Exit While
        End While
        dtarembool.Close()
        ' Failure is reported when no usable address was found or no attempt succeeded; the
        ' message echoes the typed target strquerysplit.
        If Not dta_ftfzbl Or Not ping_success Then
            response = "Trying " & strquerysplit & vbCrLf & "% Destination unreachable; gateway or host down"
        Else
            ' The success text always reports des_ip, the host address, not the candidate address
            ' that actually answered.
            response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Sending 5,100-byte ICMP Echos to  " & des_ip & " ," & vbCrLf & "Timeout is 2 seconds:" & vbCrLf & " !!!!! " & vbCrLf & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
        End If
        ' Clearing src_dev and start_dev prevents the next command from starting at this command's
        ' source device.
        src_dev = ""
        start_dev = ""

    End Sub

    ''' <summary>
    ''' For dev_used_ind 2, returns the FastEthernet1_ip_address value from the column named exactly
    ''' deviceused; this comparison is case-sensitive, unlike srcvlan_numfor_switch. For
    ''' dev_used_ind 3, returns the first address of deviceused from the device/IP join. For any
    ''' other value, or if there is no match, ip_add is never assigned and Nothing is returned.
    ''' </summary>
    Public Function get_source_ip() As String
        Dim ip_add As String
        If dev_used_ind = 2 Then

            Dim dtatabvlan As New DataTable

            Dim da As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'FastEthernet1_ip_address' ", con)
            da.Fill(dtatabvlan)

            For Each row1 As DataRow In dtatabvlan.Rows

                For Each column As DataColumn In dtatabvlan.Columns
                    If column.ColumnName = deviceused Then
                        ip_add = row1(column)
                        Exit For
                    End If
                Next
                Exit For
            Next
        ElseIf dev_used_ind = 3 Then
            Dim cmdmast As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
            cmdmast.Parameters.AddWithValue("?", If(deviceused, ""))
            Dim dtarem_gtsortip As OleDb.OleDbDataReader = cmdmast.ExecuteReader
            ' Only the first address row is used when the device has several.
            If dtarem_gtsortip.HasRows Then
                dtarem_gtsortip.Read()
                ip_add = dtarem_gtsortip.Item(0)
            End If
            dtarem_gtsortip.Close()
        End If

        Return ip_add
    End Function
    ''' <summary>
    ''' Handles a traceroute command. query_rec must contain at least one space, because the target
    ''' is token 1 of the space split.
    ''' </summary>
    Private Sub procfortracerout()
        Dim strquerysplit() As String
        strquerysplit = Split(query_rec, " ")
        Dim host_ip As String = strquerysplit(1)
        Dim dns_name As String = strquerysplit(1)
        Dim indofdot As Integer = InStr(host_ip, ".")
        If indofdot = 0 Then
            dns_name = hostname_resolve(dns_name)
            ' ping_success is reset here because the handlers test it after their loops.
            ping_success = False
            Dim dev_id As Integer = 0
            dev_id = fetch_deviceid(dns_name)
            ' Device id 2 takes its target address from functo_ret_switchipaddress instead of the
            ' device/IP table.
            If dev_id = 2 Then
                condfor_tracerout_when_devind_istwo(dns_name, strquerysplit(1))
            Else
                condfor_tracerout_when_devind_isnot_two(dns_name, strquerysplit(1))
            End If
        Else

            procfor_tracerout_whenipaddresstyped(host_ip)

        End If


    End Sub

    ''' <summary>
    ''' Traceroute to a name whose device id is 2. It rejects empty, "UA" and "Unassigned"
    ''' (case-insensitive) addresses. It then runs the same source-device and candidate loop as the
    ''' ping handler, but calls route_trace(candidate, des_ip) so the final target can still be
    ''' printed.
    ''' </summary>
    Private Sub condfor_tracerout_when_devind_istwo(host_name As String, strquerysplit As String)
        Dim mast_ip As String = ""
        Dim des_ip As String = ""
        mast_ip = functo_ret_switchipaddress(host_name)
        ' dta_tract2bl starts False and is set only when a usable address exists; together with
        ' ping_success it decides the unreachable message.
        Dim dta_tract2bl As Boolean
        ' VB And does not short-circuit, so all three comparisons are always evaluated; that is
        ' harmless here because they are plain string tests.
        If mast_ip <> "" And mast_ip <> "UA" And StrComp(mast_ip, "Unassigned", CompareMethod.Text) <> 0 Then

            dta_tract2bl = True
            If dev_used_ind <> 1 Then
                Dim mast_dev() As String = New String() {""}
                Dim mas_dev1() As String = New String() {""}
                mast_dev = mast_rout_lookup()
                If UBound(mast_dev) > 0 Then
                    For i As Integer = 1 To UBound(mast_dev)

                        src_dev = mast_dev(i)
                        start_dev = mast_dev(i)
                        If i = 1 Then des_ip = mast_ip Else mast_ip = des_ip
                        mas_dev1 = mast_lookup(mast_ip)
                        If UBound(mas_dev1) > 0 Then
                            For j As Integer = 1 To UBound(mas_dev1)
                                mast_ip = mas_dev1(j)
                                ping_success = route_trace(mast_ip, des_ip)
                                If ping_success = True Then Exit For
                            Next
                        Else
                            ping_success = route_trace(mast_ip, des_ip)
                        End If

                        If ping_success = True Then
                            ' src_dev is the value left by route_trace, which moves it along
                            ' next_hop_devname while following hops. A success from a device other
                            ' than deviceused, without the same-device shortcut, appends a line
                            ' break to response.
                            If src_dev <> deviceused And ping_same = False Then
                                Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand("select mast_ip from sw_riplist where mast_dev = ?", con)
                                cmd.Parameters.AddWithValue("?", If(src_dev, ""))
                                Dim dtamast As OleDb.OleDbDataReader = cmd.ExecuteReader
                                If dtamast.HasRows Then
                                    dtamast.Read()
                                    ' Only the first sw_riplist row for src_dev is read, and it is
                                    ' stored in the last slot of mas_dev1.
                                    mas_dev1(UBound(mas_dev1)) = dtamast.Item(0)
                                End If
                                dtamast.Close()
                                response = response & vbCrLf
                            End If
                            Exit For
                        End If
                    Next
                End If
            Else

                src_dev = deviceused
                start_dev = deviceused
                des_ip = mast_ip
                Dim mas_dev1() As String = New String() {""}
                mas_dev1 = mast_lookup(mast_ip)
                If UBound(mas_dev1) > 0 Then
                    For j As Integer = 1 To UBound(mas_dev1)
                        mast_ip = mas_dev1(j)
                        ping_success = route_trace(mast_ip, des_ip)
                        If ping_success = True Then Exit For
                    Next
                Else
                    ping_success = route_trace(mast_ip, des_ip)
                End If
            End If
        End If

        ' On failure, the unreachable message replaces any partial trace text, and it starts with
        ' a line break.
        If Not dta_tract2bl Or Not ping_success Then
            response = vbCrLf & "Trying " & strquerysplit & vbCrLf & "% Destination unreachable; gateway or host down"

        End If
        src_dev = ""
        start_dev = ""


    End Sub

    ''' <summary>
    ''' Traceroute to a name whose device id is not 2. It reads each usable address of host_name
    ''' from the device/IP join and tries route_trace from each source device and candidate address.
    ''' It stops at the first success across all rows.
    ''' </summary>
    Private Sub condfor_tracerout_when_devind_isnot_two(host_name As String, strquerysplit As String)
        Dim mast_ip As String = ""
        Dim des_ip As String = ""
        Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("?", If(host_name, ""))
        Dim dtamast As OleDb.OleDbDataReader = cmd.ExecuteReader
        Dim dta_tract2bl As Boolean = False
        Dim mastdtamul_cmd As OleDb.OleDbCommand
        Dim mast_dtarem As OleDb.OleDbDataReader

        While dtamast.Read
            If dtamast.Item(1) <> "" And dtamast.Item(1) <> "UA" Then

                mast_ip = dtamast.Item(1)
                dta_tract2bl = True
                If dev_used_ind <> 1 Then
                    ' ping_same is reset before each routing attempt because
                    ' function_for_pingsame_device only ever sets it to True; a stale True would
                    ' otherwise skip the sw_riplist step.
                    ping_same = False
                    Dim mast_dev() As String = New String() {""}
                    Dim mas_dev1() As String = New String() {""}
                    mast_dev = mast_rout_lookup()
                    If UBound(mast_dev) > 0 Then
                        For i As Integer = 1 To UBound(mast_dev)

                            src_dev = mast_dev(i)
                            start_dev = mast_dev(i)
                            ' As in the ping handler, des_ip holds the host address, and later
                            ' source devices restore mast_ip from it.
                            If i = 1 Then des_ip = mast_ip Else mast_ip = des_ip
                            mas_dev1 = mast_lookup(mast_ip)
                            If UBound(mas_dev1) > 0 Then
                                For j As Integer = 1 To UBound(mas_dev1)
                                    mast_ip = mas_dev1(j)
                                    ping_success = route_trace(mast_ip, des_ip)
                                    If ping_success = True Then Exit For
                                Next
                            Else
                                ping_success = route_trace(mast_ip, des_ip)
                            End If

                            If ping_success = True Then
                                If src_dev <> deviceused And ping_same = False Then
                                    mastdtamul_cmd = New OleDb.OleDbCommand("select mast_ip from sw_riplist where mast_dev = ?", con)
                                    mastdtamul_cmd.Parameters.AddWithValue("?", If(src_dev, ""))
                                    mast_dtarem = mastdtamul_cmd.ExecuteReader
                                    If mast_dtarem.HasRows Then
                                        mast_dtarem.Read()
                                        ' The sw_riplist value goes into the last slot of
                                        ' mas_dev1, matching the dev id 2 handler.
                                        mas_dev1(UBound(mas_dev1)) = mast_dtarem.Item(0)
                                    End If
                                    mast_dtarem.Close()
                                    response = response & vbCrLf
                                End If
                                Exit For
                            End If
                        Next
                    End If
                Else
                    src_dev = deviceused
                    start_dev = deviceused
                    des_ip = mast_ip
                    Dim mas_dev1() As String = New String() {""}
                    mas_dev1 = mast_lookup(mast_ip)
                    If UBound(mas_dev1) > 0 Then
                        For j As Integer = 1 To UBound(mas_dev1)
                            mast_ip = mas_dev1(j)
                            ping_success = route_trace(mast_ip, des_ip)
                            If ping_success = True Then Exit For
                        Next
                    Else
                        ping_success = route_trace(mast_ip, des_ip)
                    End If
                End If
            End If
            ' Once a trace succeeds, the remaining addresses of the host are not read.
            If ping_success = True Then Exit While
        End While
        dtamast.Close()
        ' If no row gave a usable address, dta_tract2bl stays False, and the host is reported
        ' unreachable whatever ping_success holds.
        If Not dta_tract2bl Or Not ping_success Then
            response = vbCrLf & "Trying " & strquerysplit & vbCrLf & "% Destination unreachable; gateway or host down"

        End If
        src_dev = ""
        start_dev = ""


    End Sub

    ''' <summary>
    ''' Traceroute to a typed address. ipadd keeps the typed target, while ip_add is reused as the
    ''' current candidate and reset to ipadd for every source device. When dev_used_ind is 1, the
    ''' work is passed to the router variant.
    ''' </summary>
    Private Sub procfor_tracerout_whenipaddresstyped(ip_add As String)

        Dim mas_dev1() As String = New String() {""}
        Dim ipadd As String
        Dim mast_dev() As String = New String() {""}

        If dev_used_ind <> 1 Then

            ipadd = ip_add
            ' ping_success is reset because the unreachable test below reads it even when
            ' mast_rout_lookup returns no source devices.
            ping_success = False
            mast_dev = mast_rout_lookup()
            If UBound(mast_dev) > 0 Then
                For i As Integer = 1 To UBound(mast_dev)
                    src_dev = mast_dev(i)
                    start_dev = mast_dev(i)
                    ip_add = ipadd
                    mas_dev1 = mast_lookup(ip_add)
                    If UBound(mas_dev1) > 0 Then
                        For j As Integer = 1 To UBound(mas_dev1)
                            ip_add = mas_dev1(j)

                            ' The candidate is routed to, and the typed address is passed as the
                            ' final target.
                            ping_success = route_trace(ip_add, ipadd)
                            If ping_success = True Then Exit For
                        Next
                    Else
                        ping_success = route_trace(ip_add, ipadd)
                    End If

                    ' Runs the same sw_riplist step as the name-based handlers, but only after a
                    ' success from a source device other than deviceused.
                    If ping_success = True And src_dev <> deviceused And ping_same = False Then
                        Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand("select mast_ip from sw_riplist where mast_dev = ?", con)
                        cmd.Parameters.AddWithValue("?", If(src_dev, ""))
                        Dim dtamast As OleDb.OleDbDataReader = cmd.ExecuteReader
                        If dtamast.HasRows Then
                            dtamast.Read()
                            mas_dev1(UBound(mas_dev1)) = dtamast.Item(0)
                        End If
                        dtamast.Close()
                        response = response & vbCrLf
                    End If
                    If ping_success = True Then Exit For
                Next
            End If
            If Not ping_success Then
                ' The unreachable message echoes the typed address ipadd, not a candidate.
                response = vbCrLf & "Trying " & ipadd & vbCrLf & "% Destination unreachable; gateway or host down"
            End If
        Else

            procfor_traceroute_whenipaddresstyped_forrouter(ip_add)

        End If

    End Sub

    ''' <summary>
    ''' Router variant of the typed-address traceroute. It uses deviceused as both source and start
    ''' device, tries each candidate from mast_lookup (or the typed address when there are none) and
    ''' clears the source state at the end.
    ''' </summary>
    Private Sub procfor_traceroute_whenipaddresstyped_forrouter(ip_add As String)

        src_dev = deviceused
        start_dev = deviceused
        Dim ipadd As String


        Dim mas_dev1() As String = New String() {""}
        src_dev = deviceused
        start_dev = deviceused
        ipadd = ip_add
        mas_dev1 = mast_lookup(ip_add)
        If UBound(mas_dev1) > 0 Then
            For j As Integer = 1 To UBound(mas_dev1)
                ip_add = mas_dev1(j)
                ping_success = route_trace(ip_add, ipadd)
                If ping_success = True Then Exit For
            Next
        Else
            ping_success = route_trace(ip_add, ipadd)
        End If
        If Not ping_success Then
            response = vbCrLf & "Trying " & ipadd & vbCrLf & "% Destination unreachable; gateway or host down"
        End If
        src_dev = ""
        start_dev = ""

    End Sub

    ''' <summary>
    ''' Traces toward ip_add (stored in des_ip) and reports ip_add1 as the final target. First it
    ''' checks the same-device shortcut. Otherwise it collects src_dev's usable addresses into
    ''' source_dev_int, seeds all_paths and all_paths_ind, calls find_src_dev_category and
    ''' path_find, follows every recorded hop with further path_find calls, picks the cheapest path
    ''' and renders it into response.
    ''' </summary>
    Private Function route_trace(ip_add As String, ip_add1 As String) As Boolean

        des_ip = ip_add
        Dim devip_lowee As Integer
        Dim isrtnrlb As Boolean
        Dim pinggr As String = ""
        Dim devip_high As Integer
        ' Resetting the hop indices makes path_find start from the beginning of all_paths.
        currentip_index = 0
        path_intiindex = 0

        If function_for_pingsame_device(ip_add, ip_add1) = True Then
            isrtnrlb = True
        Else
            Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
            Dim dtarem As OleDb.OleDbDataReader = cmd.ExecuteReader
            Dim i As Integer
            Dim j As Integer
            devip_lowee = 0
            ' The first pass only counts src_dev's usable addresses so that source_dev_int can be
            ' sized exactly; when the count is 0, the array is not resized.
            While dtarem.Read
                If dtarem.Item(0) = src_dev And (dtarem.Item(1) <> "UA" And dtarem.Item(1) <> "") Then
                    devip_lowee = devip_lowee + 1
                End If
            End While
            dtarem.Close()
            If devip_lowee > 0 Then
                ReDim source_dev_int(devip_lowee - 1)
            End If

            devip_lowee = 0
            ' The second pass repeats the same query and fills source_dev_int in row order, so
            ' both passes must see the same rows.
            Dim cmd1 As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
            Dim dtarem1 As OleDb.OleDbDataReader = cmd1.ExecuteReader
            While dtarem1.Read
                If dtarem1.Item(0) = src_dev And (dtarem1.Item(1) <> "UA" And dtarem1.Item(1) <> "") Then
                    source_dev_int(devip_lowee) = dtarem1.Item(1)
                    devip_lowee = devip_lowee + 1
                End If
            End While
            dtarem1.Close()
            devip_high = 0
            ' all_paths_ind starts as {0}, marking where the first path begins; all_paths starts
            ' with the single empty slot 0.
            ReDim all_paths_ind(devip_high)
            all_paths_ind(devip_high) = 0
            ReDim all_paths(0)
            find_src_dev_category()
            path_find()
            i = 1
            ' The While condition rereads UBound(all_paths_ind) on every pass, so paths appended
            ' by path_find inside the loop are also followed.
            While i <= UBound(all_paths_ind)


                ' Walks path i-1 backward two entries at a time, from its last pair down to its
                ' start. Entries come in pairs of hop address and next address. Example: with
                ' all_paths_ind = {0, 6}, j takes the values 4, 2 and 0.
                For j = CInt(all_paths_ind(i) - 2) To CInt(all_paths_ind(i - 1)) Step -2
                    ip_prev = ""

                    path_intiindex = all_paths_ind(i - 1)
                    ' Hops that are already the destination are not expanded further.
                    If all_paths(j) <> des_ip Then

                        ip_current = all_paths(j)
                        currentip_index = j
                        ip_next = all_paths(j + 1)
                        ' ip_prev is set only when the hop is not the first in its path, and stays
                        ' empty when the previous entry is the destination.
                        If j > all_paths_ind(i - 1) And (j > 0) Then
                            If all_paths(j - 1) <> des_ip Then
                                ip_prev = all_paths(j - 1)
                            End If
                        End If
                        ' src_dev is moved to the device that owns ip_next, so the next path_find
                        ' continues from there; if there is no matching row, src_dev keeps its old
                        ' value.
                        Dim cmdrem As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT next_hop_devname from " & riptbl & " where ip = ? ", con)
                        cmdrem.Parameters.AddWithValue("?", If(ip_next, ""))
                        Dim dtaremnext As OleDb.OleDbDataReader = cmdrem.ExecuteReader
                        If dtaremnext.HasRows Then
                            dtaremnext.Read()
                            src_dev = dtaremnext.Item(0)
                        End If
                        dtaremnext.Close()


                        path_find()
                    End If

                Next
                i = i + 1
            End While

            ' Hop state and response are cleared so that only the chosen path is rendered.
            ip_next = ""
            ip_prev = ""
            ip_current = ""
            response = ""
            Dim shortstindxvar As Integer
            shortstindxvar = find_shortpath()
            ' find_shortpath leaves leaset_path_end at 0 when no path was recorded, which makes
            ' the trace fail.
            If leaset_path_end <= 0 Then
                isrtnrlb = False
            Else
                Dim i4 As Integer
                ' Prints every entry of the chosen path, skipping an entry equal to the one just
                ' printed. For example, entries A, B, B, C give lines for A, B and C.
                For i4 = shortstindxvar To leaset_path_end
                    If all_paths(i4) <> pinggr Then
                        response = response & vbCrLf & "Type escape sequence to abort." & vbCrLf & "Tracing route to  " & all_paths(i4) & " 1000 msec 8 msec 4 msec "
                        pinggr = all_paths(i4)

                    End If
                    isrtnrlb = True
                Next
                If isrtnrlb = True Then
                    ' After the loop, i4 is leaset_path_end + 1, so all_paths(i4 - 1) is the
                    ' path's last entry; ip_add is appended when the path did not end on it.
                    If all_paths(i4 - 1) <> ip_add Then
                        response = response & vbCrLf & "Type escape sequence to abort." & vbCrLf & "Tracing route to  " & ip_add & " 1000 msec 8 msec 4 msec"
                    End If
                End If
                ' When the routed candidate differs from the final target, a last line for ip_add1
                ' is added.
                If ip_add <> ip_add1 Then
                    response = response & vbCrLf & "Type escape sequence to abort." & vbCrLf & "Tracing route to  " & ip_add1 & " 1000 msec 8 msec 4 msec"
                End If
            End If
        End If
        Return isrtnrlb

    End Function

    ''' <summary>
    ''' Scores each recorded path by summing the metric of every second entry, starting at the
    ''' path's start index. It keeps the lowest total and sets leaset_path_end to that path's last
    ''' index. The return value is the chosen path's start index; 0 is returned when all_paths holds
    ''' only slot 0.
    ''' </summary>
    Private Function find_shortpath() As Integer

        leaset_path_end = 0
        Dim cmdindshort As OleDb.OleDbCommand
        Dim dtarendindshort As OleDb.OleDbDataReader
        Dim shortestindex As Integer
        Dim endind As Integer
        Dim shortest_metric As Integer
        Dim routip_met As Integer
        Dim strrout_tabl As String
        Dim startind As Integer
        Dim cmps As Integer
        If UBound(all_paths) > 0 Then
            ' The first path is scored against the route_ip table; later paths use the table named
            ' by rout_tabl.
            For i As Integer = all_paths_ind(0) To CInt(all_paths_ind(1) - 1) Step 2
                strrout_tabl = all_paths(i)
                cmdindshort = New OleDb.OleDbCommand("SELECT metric from route_ip where ip = ? ", con)
                cmdindshort.Parameters.AddWithValue("?", If(strrout_tabl, ""))
                dtarendindshort = cmdindshort.ExecuteReader
                dtarendindshort.Read()
                ' routip_met starts at 0, so after this loop cmps holds the first path's total.
                ' Example: metrics 2 and 3 give 5.
                routip_met = routip_met + dtarendindshort.Item(0)
                cmps = routip_met
                dtarendindshort.Close()
            Next
            shortestindex = all_paths_ind(0)
            leaset_path_end = CInt(all_paths_ind(1) - 1)
            ' The loop stops one short of the last boundary because each path ends just before the
            ' next all_paths_ind entry.
            For i2 As Integer = 1 To UBound(all_paths_ind) - 1
                startind = all_paths_ind(i2)
                endind = CInt(all_paths_ind(i2 + 1) - 1)

                routip_met = 0
                For i As Integer = startind To endind Step 2
                    strrout_tabl = all_paths(i)
                    cmdindshort = New OleDb.OleDbCommand("SELECT metric from " & rout_tabl & " where ip = ? ", con)
                    cmdindshort.Parameters.AddWithValue("?", If(strrout_tabl, ""))
                    dtarendindshort = cmdindshort.ExecuteReader
                    dtarendindshort.Read()
                    routip_met = routip_met + dtarendindshort.Item(0)
                    dtarendindshort.Close()

                Next
                ' A strict comparison means ties keep the earlier path. Example: totals of 5 and
                ' then 2 select the second path; 5 and then 5 keep the first.
                If routip_met < cmps Then
                    cmps = routip_met
                    shortestindex = startind
                    leaset_path_end = endind
                End If
            Next

            shortest_metric = shortestindex
        End If
        Return shortest_metric


    End Function

    ''' <summary>
    ''' Detects a target that lives on the start device itself. It looks for a row whose address
    ''' equals des_ip, whose device equals start_dev, whose address is not "UA" and whose int_status
    ''' is True. When it finds one, it sets ping_same, replaces response with a single trace line
    ''' and returns True.
    ''' </summary>
    Private Function function_for_pingsame_device(ip_add As String, ip_add1 As String) As Boolean
        Dim success_iprt As Boolean = False
        Dim cmdpingsamedev As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        Dim dtapingsamedev As OleDb.OleDbDataReader = cmdpingsamedev.ExecuteReader
        ' its internally connected...
        While dtapingsamedev.Read
            If dtapingsamedev.Item(1) = des_ip And dtapingsamedev.Item(0) = start_dev And dtapingsamedev.Item(1) <> "UA" And dtapingsamedev.Item(2) = True Then

                ' ping_same is only ever set to True here and never cleared, so callers reset it
                ' before routing.
                ping_same = True

                success_iprt = True
                ' Both branches print the same address, because the else branch runs only when
                ' ip_add equals ip_add1.
                If ip_add <> ip_add1 Then
                    response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Tracing route to  " & ip_add1 & " 1000 msec 8 msec 4 msec"
                Else
                    response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Tracing route to  " & ip_add & " 1000 msec 8 msec 4 msec"
                End If
                Exit While
            End If
        End While
        dtapingsamedev.Close()
        Return success_iprt

    End Function


End Module
