' Renders the text of router and switch show commands (CDP, hosts, compression, startup and
' running config, interface detail) into the shared string buffer1, using the shared connection
' con. Most values come from the config table named by rvblestble, where each row is keyed by
' Config_Variable and each device has its own column. That column is found by matching deviceused
' while ignoring case, and only the first returned row counts. Other data comes from joined device
' and interface tables and from host and AAA tables. Each Sub here overwrites buffer1 rather than
' appending to it, so the caller must read buffer1 before the next display call.
Option Strict Off
Option Explicit On
Imports System.Data.Oledb
Partial Module modcon
	
    ''' <summary>
    ''' Builds the "show cdp" summary. If CDP is enabled for the device, it reads the send interval,
    ''' holdtime and advertise setting from three config rows and formats them; otherwise it writes
    ''' the not-enabled message.
    ''' </summary>
    Private Sub disp_routercdpdet()
        Dim adapter As OleDbDataAdapter
        Dim data_set As DataTable
        Dim display_cnt As String
        Dim display_str As String

        display_cnt = ""

        data_set = New DataTable()

        Dim CDP_SENDTIME As String
        Dim CDP_HOLDTIME As String
        Dim CDP_ADVERTISE As String

        ' These start empty so that a missing row or device column leaves a blank in the output
        ' instead of an unset value.
        CDP_SENDTIME = ""
        CDP_HOLDTIME = ""
        CDP_ADVERTISE = ""

        If check_cdpenabled() Then
            adapter = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'cdp_send' ", con)
            adapter.Fill(data_set)

            Dim row As DataRow
            Dim column As DataColumn
            ' Only the first returned row is scanned (see the outer Exit For), and the value is
            ' taken from the column whose name equals the device name, ignoring case; for example,
            ' column "Router1" matches deviceused "router1".
            For Each row In data_set.Rows
                For Each column In data_set.Columns
                    If StrComp(column.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        CDP_SENDTIME = row(column)
                        Exit For

                    End If

                Next
                Exit For
            Next
            ' Clearing the rows lets the same DataTable be reused. Without it the next Fill would
            ' append below the cdp_send row, and the first-row scan would pick that row again.
            data_set.Rows.Clear()

            adapter = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'cdp_holdtime' ", con)
            adapter.Fill(data_set)

            For Each row In data_set.Rows
                For Each column In data_set.Columns
                    If StrComp(column.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        CDP_HOLDTIME = row(column)
                        Exit For

                    End If

                Next
                Exit For
            Next
            data_set.Rows.Clear()

            adapter = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'cdp_advertise' ", con)
            adapter.Fill(data_set)

            For Each row In data_set.Rows
                For Each column In data_set.Columns
                    If StrComp(column.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        CDP_ADVERTISE = row(column)
                        Exit For

                    End If

                Next
                Exit For
            Next
            data_set.Rows.Clear()

            display_cnt = "Global CDP information:" & vbCrLf & "Sending CDP packets every " & CDP_SENDTIME & " seconds" & vbCrLf & "Sending a holdtime value of " & CDP_HOLDTIME & " seconds" & vbCrLf & "sending CDPV2 advertisements is " & CDP_ADVERTISE
            display_str = display_cnt & vbCrLf
            buffer1 = display_str
        Else
            display_cnt = "% CDP is not enabled"
            display_str = display_cnt & vbCrLf
            buffer1 = display_str

        End If


    End Sub
    ''' <summary>
    ''' Returns True only when the device's cdp_enabled value is exactly "enable". "disable", a
    ''' missing row or any other text all leave the function at the Boolean default, False.
    ''' </summary>
    Private Function check_cdpenabled() As Boolean
        Dim adapter As OleDbDataAdapter
        Dim colValue As String
        Dim data_set As DataTable

        data_set = New DataTable()

        colValue = ""

        adapter = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'cdp_enabled' ", con)
        adapter.Fill(data_set)

        Dim row As DataRow
        Dim column As DataColumn
        For Each row In data_set.Rows
            For Each column In data_set.Columns
                If StrComp(column.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    colValue = row(column)
                    Exit For

                End If

            Next
            Exit For
        Next
        ' Rows cleared after the scan so the table holds no leftover row.
        data_set.Rows.Clear()

        If colValue = "enable" Then
            check_cdpenabled = True

        ElseIf colValue = "disable" Then
            check_cdpenabled = False

        End If

    End Function

    ''' <summary>
    ''' Formats the host name and address from the host_name and host_ip config rows for the current
    ''' device.
    ''' </summary>
    Private Sub disp_routerhostdet()
        Dim adapter As OleDbDataAdapter
        Dim data_set As DataTable
        Dim display_cnt As String
        Dim display_str As String

        Dim HOSTNM As String
        Dim HOSTNMIP As String
        HOSTNM = ""
        HOSTNMIP = ""
        data_set = New DataTable()
        display_str = ""

        Dim row As DataRow
        Dim column As DataColumn

        adapter = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'host_name' ", con)
        adapter.Fill(data_set)

        For Each row In data_set.Rows
            For Each column In data_set.Columns
                If StrComp(column.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    HOSTNM = row(column)
                    Exit For

                End If
            Next
            Exit For
        Next
        ' Cleared so that the host_ip row is the first row the next scan sees.
        data_set.Rows.Clear()

        adapter = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'host_ip' ", con)
        adapter.Fill(data_set)

        For Each row In data_set.Rows
            For Each column In data_set.Columns
                If StrComp(column.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    HOSTNMIP = row(column)
                    Exit For

                End If
            Next
            Exit For
        Next

        display_cnt = "Host Name: " & HOSTNM & vbCrLf & "Host Address : " & HOSTNMIP
        display_str = display_cnt & vbCrLf
        buffer1 = display_str

    End Sub
    ''' <summary>
    ''' Lists every host_table row for the device, looked up by its device number, in two aligned
    ''' columns under a header.
    ''' </summary>
    Private Sub display_router_hostdet()
        Dim dev_ref As Integer
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim hostnm_ref As String
        Dim hostnmip_ref As String
        Dim disp_str As String
        Dim return_str As String


        return_str = ""
        dev_ref = functoret_devnumfrom_routdevtable(deviceused)
        disp_str = "Host Name                  Host Address"
        ' The device number is joined into the SQL as an integer.
        cmd = New OleDbCommand("select * from host_table where Dev_ref=" & dev_ref, con)
        reader = cmd.ExecuteReader


        Do While reader.Read
            ' Columns are read by position: the first two columns of host_table are taken as the
            ' name and the address.
            hostnm_ref = reader(0)
            hostnmip_ref = reader(1)
            ' Pads the name to 27 characters so the address lines up under "Host Address". For
            ' example, a 10-character name gets 17 spaces, so the address starts after 27
            ' characters. This assumes names are at most 27 characters long.
            return_str = return_str & vbCrLf & hostnm_ref & Space(27 - Len(hostnm_ref)) & hostnmip_ref

        Loop
        reader.Close()

        disp_str = disp_str & return_str
        buffer1 = disp_str & vbCrLf


    End Sub

    ''' <summary>
    ''' Returns fixed compression statistics for serial0. There is no database read, so the output
    ''' is the same for every device.
    ''' </summary>
    Private Sub disp_routercompressdet()
        Dim disp_cnt As String

        disp_cnt = ""
        disp_cnt = "serial0" & vbCrLf & "Software compression enabled" & vbCrLf & "Uncompressed bytes xmt/rcv 14181/20567" & vbCrLf & "1 min avg ratio xmt/rcv 2.675/3.157" & vbCrLf & "5 min avg ratio xmt/rcv 2.125/2.671" & vbCrLf & "10 min avg ratio xmt/rcv 2.212/2.915"
        buffer1 = disp_cnt & vbCrLf

    End Sub
    ''' <summary>
    ''' Shows the device's startup-config value. The stored value "fncopy" works as a marker: it
    ''' triggers fncopy and then a fresh read, so the text shown is whatever the table holds after
    ''' that call.
    ''' </summary>
    Private Sub disp_switch_startupconfig()
        Dim adapter As OleDbDataAdapter
        Dim colValue As String
        Dim data_set As DataTable

        colValue = ""

        data_set = New DataTable()

        adapter = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'startup-config' ", con)
        adapter.Fill(data_set)

        Dim row As DataRow
        Dim column As DataColumn
        For Each row In data_set.Rows
            For Each column In data_set.Columns
                If StrComp(column.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    colValue = row(column)
                    Exit For

                End If

            Next
            Exit For
        Next
        If colValue = "fncopy" Then
            fncopy()
            ' Rows are cleared before refilling so that the re-read value, not the old marker row,
            ' is the first row scanned.
            data_set.Rows.Clear()
            adapter = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'startup-config' ", con)
            adapter.Fill(data_set)
            For Each row In data_set.Rows
                For Each column In data_set.Columns
                    If StrComp(column.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        colValue = row(column)
                        Exit For

                    End If

                Next
                Exit For
            Next

        End If


        ' If the row or the device column is missing, colValue stays "" and buffer1 becomes just a
        ' line break.
        buffer1 = colValue & vbCrLf


    End Sub
    ''' <summary>
    ''' Follows the same steps as disp_switch_startupconfig, including the fncopy marker and
    ''' re-read, so changes to that handling must be made in both routines.
    ''' </summary>
    Private Sub disp_router_startupconfig()
        Dim adapter As OleDbDataAdapter
        Dim colValue As String
        Dim data_set As DataTable

        colValue = ""

        data_set = New DataTable()

        adapter = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'startup-config' ", con)
        adapter.Fill(data_set)

        Dim row As DataRow
        Dim column As DataColumn
        For Each row In data_set.Rows
            For Each column In data_set.Columns
                If StrComp(column.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    colValue = row(column)
                    Exit For

                End If

            Next
            Exit For
        Next
        If colValue = "fncopy" Then
            fncopy()
            data_set.Rows.Clear()
            adapter = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'startup-config' ", con)
            adapter.Fill(data_set)
            For Each row In data_set.Rows
                For Each column In data_set.Columns
                    If StrComp(column.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        colValue = row(column)
                        Exit For

                    End If

                Next
                Exit For
            Next

        End If


        buffer1 = colValue & vbCrLf


    End Sub
    ''' <summary>
    ''' Builds "show interfaces" text for interface_type on deviceused. IP, mask and status come
    ''' from the joined device and IP tables, description, bandwidth, keepalive and encapsulation
    ''' come from helper lookups, and the counters are fixed text.
    ''' </summary>
    Private Sub disp_routerintdet1()

        Dim int_ipdet As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader

        int_ipdet = "" 'last empty string used to return the value;may be done in other way
        Dim int_status As Boolean
        int_status = False

        Dim rout_encap As String
        rout_encap = ""
        Dim keepalive As String
        Dim rout_lipadd As String
        Dim rout_mask As String
        Dim int_desc As String
        Dim int_bandwidth As String

        Dim loc_int_stat As String
        loc_int_stat = ""
        Dim str_intname As String

        ' OleDb binds the ? placeholders by position, so the two parameters must be added in this
        ' order; the parameter names are ignored.
        cmd = New OleDbCommand("SELECT [" & riptbl & "].[ip],[" & riptbl & "].[mask],[" & riptbl & "].[int_status] from " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[int_name]=?", con)
        ' A Nothing name is replaced by "" so AddWithValue always gets a value. An empty name
        ' matches no row.
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        cmd.Parameters.AddWithValue("@int_name", If(interface_type, ""))
        reader = cmd.ExecuteReader()

        ' Only the first matching row is used. With no rows, int_ipdet stays empty and buffer1
        ' ends up as a single line break.
        If (reader.HasRows) Then

            reader.Read()
            int_bandwidth = fetchbandwidthoftheinterface(interface_type)

            int_desc = fetch_interfacedescription()
            ' "nill" marks an unset description and is shown as "Not Set".
            If int_desc = "nill" Then
                int_desc = "Not Set"

            End If
            keepalive = fetch_interfacekeepalivedet(interface_type)
            rout_lipadd = reader(0)
            rout_mask = reader(1)

            ' For any interface whose upper-cased name contains "ETHERNET" (so "FastEthernet0/0"
            ' qualifies), a missing address ("UA" or "Not Set") falls back to the DHCP lookup. If
            ' that also returns "UA", the address is shown as "Not Set".
            If InStr(UCase(interface_type), "ETHERNET") > 0 Then
                If rout_lipadd = "UA" Or rout_lipadd = "Not Set" Then
                    rout_lipadd = fnd_dhcp_add(interface_type, deviceused)
                    If rout_lipadd = "UA" Then
                        rout_lipadd = "Not Set"
                    End If
                End If
            End If

            ' The mask follows the same fallback as the address, using the DHCP mask lookup.
            If InStr(UCase(interface_type), "ETHERNET") > 0 Then
                If rout_mask = "UA" Or rout_mask = "Not Set" Then
                    rout_mask = fnd_dhcp_maskadd(interface_type, deviceused)
                    If rout_mask = "UA" Then
                        rout_mask = "Not Set"
                    End If
                End If
            End If


            ' The third column is a Boolean, and the same up/down word is used for both the
            ' interface status and the line-protocol status.
            int_status = reader(2)
            rout_encap = fetchencapfor_interface()

            If int_status = True Then
                loc_int_stat = "up"
            Else
                loc_int_stat = "down"

            End If
            str_intname = interface_type
            ' The display name is passed through functocheck_waninterfaces before printing, so the
            ' name shown can differ from interface_type.
            str_intname = functocheck_waninterfaces(str_intname)


            ' The leading vbCrLf makes the output start with a blank line. MTU, delay, hardware
            ' type and all counters are constant text; only the name, status, description,
            ' address, mask, bandwidth, encapsulation and keepalive vary.
            int_ipdet = int_ipdet & vbCrLf & str_intname & " is " & loc_int_stat & vbCrLf & "line protocol is " & loc_int_stat & vbCrLf & "Hardware is PowerQUICC Serial" & vbCrLf & "Description " & int_desc & vbCrLf & "Internet address is " & rout_lipadd & ", subnet mask is " & rout_mask & vbCrLf & "MTU 1500 bytes, BW " & int_bandwidth & " Kbit, DLY 20001 usec,rely 255/255," & vbCrLf & "txload 1/255, rxload 1/255" & vbCrLf & "Encapsulation " & rout_encap & " , loopback not set" & vbCrLf & "Keepalive " & keepalive & vbCrLf & "Last input never, output never, output hang never" & vbCrLf & "Last clearing of show interface counters 00:16:26" & vbCrLf & "Queueing(strategy) : fifo()" & vbCrLf & "Output queue 0/40, 0 drops; input queue 0/75, 0 drops" & vbCrLf & "5 minute input rate 0 bits/sec, 0 packets/sec" & vbCrLf & "5 minute output rate 0 bits/sec, 0 packets/sec" & vbCrLf & "0 packets input, 0 bytes, 0 no buffer" & vbCrLf & "Received 0 broadcasts, 0 runts, 0 giants, 0 throttles" & vbCrLf & "0 input errors, 0 CRC, 0 frame, 0 overrun, 0 ignored, 0 abort" & vbCrLf & "0 packets output, 0 bytes, 0 underruns" & vbCrLf & "0 output errors, 0 collisions, 13 interface resets" & vbCrLf & "0 output buffer failures, 0 output buffers swapped out" & vbCrLf & "0 carrier(transitions)" & vbCrLf & "DCD=up  DSR=up  DTR=down  RTS=down  CTS=up"

        End If
        reader.Close()

        buffer1 = int_ipdet & vbCrLf


    End Sub
    ''' <summary>
    ''' Returns the encapsulation for the current device and interface, or "" when no row matches.
    ''' It reads column 11 of SELECT * over the join, so the result depends on the column order of
    ''' int_device followed by int_det.
    ''' </summary>
    Private Function fetchencapfor_interface() As String
        Dim str_encap As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader

        str_encap = ""

        cmd = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name=?", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        cmd.Parameters.AddWithValue("@int_name", If(interface_type, ""))


        reader = cmd.ExecuteReader()
        If (reader.HasRows) Then
            reader.Read()

            str_encap = reader(11)

        End If
        reader.Close()

        fetchencapfor_interface = str_encap
    End Function
    ''' <summary>
    ''' Returns the fourth space-separated token of query_rec when showquery has exactly four
    ''' tokens, with "interfaces" third and "serial" or "ethernet" fourth. For example, "show ip
    ''' interfaces serial" has UBound 3 and qualifies; any other shape returns "".
    ''' </summary>
    Private Function functo_retportnum(ByVal showquery As String) As String
        Dim portnum As String
        portnum = ""
        Dim spl_ar_query1() As String
        Dim spl_ar() As String

        ' The split is on single spaces, so doubled spaces create empty tokens and change the
        ' token count.
        spl_ar_query1 = Split(showquery, " ")

        If (UBound(spl_ar_query1) = 3) Then
            If spl_ar_query1(2) = "interfaces" And (spl_ar_query1(3) = "serial" Or spl_ar_query1(3) = "ethernet") Then


                ' The token is taken from query_rec, not from showquery, so query_rec must hold at
                ' least four tokens here.
                spl_ar = Split(query_rec, " ")
                portnum = spl_ar(3)

            End If

        End If

        functo_retportnum = portnum


    End Function
    ''' <summary>
    ''' Builds "show running-config" text in this order: a fixed header with the hostname, secret
    ''' passwords and interface addresses; the banner; "End"; then the console, aux and vty line
    ''' settings; then the RIP, EIGRP, OSPF and AAA sections.
    ''' </summary>
    Private Sub disp_routerrunningconfigdet()

        Dim line_vty_passwd As String
        Dim line_aux_passwd As String
        Dim line_con_passwd As String

        Dim run_output As String
        run_output = ""
        Dim ip_add As String
        ip_add = functoret_ipintdet()

        Dim bannerstr As String
        bannerstr = fetch_bannerdet()
        ' A banner line is written only for real text. An empty value or "Unassigned" leaves an
        ' empty line between the "!" separators.
        If Not (bannerstr = "") And Not (bannerstr = "Unassigned") Then
            bannerstr = "banner motd # " & bannerstr & " #"
        Else
            bannerstr = ""
        End If
        Dim secretpass As String
        secretpass = fetchenandsecretpass()
        run_output = "Building configuration..." & vbCrLf & "Current configuration:" & vbCrLf & "!" & vbCrLf & " Version 12.0" & vbCrLf & "service timestamps debug uptime" & vbCrLf & "service timestamps log uptime" & vbCrLf & "no service password-encryption" & vbCrLf & "!" & vbCrLf & "hostname " & device & vbCrLf & "!" & vbCrLf & secretpass & vbCrLf & "!" & vbCrLf & "ip subnet - zero" & vbCrLf & "!" & vbCrLf & "!" & vbCrLf & ip_add
        run_output = run_output & vbCrLf & "no ip directed-broadcast" & vbCrLf & "no fair - queue" & vbCrLf & "!" & vbCrLf & "!"
        run_output = run_output & vbCrLf & "ip classless" & vbCrLf & "no ip http server" & vbCrLf & "!" & vbCrLf & bannerstr & vbCrLf & "!" & vbCrLf & "no scheduler allocate" & vbCrLf & "End"

        line_con_passwd = fetchlineconsolpass()
        line_aux_passwd = fetchauxpass()
        line_vty_passwd = fetchvtypass()

        ' "nill" is the unset marker. A set password adds "Password" and "login" lines and is
        ' encrypted first when password encryption is on; that check is made separately for each
        ' line type.
        If Not (line_con_passwd = "nill") Then
            If check_passwordencryption_enabled() Then
                line_con_passwd = Encrypt(line_con_passwd)
            End If
            run_output = run_output & vbCrLf & "line cons 0" & vbCrLf & "Password " & line_con_passwd & vbCrLf & "login"
        Else
            run_output = run_output & vbCrLf & "line cons 0"
        End If

        If Not (line_aux_passwd = "nill") Then
            If check_passwordencryption_enabled() Then
                line_aux_passwd = Encrypt(line_aux_passwd)
            End If
            run_output = run_output & vbCrLf & "line aux 0" & vbCrLf & "Password " & line_aux_passwd & vbCrLf & "login"
        Else
            run_output = run_output & vbCrLf & "line aux 0"
        End If

        If Not (line_vty_passwd = "nill") Then

            If check_passwordencryption_enabled() Then
                line_vty_passwd = Encrypt(line_vty_passwd)
            End If
            run_output = run_output & vbCrLf & "line vty 0 4 " & vbCrLf & "Password " & line_vty_passwd & vbCrLf & "login"
        Else
            run_output = run_output & vbCrLf & "line vty 0 4"
        End If

        ' Each protocol section is appended on its own line after "End", even when its helper
        ' returns "".
        run_output = run_output & vbCrLf & functoret_ripprotdet()


        run_output = run_output & vbCrLf & functoret_eigrpprotdet()

        run_output = run_output & vbCrLf & functoret_ospfprotdet()


        run_output = run_output & vbCrLf & functoret_AAAdet()


        buffer1 = run_output & vbCrLf

    End Sub
    ''' <summary>
    ''' Returns the AAA configuration lines from the device's aaaservtbl row, or "" when there is no
    ''' row or AAA is off.
    ''' </summary>
    Private Function functoret_AAAdet() As String
        Dim aaalogin_str As String
        Dim aaa_on_off As Boolean
        Dim aaalogin_name As String
        Dim aaaauth_str As String
        Dim tacacsservname As String
        Dim tacacssecondservname As String
        Dim devnum As Integer
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim priviledgelvl As Integer
        Dim tacacsusername As String
        Dim tacasppasswd As String
        Dim return_value As String

        return_value = ""
        devnum = functoret_devnumfrom_routdevtable(deviceused)
        ' The device number is joined into the SQL as an integer. Only the first returned row is
        ' read below.
        cmd = New OleDbCommand("select * from aaaservtbl where dev_no=" & devnum, con)

        reader = cmd.ExecuteReader()

        If (reader.HasRows) Then

            reader.Read()

            ' Columns are read by position: 1 is the on/off flag, and 2 to 8 feed the login list,
            ' authorization, primary and secondary server, username, password and privilege level.
            ' DBNull values become "" or 0.
            aaa_on_off = reader(1)
            aaalogin_str = IIf(IsDBNull(reader(2)), "", reader(2))
            aaaauth_str = IIf(IsDBNull(reader(3)), "", reader(3))
            tacacsservname = IIf(IsDBNull(reader(4)), "", reader(4))
            tacacssecondservname = IIf(IsDBNull(reader(5)), "", reader(5))
            tacacsusername = IIf(IsDBNull(reader(6)), "", reader(6))
            tacasppasswd = IIf(IsDBNull(reader(7)), "", reader(7))
            priviledgelvl = IIf(IsDBNull(reader(8)), 0, reader(8))


            ' Nothing is emitted unless the flag is set; each optional line is added only when its
            ' value is non-empty.
            If aaa_on_off Then
                return_value = "aaa new-model"
                If aaalogin_str <> "" Then
                    return_value = return_value & vbCrLf & "aaa authentication login " & aaalogin_str

                End If
                If aaaauth_str <> "" Then
                    return_value = return_value & vbCrLf & "authorization exec " & aaaauth_str

                End If
                If tacacsservname <> "" Then
                    return_value = return_value & vbCrLf & "tacacs server " & tacacsservname & " primary"

                End If
                ' The username line depends only on the user name. An empty password still prints
                ' "password " followed by nothing, and a null privilege level prints 0.
                If tacacsusername <> "" Then
                    return_value = return_value & vbCrLf & "username " & tacacsusername & " privilege " & priviledgelvl & " password " & tacasppasswd

                End If

            End If


        Else
            return_value = ""


        End If
        reader.Close()
        functoret_AAAdet = return_value
    End Function
End Module
