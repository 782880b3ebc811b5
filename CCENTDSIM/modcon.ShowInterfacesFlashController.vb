' Builds the text of simulated device "show" outputs (interfaces, flash, banner, command history,
' controller) from the database on the shared connection con, for the device named in deviceused,
' and leaves the result in the shared buffer1. Many values come from one lookup pattern: load the
' rvblestble row whose Config_Variable names a setting, then take the value in the column whose
' name matches deviceused, ignoring case. Switch interface output is assembled from four parallel
' twelve-slot arrays (line state, protocol, duplex, speed) plus fixed addresses, all indexed so
' slot i is port FastEthernet0/(i+1). Router interface output walks a join of the device and IP
' tables and falls back to DHCP data for unset Ethernet addresses. The history routine appends to
' buffer1; the other display routines replace it.
Partial Module modcon


    ''' <summary>
    ''' Returns the DHCP subnet mask for an interface, or "UA" when the interface has no
    ''' DHCP-assigned address. It takes three reads in order: the device's number (first column of
    ''' its rdevtble row), that device's ip_add for the interface in dhcp_info_tbl, and then the
    ''' mask. If the device has no row, itemno stays 0 and the second query searches with ref 0.
    ''' </summary>
    Public Function fnd_dhcp_maskadd(ByVal inttype As String, ByVal devname As String) As String
        Dim itemno As Integer
        Dim readerobj As OleDb.OleDbDataReader
        Dim tmpmaskname As String
        Dim ipaddname As String = ""
        'if dhcp server is to be configured this function first finds out the ip address added to the device interface
        Dim sqldev As String = "SELECT * from " & rdevtble & " where dev_name = ? "
        Dim query1 As New OleDb.OleDbCommand(sqldev, con)
        query1.Parameters.AddWithValue("@dev_name", devname)
        readerobj = query1.ExecuteReader
        If (readerobj.HasRows) Then
            readerobj.Read()
            itemno = readerobj(0)
        End If
        readerobj.Close()

        sqldev = "select ip_add from dhcp_info_tbl where ref=? and int_name =?"
        query1 = New OleDb.OleDbCommand(sqldev, con)
        query1.Parameters.AddWithValue("@ref", itemno)
        query1.Parameters.AddWithValue("@int_name", inttype)
        readerobj = query1.ExecuteReader
        If (readerobj.HasRows) Then
            readerobj.Read()
            ipaddname = readerobj(0)
        End If
        readerobj.Close()

        ' An address counts as assigned unless it is "UA" or empty. The mask is then read from the
        ' first row with dhcp_type 'server', whichever device that row belongs to.
        If ipaddname <> "UA" And ipaddname <> "" Then
            query1 = New OleDb.OleDbCommand("select mask_add from dhcp_info_tbl where dhcp_type='server'", con)
            readerobj = query1.ExecuteReader
            If (readerobj.HasRows) Then
                readerobj.Read()
                tmpmaskname = readerobj(0)
            End If
        Else
            tmpmaskname = "UA"
        End If
        ' In the Else branch this reader was already closed above. Closing it again has no effect.
        readerobj.Close()
        fnd_dhcp_maskadd = tmpmaskname
    End Function

    ''' <summary>
    ''' Builds the switch interface report in buffer1. First comes a Vlan 1 block whose states come
    ''' from the FastEthernet1_line and FastEthernet1_prot settings. Then comes one block for each
    ''' of the twelve ports, built from the parallel arrays returned by the helper functions. Each
    ''' block ends with the same fixed counter text.
    ''' </summary>
    Private Sub disp_switchintdet()
        Dim interfacedet As String
        Dim contbfrintsta As String
        Dim strtempspek() As String
        Dim strtemhdplex() As String
        Dim strtempset As String
        Dim strtempports As String
        Dim st() As String
        Dim tmpprotsta() As String
        Dim itemno As Integer
        Dim ct As DataRow
        Dim tmpaddname() As String
        strtempports = ""
        Dim fastethlinesta As String = ""
        Dim fastethprotsta As String = ""
        Dim table123 As New DataTable()
        Dim sqldat1 As New OleDb.OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'FastEthernet1_line' ", con)
        sqldat1.Fill(table123)

        For Each ct In table123.Rows
            For Each rownum As DataColumn In table123.Columns
                ' Matches the column named after the current device, ignoring case. GoTo leaves
                ' both loops on the first match, so later rows cannot overwrite the value.
                If (StrComp(rownum.ColumnName, deviceused, CompareMethod.Text) = 0) Then
                    fastethlinesta = ct(rownum)
                    GoTo id1
                End If
            Next

        Next
