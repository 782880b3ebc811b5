' Builds the text of simulated router show commands by querying the shared OleDb connection con
' and joining fixed template lines with values read from the tables: EIGRP protocol details, a BGP
' summary, BGP neighbor blocks, a BGP table and per-interface IP details. Every routine filters on
' the module-level device name deviceused. The EIGRP function returns its text, while the Sub
' routines leave their finished output in the shared buffer1. Several loops run a second query
' while the outer reader is still open, and the interface display stores each row's name in the
' module-level interface_type before its access-list helpers read it.
Imports System.Data.OleDb

Partial Module modcon

#Region "Set Routing EigRP function"

    ''' <summary>
    ''' Returns an empty string when the device has no interface row with nw_protocol 'e'. Otherwise
    ''' it returns a fixed header, one padded line per EIGRP interface, and one network address per
    ''' interface whose IP has four dotted parts.
    ''' </summary>
    Private Function functoret_ipeigrpprotdet() As String
        Dim eigrp_asno As String = ""
        Dim bufferholder As String = ""
        Dim cmd As OleDbCommand
        Dim retrec, intrec As OleDbDataReader
        Dim int_name As String
        Dim bitwiseand_arr(3) As String
        Dim wan_ints As String = ""
        Dim int_add As String = ""
        Dim subnet As String = ""
        Dim rt_netwk As String

        ' This query only checks that an EIGRP row exists; its single column is read but not used
        ' in the text.
        cmd = New OleDbCommand("select nw_protocol from " & eiiptbl & " inner join " & eidevtble & " ON [" & eidevtble & "].[dev_no]= [" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name]= ? and [" & eiiptbl & "].[nw_protocol]='e'", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        retrec = cmd.ExecuteReader
        If (retrec.HasRows) Then
            retrec.Read()
            eigrp_asno = retrec(0)
            bufferholder &= "Routing Protocol is eigrp" & vbCrLf
            bufferholder &= "Sending updates every 30 seconds, next due in 2 seconds" & vbCrLf
            bufferholder &= "Invalid after 180 seconds, hold down 180, flushed after 240" & vbCrLf
            bufferholder &= "Outgoing update filter list for all interfaces is not set " & vbCrLf
            bufferholder &= "Incoming update filter list for all interfaces is not set" & vbCrLf
            bufferholder &= "Redistributing:eigrp" & vbCrLf & "Default version control: send version 2, receive version 2 " & vbCrLf & "Interface           Send  Recv  Key-chain  " & vbCrLf

            ' Lists the interface names of the EIGRP rows. The name is passed through
            ' modsave.functocheck_waninterfaces before padding, so the padded width applies to the
            ' converted name.
            cmd = New OleDbCommand("SELECT [" & eiiptbl & "].[int_name],[" & eiiptbl & "].[ip] from " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name] = ? and [" & eiiptbl & "].[nw_protocol] = 'e' ", con)
            cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            intrec = cmd.ExecuteReader
            While intrec.Read
                int_name = intrec(0)
                int_name = modsave.functocheck_waninterfaces(int_name)
                ' Pads the name to a 20-character column. For example, a converted name of 12
                ' characters gets 8 spaces before the fixed send, receive and key-chain values.
                wan_ints &= int_name & Space(20 - Len(int_name)) & " 2     2    trees " & vbCrLf
            End While
            intrec.Close()
            bufferholder &= vbCrLf & wan_ints & vbCrLf & "Routing for Networks:" & vbCrLf

            ' Reads the ip and mask of the same EIGRP rows so that each network address can be
            ' derived by a bitwise AND of the octets.
            cmd = New OleDbCommand("SELECT [" & eiiptbl & "].[ip],[" & eiiptbl & "].[mask] from " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name] = ? and [" & eiiptbl & "].[nw_protocol] = 'e' ", con)
            cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            intrec = cmd.ExecuteReader
            While intrec.Read
                int_add = intrec(0)
                subnet = intrec(1)

                Dim splitstr As String() = Split(int_add, ".")
                Dim splitsub As String() = Split(subnet, ".")
                Dim lp_var As Integer

                ' Only addresses that split into exactly four parts are used. A value such as "UA"
                ' splits into one part and adds no network line.
                If (UBound(splitstr) = 3) Then
                    For lp_var = 0 To UBound(splitstr)
                        bitwiseand_arr(lp_var) = CLng(splitstr(lp_var)) And CLng(splitsub(lp_var))
                    Next

                    rt_netwk = bitwiseand_arr(0) & "." & bitwiseand_arr(1) & "." & bitwiseand_arr(2) & "." & bitwiseand_arr(3)
                    bufferholder &= rt_netwk & vbCrLf
                End If

            End While
            intrec.Close()
        End If
        ' The outer reader is closed only after both inner readers, whether or not it found a row.
        retrec.Close()
        functoret_ipeigrpprotdet = bufferholder
    End Function
#End Region

#Region "Display bgp inforamtion"

    ''' <summary>
    ''' Writes a BGP summary into buffer1. The router ID is the MAX of the device's BGP ip_add
    ''' values, excluding 'UA'. The AS shown is the as_number stored on that router-ID row. One
    ''' neighbor line is added for each active address whose neighbor entry is connected and not
    ''' shut down.
    ''' </summary>
    Private Sub disp_bgpsummaryinfo()
        Dim bgp_routerid, next_hopip As String
        Dim routerspecifyingas, neg_asnum As Long
        Dim cmd As OleDbCommand
        Dim devno As Integer
        Dim retrec, bgpret1 As OleDbDataReader
        Dim bufferholder As String = ""
        bgp_routerid = ""


        ' devno is the numeric key that is concatenated into the later queries' ref filters.
        devno = findbgpnegdevid(deviceused)
        cmd = New OleDbCommand("select max(ip_add) from " & bgpiptbl & " where ref=" & devno & " and nw_protocol='b' and ip_add<>'UA'", con)
        retrec = cmd.ExecuteReader

        If (retrec.HasRows) Then
            retrec.Read()
            ' MAX over no rows still returns one row holding NULL, so HasRows is true and the
            ' router ID becomes "UA".
            bgp_routerid = IIf(IsDBNull(retrec(0)), "UA", retrec(0))
        End If

        retrec.Close()

        cmd = New OleDbCommand("select as_number from " & bgpiptbl & " where ref=" & devno & " and ip_add=?", con)
        cmd.Parameters.AddWithValue("@ip_add", If(bgp_routerid, ""))
        retrec = cmd.ExecuteReader()
        If (retrec.HasRows) Then
            retrec.Read()
            routerspecifyingas = retrec(0)
        End If
        retrec.Close()
        ' routerspecifyingas keeps its default of 0 when no row matched the router ID. In that
        ' case the whole table is skipped and buffer1 receives only a line break.
        If (routerspecifyingas <> 0) Then
            bufferholder = "BGP currently operating :" & vbCrLf & "AS: " & routerspecifyingas & vbCrLf & "Router ID: " & bgp_routerid
            bufferholder &= vbCrLf & "Neighbor           V  AS      MsgRcvd  MsgSent  Up/Down  State/PfxRcd"
            ' Only rows with int_status = yes are listed. Each row's ip_add is used to look up its
            ' next hop under the same devno.
            cmd = New OleDbCommand("select ip_add from " & bgpdevtbl & " inner join " & bgpiptbl & " on " & bgpdevtbl & ".dev_no=" & bgpiptbl & ".ref where " & bgpdevtbl & ".dev_name=? and " & bgpiptbl & ".nw_protocol='b' and " & bgpiptbl & ".int_status=yes", con)
            cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            retrec = cmd.ExecuteReader
            While (retrec.Read)
                Dim negex, negcon As Boolean
                negex = False

                ' bgpret1 is reused for two lookups in turn, the next hop and then the neighbor
                ' row, so it must be closed between them.
                cmd = New OleDbCommand("select next_hopip from " & bgpiptbl & " where ip_add=? and ref=" & devno, con)
                cmd.Parameters.AddWithValue("@ip_add", retrec(0))
                bgpret1 = cmd.ExecuteReader()

                If (bgpret1.HasRows) Then
                    bgpret1.Read()
                    next_hopip = bgpret1(0)
                    bgpret1.Close()
                    cmd = New OleDbCommand("select neg_asnum,neg_conn,shutdown from bgp_negtbl where neg_ip=? and ref=" & devno, con)
                    cmd.Parameters.AddWithValue("@neg_ip", If(next_hopip, ""))
                    bgpret1 = cmd.ExecuteReader()
                    If (bgpret1.HasRows) Then
                        bgpret1.Read()
                        neg_asnum = bgpret1(0)
                        ' neg_conn goes into negex and shutdown into negcon. negex is reset to
                        ' False on each pass, but negcon and neg_asnum are not. A missing neighbor
                        ' row therefore leaves negex False, and no line is printed.
                        negex = bgpret1(1)
                        negcon = bgpret1(2)
                    End If
                    bgpret1.Close()
                    If (negex And (Not negcon)) Then
                        bufferholder &= vbCrLf & next_hopip & Space(19 - Len(next_hopip)) & "4  " & neg_asnum & Space(8 - Len(CStr(neg_asnum))) & "-        -        never    estab"

                    End If


                Else
                    ' This branch closes the reader that the found-row branch closed before
                    ' reusing bgpret1.
                    bgpret1.Close()
                End If

            End While
            retrec.Close()
        End If
        buffer1 = bufferholder & vbCrLf
    End Sub

    ''' <summary>
    ''' For each active BGP row of the device, takes the next_hopip column directly and looks up its
    ''' neighbor entry. It then appends a fixed-format neighbor block when neg_conn is true and
    ''' shutdown is false.
    ''' </summary>
    Private Sub disp_bgpneginfo()
        Dim next_hopip As String
        Dim neg_asnum As Long
        Dim cmd As OleDbCommand
        Dim devno As Integer
        Dim retrec1, bgpret1 As OleDbDataReader
        Dim bufferholder As String = ""

        devno = findbgpnegdevid(deviceused)
        cmd = New OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip FROM " & bgpdevtbl & " INNER JOIN " & bgpiptbl & " ON [" & bgpdevtbl & "].[dev_no]=[" & bgpiptbl & "].[ref] where [" & bgpdevtbl & "].[dev_name] = ? and [" & bgpiptbl & "].[nw_protocol] = 'b' and [" & bgpiptbl & "].[int_status] = yes", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        retrec1 = cmd.ExecuteReader
        While retrec1.Read
            Dim negex, negcon As Boolean
            negex = False
            ' Unlike the summary, the next hop is read straight from the joined row (third column)
            ' rather than through a second lookup by ip_add.
            next_hopip = retrec1(2)
            cmd = New OleDbCommand("select neg_asnum,neg_conn,shutdown from bgp_negtbl where neg_ip=? and ref=" & devno, con)
            cmd.Parameters.AddWithValue("@neg_ip", If(next_hopip, ""))
            bgpret1 = cmd.ExecuteReader
            If (bgpret1.HasRows) Then
                bgpret1.Read()
                neg_asnum = bgpret1(0)
                negex = bgpret1(1)
                negcon = bgpret1(2)
            End If
            bgpret1.Close()
            If (negex And (Not negcon)) Then
                ' A line break is added only when something is already in the buffer, so the first
                ' block does not start with a blank line.
                bufferholder &= If(bufferholder <> "", vbCrLf, "") & "BGP neighbor " & next_hopip & " using remote AS " & neg_asnum & vbCrLf & "router ID: " & next_hopip & " version: 4" & vbCrLf & "state: Active time: 23:37:29" & vbCrLf & "Update src: loopback 0" & vbCrLf & "hold time: 0 sec keepalive time: 0 sec" & vbCrLf & "configured hold time/keepalive time: 180/60 sec" & vbCrLf & "advertisement interval: 5 sec" & vbCrLf
                bufferholder &= vbCrLf & "[output omitted for brevity]"
            End If
        End While
        retrec1.Close()
        buffer1 = bufferholder & vbCrLf
    End Sub

    ''' <summary>
    ''' Writes a BGP table into buffer1. Each active BGP row of the device becomes its network
    ''' address, computed by subnetanding, together with its next hop. Rows are skipped when the
    ''' next hop has no neighbor entry or that neighbor is shut down.
    ''' </summary>
    Private Sub disp_bgpipinfo()
        Dim bgp_routerid As String
        Dim cmd As OleDbCommand
        Dim retrec As OleDbDataReader
        Dim bgpipret As OleDbDataReader
        Dim devno As Integer
        Dim nexthop, attributesdet, bufferholder As String
        Dim syn As Boolean
        Dim ipnet As String
        Dim metric, locpref As Long
        Dim recupno As Long

        bgp_routerid = ""
        bufferholder = ""

        devno = findbgpnegdevid(deviceused)
        cmd = New OleDbCommand("select max(ip_add) from " & bgpiptbl & " where ref=" & devno & " and nw_protocol='b' and ip_add<>'UA'", con)
        retrec = cmd.ExecuteReader
        If (retrec.HasRows) Then
            retrec.Read()
            ' Same router-ID rule as the summary: the highest non-'UA' BGP address, or "UA" when
            ' MAX yields NULL.
            bgp_routerid = IIf(IsDBNull(retrec(0)), "UA", retrec(0))
        End If
        retrec.Close()

        bufferholder = "BGP table version is 5, local router ID is " & bgp_routerid & vbCrLf & "Status codes: s suppressed, d damped, h history, * valid, > best, i - internal" & vbCrLf & "Origin codes: i - IGP, e - EGP, ? - incomplete"
        bufferholder &= vbCrLf & "Network           Next Hop          Metric  LocPrf      Weight  Path"

        cmd = New OleDbCommand("select ip_add,mask_add,local_pref from " & bgpdevtbl & " inner join " & bgpiptbl & " on " & bgpdevtbl & ".dev_no=" & bgpiptbl & ".ref where " & bgpdevtbl & ".dev_name=? and " & bgpiptbl & ".nw_protocol='b' and " & bgpiptbl & ".int_status=yes", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        retrec = cmd.ExecuteReader
        While retrec.Read

            ipnet = subnetanding(retrec(0), retrec(1))
            locpref = retrec(2)

            cmd = New OleDbCommand("select next_hopip from " & bgpiptbl & " where ip_add=? and ref=" & devno, con)
            cmd.Parameters.AddWithValue("@ip_add", retrec(0))
            bgpipret = cmd.ExecuteReader()
            If (bgpipret.HasRows) Then
                bgpipret.Read()
                nexthop = bgpipret(0)
                ' attributesdet is "asnum#weight#shutdown" or "" when no neighbor row matches the
                ' next hop.
                attributesdet = functoret_bgpattribute(devno, nexthop)
                If (attributesdet <> "") Then
                    Dim strary() As String = Split(attributesdet, "#")
                    ' A non-empty attribute string always has two '#' separators, so UBound is 2
                    ' here. recupno receives the AS, metric receives the weight and syn receives
                    ' the shutdown flag. None of them are reset between rows.
                    If (UBound(strary) > 0) Then
                        recupno = CLng(strary(0))
                        metric = CLng(strary(1))
                        syn = CBool(strary(2))
                    End If
                    If (Not syn) Then
                        ' The Metric column is always the literal "0". LocPrf shows local_pref,
                        ' the Weight column shows the neighbor weight and Path shows its AS. The
                        ' columns are padded to 18, 18, 12 and 8 characters.
                        bufferholder &= vbCrLf & ipnet & Space(18 - Len(ipnet)) & nexthop & Space(18 - Len(nexthop)) & "0       " & locpref & Space(12 - Len(CStr(locpref))) & metric & Space(8 - Len(CStr(metric))) & recupno
                    End If
                End If
            End If
            ' bgpipret is closed here for every row, whether or not the next-hop lookup found
            ' anything.
            bgpipret.Close()
        End While
        retrec.Close()
        buffer1 = bufferholder & vbCrLf
    End Sub

    ''' <summary>
    ''' Returns the neighbor's AS, weight and shutdown flag joined by '#', for example
    ''' "65001#100#False". It returns "" when no row matches. It also writes that string into
    ''' buffer1, which disp_bgpipinfo overwrites after its loop.
    ''' </summary>
    Private Function functoret_bgpattribute(ByVal devnum As Integer, ByVal ipadd As String)
        Dim cmd As OleDbCommand
        Dim retrec As OleDbDataReader
        Dim bufferholder As String = ""

        cmd = New OleDbCommand("select neg_asnum,weight,shutdown from bgp_negtbl where ref=" & devnum & " and neg_ip=?", con)
        cmd.Parameters.AddWithValue("@neg_ip", If(ipadd, ""))
        retrec = cmd.ExecuteReader
        If (retrec.HasRows) Then
            retrec.Read()
            bufferholder = retrec(0) & "#" & retrec(1) & "#" & retrec(2)
        End If
        retrec.Close()
        functoret_bgpattribute = bufferholder
        buffer1 = bufferholder & vbCrLf
    End Function
    Public Function subnetanding(ByVal ip As String, ByVal maskip As String) As String
        Dim strsubnetip, extret As String
        Dim index As Integer
        Dim strarr() As String = Split(ip, ".")
        Dim strarr1() As String = Split(maskip, ".")
        strsubnetip = CLng(strarr(0)) And CLng(strarr1(0))
        For index = 1 To 3
            strsubnetip &= "." & (CLng(strarr(index)) And CLng(strarr1(index)))
        Next
        extret = strsubnetip
        subnetanding = extret
    End Function


