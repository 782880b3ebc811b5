' Simulates the console's resume and ping commands by querying an OleDb database of devices,
' interfaces, NAT entries and switch settings instead of sending real traffic. Resume_Telnet
' matches the session number typed in query_rec and sets the module-level deviceused, device,
' dev_used_ind and prompt. checkforping parses the ping target and dispatches to a condforping_*
' routine, which picks the start device, tries candidate addresses through route_ping, and writes
' the console text into response. route_ping accepts an address on the start device itself (after
' the dot1q/VLAN/trunk checks), then a NAT inside-global match, then a path search. All of these
' share module state (query_rec, des_ip, des_ip1, src_dev, start_dev, ping_success, response), so
' src_dev and start_dev must be set before route_ping runs.
Imports System.Data.OleDb

Partial Module modcon


    ''' <summary>
    ''' Finds which device column holds the typed session number and makes that device current. For
    ''' example, query_rec "resume 3" gives strQuerySplit(1) = "3", and each row's cells are
    ''' compared to "3".
    ''' </summary>
    Private Sub Resume_Telnet()
        Dim strQuerySplit() As String
        Dim comm As New OleDbCommand
        Dim identify As OleDbDataReader
        Dim identifyid As OleDbDataReader

        Dim counter As Integer = 0
        Dim flag As Integer = 0
        Dim counter1 As Integer
        Dim i As Integer
        Dim temp As String = ""
        ' Element 1 is the argument after the command word. A command typed with no argument
        ' leaves index 1 out of range.
        strQuerySplit = Split(query_rec, " ")

        comm = New OleDbCommand("select * from " & rvblestble & " where Config_Variable = 'telnetsession_id' or Config_Variable = 'hostname' ", con)

        ' The same query is reopened below whenever a match is found, because this reader only
        ' walks the rows being compared.
        identify = comm.ExecuteReader()

        ' This first Read consumes the first returned row, so the loop below compares only the
        ' rows after it. FieldCount is the upper bound of the column scan.
        identify.Read()
        counter = identify.FieldCount

        ' In routervariables every column from index 1 is a device column. In the other table the
        ' device columns are compared at even indexes 2, 4, 6 and so on.
        If rvblestble = "routervariables" Then
            While identify.Read()
                counter1 = 1
                For i = counter1 To counter - 1

                    If (identify.Item(i) = strQuerySplit(1)) Then
                        comm = New OleDbCommand("select * from " & rvblestble & " where Config_Variable = 'telnetsession_id' or Config_Variable = 'hostname' ", con)
                        identifyid = comm.ExecuteReader()
                        While identifyid.Read()
                            If identifyid.Item(0) = "hostname" Then
                                identifyid.Close()
                                Exit While
                            End If
                        End While
                        identifyid.Close()
                        ' The query is run afresh and only its first returned row is read.
                        ' GetName(i) yields the device's column header and Item(i) yields that
                        ' row's cell for the same column.
                        comm = New OleDbCommand("select * from " & rvblestble & " where Config_Variable = 'telnetsession_id' or Config_Variable = 'hostname' ", con)
                        identifyid = comm.ExecuteReader()
                        identifyid.Read()
                        deviceused = identifyid.GetName(i)
                        device = identifyid.Item(i)
                        identifyid.Close()

                        ' The device table's first column becomes dev_used_ind, which the ping
                        ' routines compare against 1. When no row matches, the previous value is
                        ' kept.
                        comm = New OleDbCommand("select * from device where Device_Name = ?", con)
                        comm.Parameters.AddWithValue("@Device_Name", If(deviceused, ""))
                        identifyid = comm.ExecuteReader()
                        If identifyid.HasRows Then
                            identifyid.Read()
                            dev_used_ind = identifyid.Item(0)
                        End If
                        identifyid.Close()

                        ' After a match, response is cleared to "nill" and the prompt is reset to
                        ' ">". Exit While then leaves the outer row loop, so only the first match
                        ' counts.
                        response = "nill"

                        prompt = ">"

                        Exit While

                    End If
                Next
            End While
            identify.Close()

        Else

            While identify.Read()
                ' Step 2 visits only even column indexes, for example 2, 4 and 6 when counter is
                ' 7.
                For i = 2 To counter - 1 Step 2
                    If (identify.Item(i) = strQuerySplit(1)) Then
                        comm = New OleDbCommand("select * from " & rvblestble & " where Config_Variable = 'telnetsession_id' or Config_Variable = 'hostname' ", con)
                        identifyid = comm.ExecuteReader()
                        While identifyid.Read()
                            If identifyid.Item(0) = "hostname" Then
                                identifyid.Close()
                                Exit While
                            End If
                        End While
                        identifyid.Close()
                        comm = New OleDbCommand("select * from " & rvblestble & " where Config_Variable = 'telnetsession_id' or Config_Variable = 'hostname' ", con)
                        identifyid = comm.ExecuteReader()
                        identifyid.Read()
                        deviceused = identifyid.GetName(i)
                        device = identifyid.Item(i)
                        identifyid.Close()

                        comm = New OleDbCommand("select * from device where Device_Name = ?", con)
                        comm.Parameters.AddWithValue("@Device_Name", If(deviceused, ""))
                        identifyid = comm.ExecuteReader()
                        If identifyid.HasRows Then
                            identifyid.Read()
                            dev_used_ind = identifyid.Item(0)
                        End If
                        identifyid.Close()

                        response = "nill"

                        prompt = ">"

                        Exit While

                    End If
                Next
            End While

            identify.Close()
        End If
    End Sub

    '***********************************************************************************************************************************************
    Private Sub checkforping()

        Dim strQuerySplit() As String
        Dim check_val As Integer
        Dim ip_add As String
        Dim ip_add1 As String

        strQuerySplit = Split(query_rec, " ")

        ip_add1 = strQuerySplit(1)
        ip_add = strQuerySplit(1)

        check_val = InStr(ip_add1, ".")

        ' Module-level state is prepared here for the routines called below. pvt_net_dev takes the
        ' current device, and source_ip is filled only when dev_used_ind is not 1.
        pvt_net_dev = deviceused

        source_ip = ""

        source_ip = ""

        If dev_used_ind <> 1 Then

            source_ip = get_source_ip()

        End If

        If check_val = 0 Then
            ' ping_success is reset here because the two name-based handlers do not reset it
            ' themselves. If no candidate is tried, the result stays False.
            ip_add = hostname_resolve(ip_add)
            ping_success = False

            Dim getdevid As Integer = 0
            ' A device id of 2 sends the resolved name through the switch-address handler. Any
            ' other id uses the generic name handler.
            getdevid = fetch_deviceid(ip_add)
            If getdevid = 2 Then

                Call condforping_when_devindistwo_fordotfindzero(ip_add, strQuerySplit(1))


            Else

                Call condforping_when_devindisnottwo_fordotfindzero(ip_add, strQuerySplit(1))

            End If

        Else
            Call condforping_when_ipaddresstyped(ip_add1)

        End If

    End Sub

    ''' <summary>
    ''' Handles a dotted address. When the current device is not of kind 1, each device from
    ''' mast_rout_lookup is tried as the start point. When it is of kind 1, the current device is
    ''' pinged from directly.
    ''' </summary>
    Private Sub condforping_when_ipaddresstyped(ByVal ip_add As String)
        ' Declared locally, so it shadows the source_ip that checkforping may have set. Here it
        ' holds the typed address, which is shown in the success text.
        Dim source_ip As String = ""

        Dim destination_ip(), destination_ip1() As String
        ReDim destination_ip(0)
        ReDim destination_ip1(0)

        If dev_used_ind <> 1 Then

            ping_success = False
            ' Index 0 of both lookup arrays is skipped, so an array with UBound 0 means no
            ' candidates. With no candidates ping_success stays False and the unreachable text is
            ' produced.
            destination_ip = mast_rout_lookup()

            If UBound(destination_ip) > 0 Then

                Dim mas_index, mast_index1 As Integer

                source_ip = ip_add
                For mas_index = 1 To UBound(destination_ip)

                    src_dev = destination_ip(mas_index)
                    start_dev = destination_ip(mas_index)

                    ' ip_add is restored on each outer pass because the inner loop overwrites it
                    ' with candidate addresses. des_ip1 keeps the typed target for
                    ' checkforsamevlan.
                    ip_add = source_ip
                    des_ip1 = ip_add

                    ' mast_lookup may supply substitute addresses for the target; each one is
                    ' tried until one succeeds. When there are none, the typed address itself is
                    ' pinged.
                    destination_ip1 = mast_lookup(ip_add)
                    If UBound(destination_ip1) > 0 Then

                        For mast_index1 = 1 To UBound(destination_ip1)

                            ip_add = destination_ip1(mast_index1)
                            ping_success = route_ping(ip_add)
                            If ping_success = True Then

                                Exit For
                            End If

                        Next
                    Else
                        ping_success = route_ping(ip_add)
                    End If


                    If ping_success = True Then
                        Exit For
                    End If

                Next
            End If

            If ping_success = False Then
                ' The failure text shows ip_add, which may be the last candidate tried rather than
                ' the typed address. The success text always shows the typed address.
                response = "Trying " & ip_add & vbNewLine & "% Destination unreachable; gateway or host down"
            Else
                response = vbNewLine & "Type escape sequence to abort." & vbNewLine & "Sending 5,100-byte ICMP Echos to  " & source_ip & " ," & vbNewLine & "Timeout is 2 seconds:" & vbNewLine & " !!!!! " & vbNewLine & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
            End If
            ' src_dev and start_dev are cleared so that a later ping cannot start from this device
            ' by accident.
            src_dev = ""
            start_dev = ""
        Else
            Call condforping_whenipaddresstyped_forrouter(ip_add)
        End If
    End Sub

    ''' <summary>
    ''' Same candidate logic as the address handler, but with the current device as both source and
    ''' start. That is why there is no outer loop over master routers.
    ''' </summary>
    Private Sub condforping_whenipaddresstyped_forrouter(ByVal ip_add As String)
        src_dev = deviceused
        start_dev = deviceused
        Dim source_ip As String
        Dim destination_ip1() As String
        ReDim destination_ip1(0)
        src_dev = deviceused
        start_dev = deviceused

        Dim mast_index1 As Integer
        source_ip = ip_add

        destination_ip1 = mast_lookup(ip_add)
        If UBound(destination_ip1) > 0 Then

            For mast_index1 = 1 To UBound(destination_ip1)

                ip_add = destination_ip1(mast_index1)
                ping_success = route_ping(ip_add)
                If ping_success = True Then

                    Exit For
                End If

            Next
        Else
            ping_success = route_ping(ip_add)
        End If


        If ping_success = False Then
            response = "Trying " & ip_add & vbNewLine & "% Destination unreachable; gateway or host down"
        Else
            response = vbNewLine & "Type escape sequence to abort." & vbNewLine & "Sending 5,100-byte ICMP Echos to  " & source_ip & " ," & vbNewLine & "Timeout is 2 seconds:" & vbNewLine & " !!!!! " & vbNewLine & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
        End If
        src_dev = ""
        start_dev = ""
    End Sub

    ''' <summary>
    ''' Handles a name whose device id is 2 by first converting it to the switch's configured
    ''' address. The original typed text strquerysplit is kept for the failure message.
    ''' </summary>
    Private Sub condforping_when_devindistwo_fordotfindzero(ByVal host_name As String, ByVal strquerysplit As String)
        Dim ip_add1 As String
        Dim source_ip As String = ""

        Dim valid_ip As Boolean
        Dim destination_ip(), destination1_ip() As String
        ReDim destination_ip(0)
        ReDim destination1_ip(0)
        ip_add1 = functo_ret_switchipaddress(host_name)

        ' An empty result, "UA", or "Unassigned" (compared without regard to case) leaves valid_ip
        ' False. That skips all pinging and produces the unreachable text.
        If ip_add1 <> "" And ip_add1 <> "UA" And StrComp(ip_add1, "Unassigned", CompareMethod.Text) <> 0 Then

            valid_ip = True

            ' This branches the same way as condforping_when_ipaddresstyped. A device kind other
            ' than 1 tries every master router as the start device, while kind 1 starts from the
            ' current device.
            If dev_used_ind <> 1 Then

                destination_ip = mast_rout_lookup()

                If UBound(destination_ip) > 0 Then

                    Dim mas_index, mast_index1 As Integer

                    source_ip = ip_add1
                    For mas_index = 1 To UBound(destination_ip)

                        src_dev = destination_ip(mas_index)
                        start_dev = destination_ip(mas_index)

                        ip_add1 = source_ip

                        destination1_ip = mast_lookup(ip_add1)
                        If UBound(destination1_ip) > 0 Then

                            For mast_index1 = 1 To UBound(destination1_ip)

                                ip_add1 = destination1_ip(mast_index1)
                                ping_success = route_ping(ip_add1)
                                If ping_success = True Then

                                    Exit For
                                End If

                            Next
                        Else
                            ping_success = route_ping(ip_add1)
                        End If


                        If ping_success = True Then
                            Exit For
                        End If

                    Next
                End If
            Else

                src_dev = deviceused
                start_dev = deviceused

                Dim mast_index1 As Integer
                source_ip = ip_add1
                destination1_ip = mast_lookup(ip_add1)
                If UBound(destination1_ip) > 0 Then

                    For mast_index1 = 1 To UBound(destination1_ip)

                        ip_add1 = destination1_ip(mast_index1)
                        ping_success = route_ping(ip_add1)
                        If ping_success = True Then

                            Exit For
                        End If

                    Next
                Else
                    ping_success = route_ping(ip_add1)
                End If

            End If

        End If

        ' Either an unusable switch address or a failed ping produces the same unreachable
        ' message.
        If valid_ip = False Or ping_success = False Then
            response = "Trying " & strquerysplit & vbNewLine & "% Destination unreachable; gateway or host down"
        Else
            response = vbNewLine & "Type escape sequence to abort." & vbNewLine & "Sending 5,100-byte ICMP Echos to  " & source_ip & " ," & vbNewLine & "Timeout is 2 seconds:" & vbNewLine & " !!!!! " & vbNewLine & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
        End If

        src_dev = ""
        start_dev = ""
    End Sub
    ''' <summary>
    ''' Returns True when des_ip is reachable from start_dev/src_dev. It accepts, in order: an
    ''' active matching interface on start_dev, a NAT inside-global on src_dev, or any path found by
    ''' path_find.
    ''' </summary>
    Private Function route_ping(ByVal ip_add As String) As Boolean
        Dim comm As OleDbCommand
        Dim Results As OleDbDataReader
        Dim ind As Integer = 0
        route_ping = False
        des_ip = ip_add

        currentip_index = 0
        path_intiindex = 0
        ' The join pairs each device name with its interface addresses and status. Columns come
        ' back as 0 = dev_name, 1 = ip, 2 = int_status.
        comm = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        Results = comm.ExecuteReader()
        While Results.Read()

            ' A match needs the same address on start_dev, an address that is not "UA", and an
            ' interface status of True. Its result then depends only on checkforsubinterface, and
            ' Exit Function skips the NAT and path checks.
            If (Results.Item(1) = des_ip) And (Results.Item(0) = start_dev) And (Results.Item(1) <> "UA") And (Results.Item(2) = True) Then
                route_ping = checkforsubinterface()

                If route_ping = True Then
                    response = vbNewLine & "Type escape sequence to abort." & vbNewLine & "Sending 5,100-byte ICMP Echos to  " & ip_add & " ," & vbNewLine & "Timeout is 2 seconds:" & vbNewLine & " !!!!! " & vbNewLine & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
                    route_ping = True
                Else
                    route_ping = False
                End If
                Results.Close()
                Exit Function
            End If

        End While
        Results.Close()

        ' glob_ip_dest reads des_ip and src_dev, so both must already be set at this point.
        If glob_ip_dest() = True Then
            response = vbNewLine & "Type escape sequence to abort." & vbNewLine & "Sending 5,100-byte ICMP Echos to  " & ip_add & " ," & vbNewLine & "Timeout is 2 seconds:" & vbNewLine & " !!!!! " & vbNewLine & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
            route_ping = True
        Else

            Dim End_index As Integer
            ind = 0

            comm = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)

            Results = comm.ExecuteReader()

            ' There are two passes over the same rows: the first counts src_dev's assigned
            ' addresses to size source_dev_int, and the second fills it. The array is only resized
            ' when at least one address is counted.
            While Results.Read()
                If (Results.Item(0) = src_dev) And ((Results.Item(1) <> "UA") And (Results.Item(1) <> "")) Then


                    ind = ind + 1

                End If
            End While
            Results.Close()

            If ind > 0 Then
                ReDim source_dev_int(ind - 1)
            End If


            comm = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
            Results = comm.ExecuteReader()
            ind = 0
            While Results.Read()
                If (Results.Item(0) = src_dev) And ((Results.Item(1) <> "UA") And (Results.Item(1) <> "")) Then

                    source_dev_int(ind) = Results.Item(1)

                    ind = ind + 1

                End If

            End While

            Results.Close()

            End_index = 0
            ' The path buffers are reset before the search: all_paths_ind holds just "0" and
            ' all_paths has a single element.
            ReDim all_paths_ind(End_index)
            all_paths_ind(End_index) = "0"
            ReDim all_paths(0)

            Call find_src_dev_category()
            Call path_find()

            ' The search counts as successful only if all_paths has grown past its initial single
            ' element (UBound greater than 0).
            If UBound(all_paths) <= 0 Then
                route_ping = False
            Else
                route_ping = True
            End If

            ip_next = ""
            ip_prev = ""
            ip_current = ""
        End If

    End Function

    ''' <summary>
    ''' True when src_dev has NAT enabled (nat_status = 1) and one of its inside-global entries
    ''' equals des_ip. OleDb binds "?" placeholders by position, so the two parameters must be added
    ''' in the order they appear in the query. Null values are sent as "".
    ''' </summary>
    Public Function glob_ip_dest() As Boolean
        Dim comm_static As OleDbCommand
        Dim record_static As OleDbDataReader

        comm_static = New OleDbCommand("SELECT [" & tbl_nat_inout & "].[inside_global] FROM " & tbl_nat_dev & " INNER JOIN " & tbl_nat_inout & " ON [" & tbl_nat_dev & "].[dev_no]=[" & tbl_nat_inout & "].[ref] where [" & tbl_nat_dev & "].[dev_name] = ? and [" & tbl_nat_dev & "].[nat_status] = 1 and [" & tbl_nat_inout & "].[inside_global] = ? ", con)
        comm_static.Parameters.AddWithValue("@dev_name", If(src_dev, ""))
        comm_static.Parameters.AddWithValue("@inside_global", If(des_ip, ""))

        record_static = comm_static.ExecuteReader()

        If record_static.HasRows Then
            glob_ip_dest = True
        Else
            glob_ip_dest = False
        End If
        record_static.Close()

    End Function
    ''' <summary>
    ''' Performs only the direct-interface test from route_ping, with no NAT or path fallback. It
    ''' returns False when no active interface on start_dev carries des_ip.
    ''' </summary>
    Private Function pingsame_device(ByVal ip_add As String) As Boolean
        pingsame_device = False
        Dim comm As OleDbCommand
        Dim Results As OleDbDataReader
        Dim ping_sdev As Boolean = False

        comm = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        Results = comm.ExecuteReader()
        While Results.Read()

            If (Results.Item(1) = des_ip) And (Results.Item(0) = start_dev) And (Results.Item(1) <> "UA") And (Results.Item(2) = True) Then
                ping_sdev = checkforsubinterface()

                If ping_sdev = True Then
                    response = vbNewLine & "Type escape sequence to abort." & vbNewLine & "Sending 5,100-byte ICMP Echos to  " & ip_add & " ," & vbNewLine & "Timeout is 2 seconds:" & vbNewLine & " !!!!! " & vbNewLine & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
                    pingsame_device = True
                Else
                    pingsame_device = False
                End If
                Results.Close()
                Exit Function
            End If

        End While
        Results.Close()

    End Function

    ''' <summary>
    ''' If any dot1q frame mapping exists, the result depends on whether the neighbour behind
    ''' des_ip's interface is trunking. Otherwise the result comes from checkforsamevlan.
    ''' </summary>
    Private Function checkforsubinterface() As Boolean
        checkforsubinterface = True

        Dim comm_findinterface_submode As OleDbCommand
        Dim record_findinterface_submode As OleDbDataReader

        Dim nxtdev_used As String = ""


        Dim flag_subinterface As Boolean
        Dim sub_int As Boolean

        Dim record_findfornewping As OleDbDataReader
        Dim nxtdev_usedforpingint As String
        Dim nxtdev_intnewping As String
        Dim nxtdev_noping As Integer
        Dim seleintfornewping As String
        Dim getdeviceid As Integer

        Dim identifyid As OleDbDataReader


        comm_findinterface_submode = New OleDbCommand("select * from frame_map inner join frame_ip on frame_ip.int_index = frame_map.ref where frame_map.encap_short ='dot1q'", con)
        record_findinterface_submode = comm_findinterface_submode.ExecuteReader()
        If record_findinterface_submode.HasRows Then


            ' Finds the next hops recorded for the interface that owns des_ip. Only neighbours
            ' whose device table id is 2 and whose dev_no is 1 are checked for trunk mode.
            comm_findinterface_submode = New OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip,dev_no FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? and next_hop_devname <>'UA'", con)
            comm_findinterface_submode.Parameters.AddWithValue("@ip", If(des_ip, ""))


            record_findfornewping = comm_findinterface_submode.ExecuteReader()

            While record_findfornewping.Read()

                nxtdev_usedforpingint = record_findfornewping.Item(0)
                nxtdev_intnewping = record_findfornewping.Item(1)
                nxtdev_noping = record_findfornewping.Item(3)


                ' The switch setting name is built from the neighbour's interface name. For
                ' example, interface "Fa0/1" becomes the variable "Fa0/1_trunk_opmode".
                seleintfornewping = nxtdev_intnewping & "_trunk_opmode"
                comm_findinterface_submode = New OleDbCommand("select * from device where Device_Name = ?", con)
                comm_findinterface_submode.Parameters.AddWithValue("@Device_Name", If(nxtdev_usedforpingint, ""))
                identifyid = comm_findinterface_submode.ExecuteReader()
                If identifyid.HasRows Then
                    identifyid.Read()
                    ' getdeviceid is not reset per row, so a neighbour missing from the device
                    ' table reuses the previous row's id.
                    getdeviceid = identifyid.Item(0)
                End If
                identifyid.Close()
                If getdeviceid = 2 AndAlso nxtdev_noping = 1 Then
                    nxtdev_used = functoret_trunkmode_forswitch(seleintfornewping, nxtdev_usedforpingint)
                End If
            End While


            record_findfornewping.Close()


            ' Only the value from the last qualifying neighbour is compared, and it must be
            ' exactly "trunk".
            If nxtdev_used = "trunk" Then
                flag_subinterface = True
            Else
                flag_subinterface = False
            End If
        Else
            sub_int = checkforsamevlan()

        End If

        record_findinterface_submode.Close()

        ' The initial True is always overwritten here. Only one of the two flags can have been
        ' assigned, and the other stays False.
        If flag_subinterface = True Or sub_int = True Then
            checkforsubinterface = True
        Else
            checkforsubinterface = False
        End If

    End Function

    ''' <summary>
    ''' Looks up a per-switch setting: each row of rvblestble is a variable, and each column is
    ''' named after a device. The device's column is matched without regard to case.
    ''' </summary>
    Private Function functoret_trunkmode_forswitch(ByVal findtrunk As String, ByVal nxtdev_used As String) As String
        Dim dataadapt As OleDbDataAdapter
        Dim dtable As New DataTable
        Dim rowval As DataRow
        Dim colobj As DataColumn
        Dim rwalue As String

        dataadapt = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = ? ", con)
        dataadapt.SelectCommand.Parameters.AddWithValue("@Config_Variable", If(findtrunk, ""))
        dataadapt.Fill(dtable)


        If dtable.Rows.Count > 0 Then
            For Each rowval In dtable.Rows
                For Each colobj In dtable.Columns

                    If StrComp(colobj.ColumnName, nxtdev_used, CompareMethod.Text) = 0 Then
                        rwalue = rowval(colobj)


                        Exit For
                    End If

                Next

                ' Only the first matching row is examined. If there are no rows or no column
                ' matches, the function returns Nothing.
                Exit For

            Next

        End If

        dtable.Rows.Clear()
        Return rwalue

    End Function

    ''' <summary>
    ''' When vlan_info has rows, compares the VLAN of the switch port next to the current device
    ''' with the VLAN of the switch port next to the target address, and also requires trunking
    ''' between those switches. An empty vlan_info leaves the result True.
    ''' </summary>
    Private Function checkforsamevlan() As Boolean
        Dim comm As OleDbCommand
        Dim devnoping As Integer
        Dim record As OleDbDataReader
        Dim record_findfornewping As OleDbDataReader
        Dim getdeviceid As Integer
        Dim srvlanip As Integer
        Dim ping_scripint As Boolean
        Dim nxtdev_noforpingip As Integer
        Dim srcvlanfornewping As Integer
        Dim selectintfornewping As String
        Dim seleintfornewping As String
        Dim nxtdev_usedforpingint As String = ""
        Dim nxtdev_intnewping As String = ""

        Dim nxtdev_usedforpingchktrunk As String = ""
        Dim nxtdev_intforpingchktrunk As String = ""


        checkforsamevlan = True

        ping_scripint = True


        comm = New OleDbCommand("select * from vlan_info", con)

        record = comm.ExecuteReader()

        If record.HasRows Then


            comm = New OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip,dev_no FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and next_hop_devname <>'UA' ", con)
            comm.Parameters.AddWithValue("@dev_name", If(deviceused, ""))


            record_findfornewping = comm.ExecuteReader()

            ' For each switch neighbour of deviceused, the VLAN of the facing port is read through
            ' its "<interface>_vlan" setting. The last switch neighbour's value is the one kept.
            While record_findfornewping.Read()

                nxtdev_usedforpingint = record_findfornewping.Item(0)
                nxtdev_intnewping = record_findfornewping.Item(1)
                devnoping = record_findfornewping.Item(3)

                selectintfornewping = nxtdev_intnewping & "_vlan"

                getdeviceid = fetch_deviceid(nxtdev_usedforpingint)


                If getdeviceid = 2 Then
                    srcvlanfornewping = srcvlan_numfor_switch(selectintfornewping, nxtdev_usedforpingint)

                End If

            End While
            record_findfornewping.Close()


            comm = New OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip,dev_no FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip] = ? and next_hop_devname <>'UA'", con)
            ' des_ip1 is the target recorded by the caller, not des_ip. This second scan therefore
            ' takes the VLAN on the switch side of the destination.
            comm.Parameters.AddWithValue("@ip", If(des_ip1, ""))


            record_findfornewping = comm.ExecuteReader()

            While record_findfornewping.Read()

                nxtdev_usedforpingchktrunk = record_findfornewping.Item(0)
                nxtdev_intforpingchktrunk = record_findfornewping.Item(1)
                nxtdev_noforpingip = record_findfornewping.Item(3)


                selectintfornewping = nxtdev_intforpingchktrunk & "_vlan"

                seleintfornewping = nxtdev_intforpingchktrunk & "_trunk_opmode"
                getdeviceid = fetch_deviceid(nxtdev_usedforpingchktrunk)

                If getdeviceid = 2 Then
                    srvlanip = srcvlan_numfor_switch(selectintfornewping, nxtdev_usedforpingchktrunk)
                End If
            End While
            record_findfornewping.Close()


            ' The last neighbour names from the two scans are compared. If either scan found none,
            ' an empty name is passed.
            ping_scripint = checkfor_trunking_enabled_betswitches(nxtdev_usedforpingint, nxtdev_usedforpingchktrunk)

            ' Both VLAN numbers start at 0. So if neither side reaches a switch, they compare
            ' equal and only the trunk check decides.
            If srcvlanfornewping = srvlanip And ping_scripint = True Then
                checkforsamevlan = True
            Else
                checkforsamevlan = False
            End If

        End If
        record.Close()

    End Function


    ''' <summary>
    ''' For each of the two devices, the last switch neighbour's trunk mode, VTP password and VTP
    ''' domain are collected. The devices are then accepted only when those settings agree.
    ''' </summary>
    Private Function checkfor_trunking_enabled_betswitches(ByVal nxtdev_used As String, ByVal nxtdev_used1 As String) As Boolean

        Dim comm_findinterface_submode As OleDbCommand
        Dim record_findfornewping As OleDbDataReader

        Dim nxtdev_used_trunk As String = ""
        Dim nxtdev_int_trunk As String = ""
        Dim getdeviceid As Integer

        Dim findtrunk As String
        Dim trunk_dev As String = ""
        Dim vtp_dom_nxtdev_used As String
        Dim vtp_pas_nxtdev_used As String
        Dim vtp_domnxtdev_used As String
        Dim vtp_passnxtdev_used As String

        Dim nxtdev_used_trunk1 As String = ""
        Dim nxtdev_int_trunk1 As String = ""
        Dim findtrunk1 As String
        Dim trunk_dev1 As String = ""

        vtp_pas_nxtdev_used = ""
        vtp_dom_nxtdev_used = ""
        vtp_domnxtdev_used = ""
        vtp_passnxtdev_used = ""

        checkfor_trunking_enabled_betswitches = True

        comm_findinterface_submode = New OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and next_hop_devname <>'UA'", con)
        comm_findinterface_submode.Parameters.AddWithValue("@dev_name", If(nxtdev_used, ""))


        record_findfornewping = comm_findinterface_submode.ExecuteReader()

        While record_findfornewping.Read()

            nxtdev_used_trunk = record_findfornewping.Item(0)
            nxtdev_int_trunk = record_findfornewping.Item(1)

            ' Only neighbours with device id 2 contribute. When several do, the last one
            ' overwrites the earlier values.
            getdeviceid = fetch_deviceid(nxtdev_used_trunk)

            If getdeviceid = 2 Then
                findtrunk = nxtdev_int_trunk & "_trunk_opmode"
                trunk_dev = functoret_trunkmode_forswitch(findtrunk, nxtdev_used_trunk)

                vtp_pas_nxtdev_used = fetch_vtppass(nxtdev_used_trunk)
                vtp_dom_nxtdev_used = fetch_vtpdomainname(nxtdev_used_trunk)
            End If

        End While


        record_findfornewping.Close()

        comm_findinterface_submode = New OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and next_hop_devname<> 'UA'", con)
        comm_findinterface_submode.Parameters.AddWithValue("@dev_name", If(nxtdev_used1, ""))


        record_findfornewping = comm_findinterface_submode.ExecuteReader()

        While record_findfornewping.Read()

            nxtdev_used_trunk1 = record_findfornewping.Item(0)
            nxtdev_int_trunk1 = record_findfornewping.Item(1)
            getdeviceid = fetch_deviceid(nxtdev_used_trunk1)

            If getdeviceid = 2 Then
                findtrunk1 = nxtdev_int_trunk1 & "_trunk_opmode"
                trunk_dev1 = functoret_trunkmode_forswitch(findtrunk1, nxtdev_used_trunk1)

                vtp_passnxtdev_used = fetch_vtppass(nxtdev_used_trunk1)
                vtp_domnxtdev_used = fetch_vtpdomainname(nxtdev_used_trunk1)
            End If

        End While

        record_findfornewping.Close()

        ' If either side has no trunk mode recorded, the comparison is skipped and the result
        ' stays True. Otherwise both must be "trunk" with equal VTP password and domain.
        If trunk_dev <> "" And trunk_dev1 <> "" Then

            If vtp_pas_nxtdev_used = vtp_passnxtdev_used And vtp_dom_nxtdev_used = vtp_domnxtdev_used And (trunk_dev = "trunk" And trunk_dev1 = "trunk") Then
                checkfor_trunking_enabled_betswitches = True

            Else
                checkfor_trunking_enabled_betswitches = False
            End If
        End If

    End Function

End Module