id1:
        ' The rows are cleared before the table is filled again. Otherwise the second Fill would
        ' add to the first result, and the first row would still supply the old value.
        table123.Rows.Clear()
        sqldat1 = New OleDb.OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'FastEthernet1_prot' ", con)
        sqldat1.Fill(table123)
        For Each ct In table123.Rows
            For Each rownum As DataColumn In table123.Columns
                If (StrComp(rownum.ColumnName, deviceused, CompareMethod.Text) = 0) Then
                    fastethprotsta = ct(rownum)
                    GoTo id2
                End If
            Next

        Next
id2:
        contbfrintsta = tmpintcont()
        st = fnd_fastethlinestate()
        tmpprotsta = fnd_fastethprotstate()
        strtemhdplex = fnd_fasteth_duplextype()
        strtempspek = fnd_fasteth_speed()
        tmpaddname = fetchportaddr()
        Dim x As Integer
        x = 1
        interfacedet = "Vlan 1 is " & fastethlinesta & " , line protocol is " & fastethprotsta & vbCrLf &
            " Hardware is CPU Interface, address is 0005.7428.6123 (bia  0005.7428.6123)" & vbCrLf &
            " MTU 1500 bytes, BW 1000000 Kbit, DLY 10 usec," & vbCrLf &
            "    reliability 255/255, txload 1/255, rxload 1/255" & vbCrLf &
            " Auto-duplex, Auto-speed" & vbCrLf & contbfrintsta & vbCrLf
        strtempset = interfacedet 'first one is general one
        ' UBound(st) is 11, so all twelve slots are used. Index itemno reads every array, and x
        ' counts from 1 to give the port label. For example, itemno 0 produces "FastEthernet0/1"
        ' with address tmpaddname(0). A slot left as Nothing joins as an empty string, so a port
        ' with no setting prints " is  , line protocol is ".
        For itemno = 0 To UBound(st)
            interfacedet = "FastEthernet0/" & x & " is " & st(itemno) & " , line protocol is " & tmpprotsta(itemno) & vbCrLf &
                " Hardware is Fast Ethernet, address is  " & tmpaddname(itemno) & " (bia " & tmpaddname(itemno) & ")" & vbCrLf &
                " MTU 1500 bytes, BW 10000 Kbit, DLY 1000 usec," & vbCrLf &
                "    reliability 255/255, txload 1/255, rxload 1/255" & vbCrLf &
                strtemhdplex(itemno) & " -duplex ," & strtempspek(itemno) & " -speed" & vbCrLf & contbfrintsta

            strtempports = strtempports + interfacedet
            x = x + 1
        Next
        strtempset = strtempset + strtempports
        ' Replaces any earlier contents of buffer1 instead of adding to them.
        buffer1 = strtempset + vbCrLf

    End Sub
    ''' <summary>
    ''' Returns the fixed counter and queue text that ends every switch interface block. It does not
    ''' depend on the device.
    ''' </summary>
    Private Function tmpintcont() As String
        Dim strtemp As String
        strtemp = " Encapsulation ARPA, loopback not set" & vbCrLf & " " &
                "ARP type: ARPA, ARP Timeout 04:00:00" & vbCrLf & " " &
            "Last input 02:29:44, output never, output hang never" & vbCrLf & " " &
            "Last clearing of ""show interface""counters never" & vbCrLf & " " &
            "Input queue: 0/75/0/0 (size/max/drops/flushes); Total output drops: 0" & vbCrLf & " " &
            "Queueing strategy: fifo" & vbCrLf & " " &
            "Output queue :0/40 (size/max)" & vbCrLf & " " &
            "5 minute input rate 0 bits/sec, 0 packets/sec" & vbCrLf & " " &
            "5 minute output rate 0 bits/sec, 0 packets/sec" & vbCrLf & " " &
            "    269 packets input, 71059 bytes, 0 no buffer" & vbCrLf & " " &
            "    Received 6 broadcasts, 0 runts, 0 giants, 0 throttles" & vbCrLf & " " &
            "    0 input errors, 0 CRC, 0 frame, 0 overrun, 0 ignored" & vbCrLf & " " &
            "    7290 packets output, 429075 bytes, 0 underruns" & vbCrLf & " " &
            "    0 output errors, 3 interface resets" & vbCrLf & " " &
            "    0 output buffer failures, 0 output buffers swapped out" & vbCrLf
        tmpintcont = strtemp
    End Function
    Private Function fnd_fasteth_speed() As String()
        Dim itemname As String
        Dim itemno As Integer
        Dim sqladpt As OleDb.OleDbDataAdapter
        Dim ct As DataRow
        Dim intportnum As Integer = 1
        ' There are twelve slots, 0 to 11. Slot itemno holds port FastEthernet0/(itemno + 1),
        ' because intportnum starts at 1 and both values go up together. A port with no matching row or
        ' column leaves its slot as Nothing.
        Dim tmpvar(11) As String
        Dim table12 As New DataTable()
        Do
            itemname = "FastEthernet0/" & intportnum & "_speed"
            ' The setting name is built into the SQL text. For intportnum 3, the row looked up is
            ' "FastEthernet0/3_speed".
            sqladpt = New OleDb.OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = '" & itemname & "' ", con)
            sqladpt.Fill(table12)

            For Each ct In table12.Rows
                For Each rownum As DataColumn In table12.Columns
                    If (StrComp(rownum.ColumnName, deviceused, CompareMethod.Text) = 0) Then
                        tmpvar(itemno) = ct(rownum)
                        GoTo id1
                    End If
                Next

            Next