#End Region

#Region "display router interface detailed information"
    ''' <summary>
    ''' Writes one detail block per interface of the device into buffer1. SELECT * is read by column
    ''' position, so columns 3 to 7 and 11 of the int_device and int_det join must keep their order
    ''' for the name, addresses and statuses to land correctly.
    ''' </summary>
    Private Sub disp_routeripinterfacedet()
        Dim int_status As String
        Dim cmd As OleDbCommand
        Dim retrec As OleDbDataReader
        Dim mainbuffer, temp_primip, temp_subnet As String

        Dim secondacc, primacc As Integer
        secondacc = 0
        mainbuffer = ""

        Dim buffer20 As String = ""

        cmd = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        retrec = cmd.ExecuteReader
        While retrec.Read
            ' interface_type is module-level state. It must be set before fetchin_acclistnum and
            ' fetchout_acclistnum run, because both use it as their interface-name parameter.
            interface_type = retrec(3)
            buffer20 = interface_type
            buffer20 = modsave.functocheck_waninterfaces(buffer20)
            temp_primip = retrec(4)
            temp_subnet = retrec(5)
            int_status = retrec(11)
            primacc = fetchin_acclistnum()
            secondacc = fetchout_acclistnum()
            ' The match on "ETHERNET" ignores case. Only Ethernet interfaces without a stored
            ' address ask fnd_dhcp_add, and a "UA" answer is shown as "Not Set". Other interfaces
            ' show their stored value unchanged.
            If (InStr(UCase(interface_type), "ETHERNET") > 0 AndAlso (temp_primip = "UA" Or temp_primip = "Not Set")) Then
                temp_primip = fnd_dhcp_add(interface_type, deviceused)
                If temp_primip = "UA" Then
                    temp_primip = "Not Set"
                End If
            End If
            ' The mask follows the same fallback independently, so an Ethernet interface can get a
            ' DHCP mask even when its stored address is set.
            If (InStr(UCase(interface_type), "ETHERNET") > 0 AndAlso (temp_subnet = "UA" Or temp_subnet = "Not Set")) Then
                temp_subnet = fnd_dhcp_maskadd(interface_type, deviceused)
                If temp_subnet = "UA" Then
                    temp_subnet = "Not Set"
                End If
            End If
            mainbuffer = mainbuffer & vbCrLf & buffer20 & " is " & retrec(6) & " , line protocol is " & retrec(7) & vbCrLf & "Internet address is " & temp_primip & " , mask address is " & temp_subnet & vbCrLf & "Broadcast address is 255.255.255.255" & vbCrLf & "Address determined by setup command "
            ' The value from fetchout_acclistnum is printed as the outgoing list and the one from
            ' fetchin_acclistnum as the inbound list. Both are 0 when no matching row exists.
            mainbuffer = mainbuffer & vbCrLf & "MTU is 1500 bytes" & vbCrLf & "Helper address is not set " & vbCrLf & "Directed broadcast forwarding is enabled " & vbCrLf & "Multicast groups joined: 224.0.0.1 224.0.0.2" & vbCrLf & "Outgoing access list is " & secondacc & vbCrLf & "Inbound access list is " & primacc & vbCrLf & "Proxy(ARP Is enabled)" & vbCrLf & "Security level is default" & vbCrLf & "Split(horizon Is enabled)" & vbCrLf & "ICMP redirects are always sent " & "ICMP unreachables are always sent " & vbCrLf & "ICMP mask replies are never sent " & vbCrLf & "IP fast switching is enabled " & vbCrLf & "IP fast switching on the same interface is disabled " & vbCrLf & "IP SSE switching is disabled " & vbCrLf & "Router(Discovery Is disabled)" & vbCrLf & "IP(accounting Is disabled)" & vbCrLf & "TCP/IP header compression is disabled " & vbCrLf & "Probe proxy name replies are disabled" & vbCrLf & "Gateway(Discovery Is disabled)" & vbCrLf
        End While
        retrec.Close()
        buffer1 = mainbuffer & vbCrLf
    End Sub

    ''' <summary>
    ''' Uses only the first matching row for the device and interface_type. It returns column 29 of
    ''' the joined SELECT *, so the result depends on the column order of both tables.
    ''' </summary>
    Private Function fetchin_acclistnum() As Integer
        Dim cmd As OleDbCommand
        Dim retrec As OleDbDataReader
        Dim acclist As Integer = 0

        cmd = New OleDbCommand("SELECT * FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[int_name] = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        cmd.Parameters.AddWithValue("@int_name", If(interface_type, ""))
        retrec = cmd.ExecuteReader
        If retrec.HasRows Then
            retrec.Read()
            acclist = retrec(29)
        End If
        retrec.Close()
        fetchin_acclistnum = acclist
    End Function

    ''' <summary>
    ''' Identical query to fetchin_acclistnum, but it returns column 30 of the first matching row,
    ''' or 0 when none matches.
    ''' </summary>
    Private Function fetchout_acclistnum() As Integer
        Dim cmd As OleDbCommand
        Dim retrec As OleDbDataReader
        Dim acclist As Integer = 0

        cmd = New OleDbCommand("SELECT * FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[int_name] = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        cmd.Parameters.AddWithValue("@int_name", If(interface_type, ""))
        retrec = cmd.ExecuteReader
        If retrec.HasRows Then
            retrec.Read()
            acclist = retrec(30)
        End If
        retrec.Close()
        fetchout_acclistnum = acclist
    End Function

#End Region

End Module