id1:
            intportnum = intportnum + 1
            ' Rows are cleared each time round the loop so that the next port's Fill does not keep
            ' the previous port's row. If it did, that earlier row would be matched first.
            table12.Rows.Clear()
            itemno = itemno + 1
        Loop While itemno <= 11
        fnd_fasteth_speed = tmpvar
    End Function
    ''' <summary>
    ''' Returns twelve fixed hardware addresses. Slot i is shown for port FastEthernet0/(i+1), in
    ''' line with the other per-port arrays.
    ''' </summary>
    Private Function fetchportaddr() As String()
        Dim tmpval(11) As String
        tmpval(0) = "0005.6231.2512"
        tmpval(1) = "0005.3287.1045"
        tmpval(2) = "0005.6213.5612"
        tmpval(3) = "0005.8123.4578"
        tmpval(4) = "0005.7946.4876"
        tmpval(5) = "0005.8475.2548"
        tmpval(6) = "0005.2987.9871"
        tmpval(7) = "0005.4894.2187"
        tmpval(8) = "0005.8974.3014"
        tmpval(9) = "0005.6710.9127"
        tmpval(10) = "0005.7732.8847"
        tmpval(11) = "0005.6698.4475"
        fetchportaddr = tmpval
    End Function
    ''' <summary>
    ''' Reads the "_line" setting for ports FastEthernet0/1 to 0/12 into slots 0 to 11. A port with
    ''' no row or no column for the device stays Nothing. It uses the same loop, clearing and early
    ''' exit as the speed lookup.
    ''' </summary>
    Private Function fnd_fastethlinestate() As String()
        Dim itemname As String
        Dim itemno As Integer
        Dim sqladpt As OleDb.OleDbDataAdapter
        Dim ct As DataRow
        Dim intportnum As Integer
        Dim tmpvar(11) As String
        Dim table12 As New DataTable()
        intportnum = 1
        Do
            itemname = "FastEthernet0/" & intportnum & "_line"
            sqladpt = New OleDb.OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = '" & itemname & "' ", con)
            sqladpt.Fill(table12)

            For Each ct In table12.Rows
                For Each rownum As DataColumn In table12.Columns
                    If (StrComp(rownum.ColumnName, deviceused, CompareMethod.Text) = 0) Then
                        tmpvar(itemno) = ct(rownum)
                        GoTo id1
                    End If
                Next

            Next

id1:
            intportnum = intportnum + 1
            table12.Rows.Clear()
            itemno = itemno + 1
        Loop While itemno <= 11
        fnd_fastethlinestate = tmpvar
    End Function
    ''' <summary>
    ''' Reads the "_prot" setting for each of the twelve ports, in the same slot order as the
    ''' line-state array, so both can share one index.
    ''' </summary>
    Private Function fnd_fastethprotstate() As String()
        Dim itemname As String
        Dim itemno As Integer
        Dim sqladpt As OleDb.OleDbDataAdapter
        Dim ct As DataRow
        Dim intportnum As Integer
        Dim tmpvar(11) As String
        Dim table12 As New DataTable()
        intportnum = 1
        Do
            itemname = "FastEthernet0/" & intportnum & "_prot"
            sqladpt = New OleDb.OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = '" & itemname & "' ", con)
            sqladpt.Fill(table12)

            For Each ct In table12.Rows
                For Each rownum As DataColumn In table12.Columns
                    If (StrComp(rownum.ColumnName, deviceused, CompareMethod.Text) = 0) Then
                        tmpvar(itemno) = ct(rownum)
                        GoTo id1
                    End If
                Next

            Next

id1:
            intportnum = intportnum + 1
            table12.Rows.Clear()
            itemno = itemno + 1
        Loop While itemno <= 11
        fnd_fastethprotstate = tmpvar
    End Function
    ''' <summary>
    ''' Reads the "_dtype" setting for each of the twelve ports. The caller prints the value before
    ''' " -duplex".
    ''' </summary>
    Private Function fnd_fasteth_duplextype() As String()
        Dim itemname As String
        Dim itemno As Integer
        Dim sqladpt As OleDb.OleDbDataAdapter
        Dim ct As DataRow
        Dim intportnum As Integer = 1
        Dim tmpvar(11) As String
        Dim table12 As New DataTable()
        Do
            itemname = "FastEthernet0/" & intportnum & "_dtype"
            sqladpt = New OleDb.OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = '" & itemname & "' ", con)
            sqladpt.Fill(table12)

            For Each ct In table12.Rows
                For Each rownum As DataColumn In table12.Columns
                    If (StrComp(rownum.ColumnName, deviceused, CompareMethod.Text) = 0) Then
                        tmpvar(itemno) = ct(rownum)
                        GoTo id1
                    End If
                Next

            Next

id1:
            intportnum = intportnum + 1
            table12.Rows.Clear()
            itemno = itemno + 1
        Loop While itemno <= 11
        fnd_fasteth_duplextype = tmpvar
    End Function
    ''' <summary>
    ''' Builds the router interface report in buffer1, one block per row of the join between
    ''' rdevtble and riptbl for the current device. Each block is preceded by a line break, so the
    ''' text starts with a blank line. The columns read are interface name, ip, mask and int_status.
    ''' </summary>
    Private Sub disp_routerintdet()
        Dim interfacedet As String = ""
        Dim rdr As OleDb.OleDbDataReader
        Dim intafterchk As String
        Dim upd As Boolean
        Dim ipaddfromdb As String
        Dim maskaddrom As String
        Dim bw, keepalse As String
        Dim strtochk As String = ""
        upd = False
        Dim sqls1 As New OleDb.OleDbCommand("SELECT [" & riptbl & "].[int_name],[" & riptbl & "].[ip],[" & riptbl & "].[mask],[" & riptbl & "].[int_status] from " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ?", con)
        sqls1.Parameters.AddWithValue("@dev_name", deviceused)
        rdr = sqls1.ExecuteReader
        While rdr.Read
            ' Bandwidth and keepalive are looked up with the raw stored name. The printed name and
            ' the Ethernet test below use the value returned by functocheck_waninterfaces.
            bw = fetchbandwidthoftheinterface(rdr(0))
            keepalse = fetch_interfacekeepalivedet(rdr(0))
            intafterchk = rdr(0)
            intafterchk = functocheck_waninterfaces(intafterchk)
            ipaddfromdb = rdr(1)
            maskaddrom = rdr(2)

            ' For interface names containing ETHERNET in any case, an IP stored as "UA" or "Not
            ' Set" is replaced by the DHCP lookup result. A DHCP result of "UA" is shown as "Not
            ' Set".
            If InStr(UCase(intafterchk), "ETHERNET") > 0 Then 'checks for the lan interface
                If ipaddfromdb = "UA" Or ipaddfromdb = "Not Set" Then
                    ipaddfromdb = fnd_dhcp_add(intafterchk, deviceused)
                    If ipaddfromdb = "UA" Then
                        ipaddfromdb = "Not Set"
                    End If
                End If
            End If
            ' The mask follows the same fallback rule through fnd_dhcp_maskadd. That function can
            ' report a server mask even when the IP fallback found nothing, because it checks
            ' dhcp_info_tbl separately.
            If InStr(UCase(intafterchk), "ETHERNET") > 0 Then 'checks for the lan interface
                If maskaddrom = "UA" Or maskaddrom = "Not Set" Then
                    maskaddrom = fnd_dhcp_maskadd(intafterchk, deviceused)
                    If maskaddrom = "UA" Then
                        maskaddrom = "Not Set"
                    End If
                End If
            End If

            ' The boolean int_status sets both the line state and the protocol state, so the two
            ' always print the same word.
            upd = rdr(3)
            If upd = True Then
                strtochk = "up"
            Else
                strtochk = "down"
            End If
            interfacedet = interfacedet & vbCrLf & intafterchk & " is " & strtochk & " , line protocol is " & strtochk & vbCrLf &
                " Hardware is MCI Ethernet, address is 0000.0c00.750c (bia 0000.0c00.750c)" & vbCrLf & " Internet address is " & ipaddfromdb & ", subnet mask is " & maskaddrom & vbCrLf & " MTU 1500 bytes, BW " & bw & " Kbit, DLY 100000 usec, rely 255/255, load 1/255" & vbCrLf & " " &
                "Encapsulation ARPA, loopback not set, keepalive " & keepalse & vbCrLf & " " &
                "ARP type: ARPA, ARP Timeout 4:00:00" & vbCrLf & " " &
                "Last input 0:00:00, output 0:00:00, output hang never" & vbCrLf & " " &
                "Last clearing of show interface counters 0:00:00" & vbCrLf & " " &
                "Output queue 0/40, 0 drops; input queue 0/75, 0 drops" & vbCrLf & " " &
                "Five minute input rate 0 bits/sec, 0 packets/sec" & vbCrLf & "Five minute output rate 2000 bits/sec, 4 packets/sec" & vbCrLf & " " &
                "1127576 packets input, 447251251 bytes, 0 no buffer" & vbCrLf & "Received 354125 broadcasts, 0 runts, 0 giants, 57186* throttles " &
                "0 input errors, 0 CRC, 0 frame, 0 overrun, 0 ignored, 0 abort" & vbCrLf & "5332142 packets output, 496316039 bytes, 0 underruns" & vbCrLf & "0 output errors, 432 collisions, 0 interface resets, 0 restarts"
        End While
        rdr.Close()
        buffer1 = interfacedet + vbCrLf
    End Sub
    ''' <summary>
    ''' Returns the stored bandwidth for the device's interface, or "" when there is no row. "Not
    ''' Set" is replaced by a default picked from the name with its last character removed.
    ''' "Serial0" gives "Serial", which becomes 1544, and "Ethernet0" gives 1000. "Serial0/0" gives
    ''' "Serial0/", which matches neither and stays "Not Set".
    ''' </summary>
    Private Function fetchbandwidthoftheinterface(ByVal strtmpintname As String) As String
        Dim aera As String
        ' Left with a negative length raises an error, so an empty interface name fails here
        ' before any query runs.
        Dim intty As String = Left(strtmpintname, Len(strtmpintname) - 1)

        Dim str1 As String = "SELECT int_det.bandwidth FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? "
        Dim cmd1 As New OleDb.OleDbCommand(str1, con)
        cmd1.Parameters.AddWithValue("@dev_name", deviceused)
        cmd1.Parameters.AddWithValue("@int_name", strtmpintname)
        Dim reader1 As OleDb.OleDbDataReader
        reader1 = cmd1.ExecuteReader
        aera = "" 'If there is no match, it retains ""
        If (reader1.HasRows = True) Then
            reader1.Read()
            aera = reader1.Item(0)
        End If
        reader1.Close()
        If aera = "Not Set" Then
            If UCase(intty) = "SERIAL" Then
                aera = "1544"
            Else

                If UCase(intty) = "ETHERNET" Then
                    aera = "1000"
                End If
            End If
        End If
        fetchbandwidthoftheinterface = aera
    End Function
    ''' <summary>
    ''' Looks up the interface name plus "_line" in rvblestble and returns the value in the current
    ''' device's column, or "" when there is no row or column.
    ''' </summary>
    Private Function fetch_interfacelinedet(ByVal strtmpintname As String) As String
        Dim tmpline As String = ""
        Dim table12 As New DataTable()
        strtmpintname = strtmpintname & "_line"
        Dim sqldat1 As New OleDb.OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = ?", con)
        sqldat1.SelectCommand.Parameters.AddWithValue("@Config_Variable", strtmpintname)
        sqldat1.Fill(table12)
        For Each ct As DataRow In table12.Rows
            For Each rownum As DataColumn In table12.Columns
                If (StrComp(rownum.ColumnName, deviceused, CompareMethod.Text) = 0) Then
                    tmpline = ct(rownum)
                    GoTo id2
                End If
            Next

        Next
id2:
        fetch_interfacelinedet = tmpline
    End Function
    ''' <summary>
    ''' Returns the current device's value for the interface's protocol setting, or "" when none is
    ''' found, using the same lookup as the line-state function.
    ''' </summary>
    Private Function fetch_interfaceprotdet(ByVal strtmpintname As String) As String
        Dim tmpprot As String = ""
        Dim table12 As New DataTable()
        ' The suffix added here is "_prot", with an underscore.
        strtmpintname = strtmpintname & "_prot"
        Dim sqldat1 As New OleDb.OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = ?", con)
        sqldat1.SelectCommand.Parameters.AddWithValue("@Config_Variable", strtmpintname)
        sqldat1.Fill(table12)
        For Each ct As DataRow In table12.Rows
            For Each rownum As DataColumn In table12.Columns
                If (StrComp(rownum.ColumnName, deviceused, CompareMethod.Text) = 0) Then
                    tmpprot = ct(rownum)
                    GoTo id2
                End If
            Next

        Next
id2:
        fetch_interfaceprotdet = tmpprot
    End Function
    ''' <summary>
    ''' Returns the keepalive value from int_det for the current device and the given interface,
    ''' taking the first matching row. Unlike the bandwidth lookup, it applies no default.
    ''' </summary>
    Private Function fetch_interfacekeepalivedet(ByVal strtmpintname As String) As String
        Dim aera As String
        Dim str1 As String = "SELECT int_det.keepalive FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? "
        Dim cmd1 As New OleDb.OleDbCommand(str1, con)
        cmd1.Parameters.AddWithValue("@dev_name", deviceused)
        cmd1.Parameters.AddWithValue("@int_name", strtmpintname)
        Dim reader1 As OleDb.OleDbDataReader
        reader1 = cmd1.ExecuteReader
        aera = "" 'If there is no match, it retains ""
        If (reader1.HasRows = True) Then
            reader1.Read()
            aera = reader1.Item(0)
        End If
        reader1.Close()

        fetch_interfacekeepalivedet = aera
    End Function

    ''' <summary>
    ''' Reads the description of the interface held in the shared interface_type, stored under that
    ''' name plus "_description_pretty". It returns "" when no value is found.
    ''' </summary>
    Private Function fetch_interfacedescription() As String
        Dim tmpdes As String = ""
        Dim table12 As New DataTable()
        Dim intinfocdescri As String = ""
        intinfocdescri = interface_type & "_description_pretty"
        Dim sqldat1 As New OleDb.OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = ?", con)
        sqldat1.SelectCommand.Parameters.AddWithValue("@Config_Variable", intinfocdescri)
        sqldat1.Fill(table12)

        For Each ct As DataRow In table12.Rows
            For Each rownum As DataColumn In table12.Columns
                If (StrComp(rownum.ColumnName, deviceused, CompareMethod.Text) = 0) Then
                    tmpdes = ct(rownum)
                    GoTo id2
                End If
            Next

        Next
id2:
        fetch_interfacedescription = tmpdes
    End Function
    ''' <summary>
    ''' Puts the current device's banner setting in buffer1 after the prefix "banner:- ". With no
    ''' setting, only the prefix and a line break remain.
    ''' </summary>
    Private Sub disp_routerswitchbanner()
        Dim tmpline As String = ""
        Dim tmpcont As String
        Dim table12 As New DataTable()
        Dim sqldat1 As New OleDb.OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'banner' ", con)
        sqldat1.Fill(table12)

        For Each ct As DataRow In table12.Rows
            For Each rownum As DataColumn In table12.Columns
                If (StrComp(rownum.ColumnName, deviceused, CompareMethod.Text) = 0) Then
                    tmpline = ct(rownum)
                    GoTo id2
                End If
            Next

        Next
id2:

        tmpcont = "banner:- " & tmpline
        buffer1 = tmpcont + vbCrLf
    End Sub
    ''' <summary>
    ''' Adds history entries to whatever buffer1 already holds, one per line, starting at index 1,
    ''' so slot 0 is never printed. Entries that are Nothing compare equal to "" and are skipped.
    ''' </summary>
    Private Sub proctodisp_historycomand()
        Dim reader As Integer
        For reader = 1 To UBound(cmdhis)
            If cmdhis(reader) <> "" Then
                buffer1 = buffer1 + cmdhis(reader) + vbCrLf
            End If
        Next
    End Sub
    ''' <summary>
    ''' Replaces buffer1 with a fixed switch flash directory listing that does not depend on the
    ''' device.
    ''' </summary>
    Private Sub disp_switchflashdet()
        Dim tempstr As String = "Directory of flash:/" & vbCrLf &
            "1  -rwx     10064696   Mar 11 1993 00:02:59  c2960S-24PS-L-quavodex_1.bin" & vbCrLf &
            "2  -rwx         720    Mar 01 1993 00:04:00  cert.dat" & vbCrLf &
            "26881213 bytes total (16815797 bytes free)"
        buffer1 = tempstr + vbCrLf
    End Sub
    ''' <summary>
    ''' Replaces buffer1 with a fixed router flash listing that does not depend on the device.
    ''' </summary>
    Private Sub disp_routerflashdet()
        Dim tempstr As String = ""
        tempstr = "System flash directory:" & vbCrLf &
            "File  Length   Name/status1   3015588  c2621XM.bin" & vbCrLf &
        "[3015652 bytes used, 1178652 available, 4194304 total]" & vbCrLf &
        "4096K bytes of processor board System flash (Read/Write)"
        buffer1 = tempstr + vbCrLf
    End Sub
    ''' <summary>
    ''' Splits the argument on spaces, so "serial 0/0/1" gives the type "serial" and the unit
    ''' "0/0/1". Both are joined into "serial0/0/1" to look up the cable role in dev_conntype. The
    ''' argument must contain at least two space-separated parts, or arr4(1) fails.
    ''' </summary>
    Private Sub procto_showcontroller(pnum As String)
        Dim arr4 As String()
        Dim contint As String = ""
        arr4 = Split(pnum)
        Dim str4 As String = arr4(0) + arr4(1)
        Dim strim As String = "select conn_type from dev_conntype where dev_name=? and int_type=?"
        Dim cmd3 As New OleDb.OleDbCommand(strim, con)
        cmd3.Parameters.AddWithValue("@dev_name", deviceused)
        cmd3.Parameters.AddWithValue("@int_type", str4)
        Dim reader1 As OleDb.OleDbDataReader
        reader1 = cmd3.ExecuteReader
        If (reader1.HasRows = True) Then
            reader1.Read()
            contint = reader1.Item(0)
        End If
        reader1.Close()
        ' When the device has no stored connection type for this interface, the cable is reported
        ' as DTE.
        If contint = "" Then
            contint = "DTE"

        End If
        buffer1 = "HD unit " & arr4(1) & ", idb = 0x1DBFEC, driver structure at 0x1E35D0" & vbCrLf & "buffer size 1524 HD unit " & arr4(1) & ", V.35 " & contint & " cable" & vbCrLf & "<-- output omitted -->" 'pnum is passed in this method as "serial 0/0/1"
        buffer1 = buffer1 + vbCrLf
    End Sub

End Module
