' Simulates an IPv6 ping. It answers at once when the source device owns the destination address
' or when the destination is loopback, and otherwise searches the device and IPV_Info tables hop
' by hop for a route. The search tries each assigned address of the source device as a first hop.
' It follows the stored next hop and checks routing mode, protocol conditions and static routes,
' and it records accepted hops in the module-level path and used_ip arrays. The steps share
' module-level state (des_ip, start_dev, src_dev, nexthop_ip, nexthop_dev, path, all_paths), so
' checkforipv6_ping must set des_ip and start_dev before pathfind_foripv6 runs.
Imports System.Data.OleDb
Imports CiscoConfProfCCENTDemo
Imports System.Security.Cryptography
Imports System.IO
Imports System.Math
Partial Module modcon

    ''' <summary>
    ''' Returns True when the ping succeeds and, on the direct-hit and loopback paths, puts the
    ''' reply text in response. query_rec must split into at least three space-separated tokens,
    ''' because the third token is taken as the destination.
    ''' </summary>
    Private Function checkforipv6_ping() As Boolean
        Dim temp() As String
        Dim temp_desip As String
        Dim intdevid As Integer
        temp = Split(query_rec, " ")
        temp_desip = temp(2)
        ' Every destination except the short loopback form goes through format_nxthopipv6addr
        ' before it is compared with stored ip_fulladd values, which are matched as exact strings.
        If Not temp_desip = "::1" Then
            des_ip = format_nxthopipv6addr(temp_desip)
        Else
            des_ip = temp_desip
        End If
        start_dev = deviceused
        src_dev = deviceused

        Dim rdr2 As OleDbDataReader
        Dim stripv6routingmode As String
        Dim cmd2 As OleDbCommand
        intdevid = fetch_deviceid(start_dev)
        stripv6routingmode = fndipv6routingmode(deviceused)
        Dim strdesmasterdev, mastveripadd As String
        ' When fetch_deviceid gives 3, routing mode is forced to "enable" and the search starts
        ' from the device returned by functoret_masterdev_foripv6route instead. In both branches,
        ' a non-empty, non-"UA" result from functoret_masterip_foripv6route replaces des_ip.
        If intdevid = 3 Then
            stripv6routingmode = "enable"
            strdesmasterdev = functoret_masterdev_foripv6route()
            start_dev = strdesmasterdev
            src_dev = strdesmasterdev
            mastveripadd = functoret_masterip_foripv6route()
            If Not (mastveripadd = "") And Not (mastveripadd = "UA") Then
                des_ip = mastveripadd
            End If
        Else
            mastveripadd = functoret_masterip_foripv6route()
            If Not (mastveripadd = "") And Not (mastveripadd = "UA") Then
                des_ip = mastveripadd
            End If
        End If

        ' Scans every device/address pair and succeeds at once with a canned reply if the start
        ' device itself owns des_ip and its routing mode is "enable".
        cmd2 = New OleDbCommand("select [" & rdevtble & "].[dev_name],IPV_Info.ip_fulladd from " & rdevtble & " inner join IPV_Info on [" & rdevtble & "].[dev_no]=IPV_Info.ref", con)
        rdr2 = cmd2.ExecuteReader
        While rdr2.Read
            If rdr2.Item(1) = des_ip And rdr2.Item(0) = start_dev And rdr2.Item(1) <> "UA" And stripv6routingmode = "enable" Then
                response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Sending 5,100-byte ICMP Echos to  " & des_ip & " ," & vbCrLf & "Timeout is 2 seconds:" & vbCrLf & " !!!!! " & vbCrLf & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
                checkforipv6_ping = True
                rdr2.Close()
                Exit Function
            Else
                ' The loopback test sits inside the Else branch, so it runs on the first row that
                ' is not a direct hit. If the join returns no rows, a loopback ping falls through
                ' to the path search.
                If des_ip = "::1" Or des_ip = "0000:0000:0000:0000:0000:0000:0000:0001" Or des_ip = "0:0:0:0:0:0:0:1" Then
                    response = vbCrLf & "64 bytes from ::1 icmp_seq=1 tt1=64 time=0.026 ms"
                    checkforipv6_ping = True
                    rdr2.Close()
                    Exit Function
                End If
            End If
        End While
        rdr2.Close()
        ' Resets the result arrays before the search. Success is judged only by all_paths growing
        ' past its single element, so a search that records nothing returns False.
        ReDim all_paths_ind(0)
        all_paths_ind(0) = 0
        ReDim all_paths(0)
        Call pathfind_foripv6()

        If UBound(all_paths) <= 0 Then
            checkforipv6_ping = False
        Else
            checkforipv6_ping = True
        End If

        ' Clears the hop-tracking fields so the next ping starts without leftover values.
        ip_next = ""
        ip_prev = ""
        ip_current = ""

    End Function


    ''' <summary>
    ''' Returns column 0 of the first ipv6_eth_iplist row whose sub_ip equals des_ip, or "" when
    ''' there is no such row.
    ''' </summary>
    Private Function functoret_masterip_foripv6route() As String
        Dim rdr2 As OleDbDataReader
        Dim cmd2 As OleDbCommand
        Dim mastveripadd As String
        Dim substnetmask As String
        mastveripadd = ""
        substnetmask = ""
        cmd2 = New OleDbCommand("select * from ipv6_eth_iplist where sub_ip=?", con)
        cmd2.Parameters.AddWithValue("?", If(des_ip, ""))
        rdr2 = cmd2.ExecuteReader
        If rdr2.HasRows Then
            rdr2.Read()
            mastveripadd = rdr2.Item(0)
            substnetmask = rdr2.Item(2)
        End If
        rdr2.Close()
        functoret_masterip_foripv6route = mastveripadd
    End Function

    ''' <summary>
    ''' Returns column 2 of the first ipv6_eth_iplist row whose sub_dev equals deviceused, or ""
    ''' when there is no such row. checkforipv6_ping uses this value as the new start device.
    ''' </summary>
    Private Function functoret_masterdev_foripv6route() As String
        Dim rdr2 As OleDbDataReader
        Dim cmd2 As OleDbCommand
        Dim strdesmasterdev As String
        strdesmasterdev = ""
        cmd2 = New OleDbCommand("select * from ipv6_eth_iplist where sub_dev=?", con)
        cmd2.Parameters.AddWithValue("?", If(deviceused, ""))
        rdr2 = cmd2.ExecuteReader
        If rdr2.HasRows Then
            rdr2.Read()
            strdesmasterdev = rdr2.Item(2)
        End If
        rdr2.Close()
        functoret_masterdev_foripv6route = strdesmasterdev
    End Function


    ''' <summary>
    ''' Collects the source device's addresses in two passes over the same join: the first counts
    ''' them to size src_ipaddress, and the second fills it. Each address is then tried as the first
    ''' hop, and the search stops at the first one for which fetch_nexthopdev_detail returns True.
    ''' </summary>
    Private Sub pathfind_foripv6()
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim i As Integer
        Dim strip_ind As Boolean
        Dim ind As Integer
        ind = 0
        Dim src_ipaddress(0) As String
        src_dev = start_dev
        Dim strip As String
        Dim uip_index, uip_index1 As Integer
        Dim used_ip() As String

        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], IPV_Info.ip_fulladd,IPV_Info.next_hopip,IPV_Info.next_hop_dev,IPV_Info.next_hop_intname FROM " & rdevtble & " INNER JOIN IPV_Info ON [" & rdevtble & "].[dev_no]=IPV_Info.ref", con)
        rdr = cmd.ExecuteReader
        ind = 0
        While rdr.Read
            If rdr.Item(0) = src_dev And rdr.Item(1) <> "" And rdr.Item(1) <> "UA" Then
                ind = ind + 1
            End If
        End While

        rdr.Close()

        ' When the device has no usable address, src_ipaddress keeps one empty element and the
        ' loop below does not run. For example, three assigned addresses plus one "UA" give ind =
        ' 3 and indexes 0 to 2.
        If ind > 0 Then
            ReDim src_ipaddress(ind - 1)
        End If
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], IPV_Info.ip_fulladd,IPV_Info.next_hopip,IPV_Info.next_hop_dev,IPV_Info.next_hop_intname FROM " & rdevtble & " INNER JOIN IPV_Info ON [" & rdevtble & "].[dev_no]=IPV_Info.ref", con)
        rdr = cmd.ExecuteReader
        ind = 0
        While rdr.Read
            If rdr.Item(0) = src_dev And rdr.Item(1) <> "" And rdr.Item(1) <> "UA" Then
                src_ipaddress(ind) = rdr.Item(1)
                ind = ind + 1
            End If
        End While
        rdr.Close()

        If ind > 0 Then
            For i = 0 To UBound(src_ipaddress)

                strip = src_ipaddress(i)
                ' uip_index and uip_index1 stay 0 in this scope because fetch_nexthopdev_detail
                ' takes them ByVal. Each candidate start address therefore resets path to one
                ' element holding that address and overwrites used_ip(0).
                ReDim Preserve used_ip(uip_index)
                ReDim path(uip_index1)

                ' A start address already present in used_ip is not tried.
                For j As Integer = 0 To UBound(used_ip)
                    If strip = used_ip(j) Then
                        strip_ind = True
                        Exit For
                    End If
                Next

                If Not strip_ind Then
                    used_ip(uip_index) = strip
                    path(uip_index1) = strip
                    ' used_ip is passed ByVal, so a ReDim Preserve inside the callee builds a new
                    ' array that this loop does not see. path is module-level and is shared.
                    If (fetch_nexthopdev_detail(strip, src_ipaddress, uip_index, uip_index1, used_ip) = True) Then
                        Exit Sub
                    End If
                End If
            Next
        End If

    End Sub


    ''' <summary>
    ''' Advances the search by one hop from srcint_ip. A hop is accepted only if it passes every
    ''' check: the next hop is valid, it is not one of the source device's own addresses,
    ''' route_subnetcalforipv6 accepts it, the next device's routing mode is "enable" and the
    ''' protocol check passes. An accepted hop is appended to path. Reaching des_ip returns True.
    ''' Otherwise find_otherips is tried and then condfor_pathfindforipv6_when_liszero.
    ''' </summary>
    Private Function fetch_nexthopdev_detail(ByVal srcint_ip As String, ByVal src_ipaddress() As String, ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByVal used_ip() As String) As Boolean
        Dim cmd As OleDbCommand
        Dim exnetwork As Boolean
        Dim nexthop_dev As String
        Dim rdr As OleDbDataReader
        Dim intdevid As Integer
        Dim strroutemode As String
        Dim nwprot As String
        Dim route_match_index As Boolean
        Dim strnxtiface As String
        Dim striface As String
        Dim findpath As Boolean
        Dim ripcondition As Boolean
        ripcondition = True
        Dim ospfcondition As Boolean
        ospfcondition = True
        Dim eigrpcondition As Boolean
        eigrpcondition = True
        Dim devname As String
        Dim level, i As Integer

        nexthop_dev = ""
        strnxtiface = ""
        striface = ""
        strroutemode = ""

        ' The result of Read is not checked, so srcint_ip must exist in IPV_Info or Item(0)
        ' throws.
        cmd = New OleDbCommand("SELECT nw_protocol from IPV_Info where ip_fulladd = ?", con)
        cmd.Parameters.AddWithValue("?", If(srcint_ip, ""))
        rdr = cmd.ExecuteReader
        rdr.Read()
        nwprot = rdr.Item(0)
        rdr.Close()

        ' With dev_used_ind = 1, the hop is the stored next_hopip, next_hop_dev and
        ' next_hop_intname of the source interface's row.
        If dev_used_ind = 1 Then
            cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], IPV_Info.ip_fulladd,IPV_Info.next_hopip,IPV_Info.next_hop_dev,IPV_Info.next_hop_intname,IPV_Info.next_hopmask,IPV_Info.int_name FROM " & rdevtble & " INNER JOIN IPV_Info ON [" & rdevtble & "].[dev_no]=IPV_Info.ref where IPV_Info.ip_fulladd = ?", con)
            cmd.Parameters.AddWithValue("?", If(srcint_ip, ""))
            rdr = cmd.ExecuteReader
            If rdr.HasRows Then
                rdr.Read()
                nexthop_ip = rdr.Item(2)
                nexthop_dev = rdr.Item(3)
                nexthop_mask = rdr.Item(5)

                strnxtiface = rdr.Item(4)
                devname = rdr.Item(0)
                striface = rdr.Item(6)
            End If
            rdr.Close()
            findpath = False
            route_match_index = False
            ' Marks the hop as blocked when the stored next hop is one of the source device's own
            ' addresses.
            For i = 0 To UBound(src_ipaddress)
                If nexthop_ip = src_ipaddress(i) Then
                    route_match_index = True
                    Exit For
                End If
            Next

            ' Only the check for the interface's protocol runs. The other two flags keep their
            ' initial True, so an interface whose protocol is not "r", "e" or "o" passes all
            ' three.
            If nwprot = "r" Then
                ripcondition = rip_cond_check(srcint_ip, nexthop_ip, striface, strnxtiface)
            ElseIf nwprot = "e" Then
                eigrpcondition = eigrp_cond_check(srcint_ip, nexthop_ip, striface, strnxtiface)
            ElseIf nwprot = "o" Then
                ospfcondition = ospf_cond_check(srcint_ip, nexthop_ip, striface, strnxtiface)
            End If

        ElseIf dev_used_ind <> 1 Then
            ' In this mode the hop is srcint_ip itself on its owning device, and route_match_index
            ' stays False.
            cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], IPV_Info.subnet_mask FROM " & rdevtble & " INNER JOIN IPV_Info ON [" & rdevtble & "].[dev_no]=IPV_Info.ref where IPV_Info.ip_fulladd = ?", con)
            cmd.Parameters.AddWithValue("?", If(srcint_ip, ""))
            rdr = cmd.ExecuteReader
            If rdr.HasRows Then
                rdr.Read()
                nexthop_dev = rdr.Item(0)
                next_hop_devid = fetch_deviceid(nexthop_dev)
                nexthop_ip = srcint_ip

                nexthop_mask = rdr.Item(1)
                devname = rdr.Item(0)
            End If
            rdr.Close()
        End If

        ' Routing mode is read only for a valid next hop, and device id 3 is forced to "enable" as
        ' in checkforipv6_ping. For an invalid next hop, exnetwork stays False.
        If Not nexthop_ip = "UA" And Not nexthop_ip = "" And Not nexthop_ip = "NA" Then
            intdevid = fetch_deviceid(nexthop_dev)
            strroutemode = fndipv6routingmode(nexthop_dev)
            If intdevid = 3 Then
                strroutemode = "enable"
            End If
            exnetwork = route_subnetcalforipv6(nexthop_ip)
        End If

        If Not nexthop_ip = "UA" And Not nexthop_ip = "" And Not nexthop_ip = "NA" And Not findpath And route_match_index = False And exnetwork = True And strroutemode = "enable" And ripcondition = True And ospfcondition = True And eigrpcondition = True Then
            ' Both indexes advance together, so path and used_ip keep the same length and hop
            ' order.
            uip_index1 = uip_index1 + 1
            uip_index = uip_index + 1
            ReDim Preserve used_ip(uip_index)
            ReDim Preserve path(uip_index1)
            used_ip(uip_index) = nexthop_ip
            path(uip_index1) = nexthop_ip
            ' A hop equal to des_ip ends the search. calculatepath runs, and the True result makes
            ' pathfind_foripv6 stop.
            If nexthop_ip = des_ip Then
                calculatepath()
                fetch_nexthopdev_detail = True
            ElseIf find_otherips(nexthop_dev, strroutemode, uip_index, uip_index1, used_ip, src_ipaddress, nwprot, srcint_ip) = True Then
                fetch_nexthopdev_detail = True
            Else
                ' level counts the other usable interfaces of nexthop_dev. This branch does not
                ' set the return value, so the function returns False here.
                level = functo_return_levelfor_ipv6(nexthop_dev, strroutemode, nwprot, srcint_ip)
                Dim str As String
                str = "SELECT [" & rdevtble & "].[dev_name], IPV_Info.ip_fulladd,IPV_Info.int_name,IPV_Info.subnet_mask FROM " & rdevtble & " INNER JOIN IPV_Info  ON [" & rdevtble & "].[dev_no]=IPV_Info.ref where [" & rdevtble & "].[dev_name] = '" & nexthop_dev & "'"
                Dim statcondtn As Boolean
                statcondtn = check_staticroute_cond_foripv6(nexthop_dev, used_ip)
                condfor_pathfindforipv6_when_liszero(str, level, nexthop_ip, strroutemode, uip_index, uip_index1, used_ip, src_ipaddress, nwprot, statcondtn, srcint_ip, nexthop_dev)
            End If
        End If

    End Function


    ''' <summary>
    ''' Scans the ipv6_static_route rows of the device's number. Column 0 is used as the prefix,
    ''' column 1 as its length, column 2 as a next-hop address and column 3 as an outgoing interface
    ''' name. It returns True at the first route that meets every condition tested at the end of the
    ''' loop.
    ''' </summary>
    Private Function check_staticroute_cond_foripv6(ByVal strtmpdevname As String, ByVal used_ip() As String) As Boolean
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim intdevid As Integer
        intdevid = functoret_devnumfrom_routdevtable(strtmpdevname)
        Dim route_match_index As Boolean
        Dim nexthop_ipv6addr, strstmask, strrefdev, strstincind As String

        Dim incond, allcond, exterintcond As Boolean

        incond = False
        route_match_index = False
        cmd = New OleDbCommand("select * from ipv6_static_route where refdev=" & CStr(intdevid), con)
        rdr = cmd.ExecuteReader
        While rdr.Read
            nexthop_ipv6addr = rdr.Item(0)
            strstmask = rdr.Item(1)
            strrefdev = rdr.Item(2)
            strstincind = rdr.Item(3)

            Dim lpcntr2 As Integer
            route_match_index = False
            ' A route whose next-hop address is already in used_ip is rejected, which keeps the
            ' path from revisiting an address.
            For lpcntr2 = 0 To UBound(used_ip)
                If strrefdev = used_ip(lpcntr2) Then
                    route_match_index = True
                    Exit For
                End If
            Next

            Dim exstindcond As Boolean
            Dim interface_ip As Boolean
            Dim rdr1 As OleDbDataReader
            Dim strsameintip, nxthintindname, nxthiptoend As String
            Dim strrouttype As String
            exstindcond = False
            ' A route whose next hop is one of this device's own addresses is also rejected.
            If Not (strrefdev = "") And Not (strrefdev = "UA") Then
                exstindcond = check_currentdevip_with_nexthop(intdevid, strrefdev)
            End If

            strrouttype = fndipv6routingmode(strtmpdevname)
            interface_ip = False
            ' The default route "::/0" matches any destination. Any other prefix is compared with
            ' des_ip over strstmask bits.
            If Not (nexthop_ipv6addr = "::/0") Then
                interface_ip = same_subnet_check_foripv6(des_ip, nexthop_ipv6addr, strstmask)
            ElseIf nexthop_ipv6addr = "::/0" Then
                interface_ip = True
            End If


            ' For a next-hop route, sta_dev becomes the device owning that address and
            ' reachability comes from route_subnetcalforipv6. stnxthopip is assigned only here, so
            ' an interface route keeps whatever value it already had.
            If Not (strrefdev = "UA") And Not (strrefdev = "") Then
                allcond = True
                cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], IPV_Info.ip_fulladd FROM " & rdevtble & " INNER JOIN IPV_Info  ON [" & rdevtble & "].[dev_no]=IPV_Info.ref where IPV_info.ip_fulladd= ?", con)
                cmd.Parameters.AddWithValue("?", If(strrefdev, ""))
                rdr1 = cmd.ExecuteReader
                If rdr1.HasRows Then
                    rdr1.Read()
                    sta_dev = rdr1.Item(0)
                End If
                rdr1.Close()
                exterintcond = False
                exterintcond = route_subnetcalforipv6(strrefdev)
                stnxthopip = strrefdev
            ElseIf Not (strstincind = "UA") And Not (strstincind = "") Then

                ' For an interface route, allcond becomes True only if an interface of this
                ' device, with both column 1 and column 4 not "UA", has a column 3 equal to the
                ' route's interface name ignoring case. sta_dev is left as column 2 of the last
                ' row read.
                exterintcond = True
                allcond = False
                cmd = New OleDbCommand("SELECT int_name,ip_fulladd,next_hop_dev,next_hop_intname,next_hopip from IPV_Info where ref=" & CStr(intdevid), con)
                rdr1 = cmd.ExecuteReader
                While rdr1.Read
                    strsameintip = rdr1.Item(1)
                    nxthintindname = rdr1.Item(4)
                    nxthiptoend = rdr1.Item(3)
                    sta_dev = rdr1.Item(2)
                    If (Not strsameintip = "UA") And (Not nxthintindname = "UA") Then
                        If (UCase(nxthiptoend) = UCase(strstincind)) Then
                            allcond = True
                            Exit While
                        End If
                    End If
                End While
                rdr1.Close()
            End If

            ' When the prefix does not cover des_ip, another address of sta_dev that is not des_ip
            ' is tested against the same prefix.
            If (interface_ip = False) Then
                Dim strintip As String
                strintip = fetch_otheripv6address_of_destinationdevice(sta_dev)
                If Not (strintip = "") And Not (strintip = "UA") Then
                    interface_ip = same_subnet_check_foripv6(strintip, nexthop_ipv6addr, strstmask)
                End If
            End If


            ' CompareMethod.Text makes the "UA" test ignore case.
            If Not StrComp(stnxthopip, "UA", CompareMethod.Text) = 0 And Not route_match_index And Not exstindcond And (strrouttype = "enable") And interface_ip = True And exterintcond = True And allcond = True Then
                incond = True
                rdr.Close()
                Exit While
            End If

        End While
        rdr.Close()
        check_staticroute_cond_foripv6 = incond
    End Function


    ''' <summary>
    ''' Returns the first address of the named device that differs from des_ip, or "" when there is
    ''' none.
    ''' </summary>
    Private Function fetch_otheripv6address_of_destinationdevice(ByVal strtmpdevname As String) As String
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim interface_ip As String
        interface_ip = ""
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], IPV_Info.ip_fulladd FROM " & rdevtble & " INNER JOIN IPV_Info ON [" & rdevtble & "].[dev_no]=IPV_Info.ref where [" & rdevtble & "].[dev_name] = ? and IPV_Info.ip_fulladd <> ?", con)
        ' OleDb binds ? placeholders by position, so these two parameters must stay in this order.
        cmd.Parameters.AddWithValue("?", If(strtmpdevname, ""))
        cmd.Parameters.AddWithValue("?", If(des_ip, ""))
        rdr = cmd.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            interface_ip = rdr.Item(1)
        End If
        rdr.Close()
        fetch_otheripv6address_of_destinationdevice = interface_ip
    End Function


    ''' <summary>
    ''' Converts both addresses with converttobinary and compares their leading bits. The parameter
    ''' des_ip shadows the module-level field, so callers pass the address to test explicitly.
    ''' </summary>
    Private Function same_subnet_check_foripv6(ByVal des_ip As String, ByVal stdesip As String, ByVal stdesmask As String) As Boolean
        Dim rtwmask As String
        Dim bintrip, binsubnet As String
        Dim strstdesip As String
        Dim check4ipsubnet As Integer

        bintrip = converttobinary(des_ip)
        rtwmask = stdesmask
        strstdesip = stdesip
        binsubnet = converttobinary(strstdesip)
        ' The route prefix and the tested address are both cut to stdesmask bits. stdesmask must
        ' be a numeric string for CInt. For example, with mask 64, both sides keep their first 64
        ' bits and must match exactly.
        binsubnet = Left(binsubnet, CInt(stdesmask))
        bintrip = Left(bintrip, CInt(rtwmask))

        ' StrComp returns 0 only when the two cut bit strings are equal.
        check4ipsubnet = StrComp(binsubnet, bintrip, CompareMethod.Text)
        If check4ipsubnet = 0 Then
            same_subnet_check_foripv6 = True
        Else
            same_subnet_check_foripv6 = False
        End If

    End Function


    ''' <summary>
    ''' Returns True if any IPV_Info row of the device number has column 1 exactly equal to
    ''' strnxthopip. The match is on strings, so both addresses must use the same textual form.
    ''' </summary>
    Private Function check_currentdevip_with_nexthop(ByVal intdevid As Integer, strnxthopip As String) As Boolean
        Dim rdr As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim match As Boolean
        Dim tmpstrsameintip As String
        match = False
        cmd = New OleDbCommand("select * from IPV_Info where ref=" & CStr(intdevid), con)
        rdr = cmd.ExecuteReader
        While rdr.Read
            tmpstrsameintip = rdr.Item(1)
            If strnxthopip = tmpstrsameintip Then
                match = True
                Exit While
            End If
        End While
        rdr.Close()
        check_currentdevip_with_nexthop = match
    End Function


    ''' <summary>
    ''' Counts the interfaces of nexthop_dev that could carry the path onward. An interface counts
    ''' only if it has an address other than nexthop_ip, "", "UA" and "Unassigned", routemode is
    ''' "enable", and the check for the source interface's protocol passes. For example, a device
    ''' with nexthop_ip, one passing interface and one "UA" interface gives 1.
    ''' </summary>
    Private Function functo_return_levelfor_ipv6(ByVal nexthop_dev As String, ByVal routemode As String, ByVal strSrcIFaceProt As String, ByVal srcint_ip As String) As Integer
        Dim level As Integer
        level = 0
        Dim intip, srcintname As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim ipcond As Boolean
        Dim ripcondition As Boolean
        Dim ospfcondition As Boolean
        Dim eigrpcondition As Boolean

        srcintname = fetch_interfacenamefor_ipadd(srcint_ip)

        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], IPV_Info.ip_fulladd,IPV_Info.int_name,IPV_Info.subnet_mask FROM " & rdevtble & " INNER JOIN IPV_Info  ON [" & rdevtble & "].[dev_no]=IPV_Info.ref where [" & rdevtble & "].[dev_name] = ?", con)
        cmd.Parameters.AddWithValue("?", If(nexthop_dev, ""))
        reader = cmd.ExecuteReader
        While reader.Read
            If reader.Item(1) <> "" And reader.Item(1) <> "UA" Then
                intip = reader.Item(1)
                Dim strint1 As String
                strint1 = reader.Item(2)
                ' Unlike in fetch_nexthopdev_detail, all flags start False here, so a protocol
                ' other than "r", "e" or "o" adds nothing to level.
                ripcondition = False
                ospfcondition = False
                eigrpcondition = False
                ipcond = False
                If strSrcIFaceProt = "r" Then
                    ripcondition = rip_cond_check(srcint_ip, nexthop_ip, srcintname, strint1)
                ElseIf strSrcIFaceProt = "e" Then
                    eigrpcondition = eigrp_cond_check(srcint_ip, nexthop_ip, srcintname, strint1)
                ElseIf strSrcIFaceProt = "o" Then
                    ospfcondition = ospf_cond_check(srcint_ip, nexthop_ip, srcintname, strint1)
                End If
                If ripcondition = True Or eigrpcondition = True Or ospfcondition = True Then
                    ' ipcond is cleared for each interface, so only an interface that passes
                    ' counts.
                    ipcond = True
                End If
            End If
            ' "Unassigned" is compared ignoring case, while "UA" and "" must match exactly.
            If reader.Item(1) <> nexthop_ip And reader.Item(1) <> "UA" And reader.Item(1) <> "" And Not StrComp(reader.Item(1), "Unassigned", CompareMethod.Text) = 0 And routemode = "enable" And ipcond = True Then
                level = level + 1
            End If
        End While
        reader.Close()
        functo_return_levelfor_ipv6 = level
    End Function


End Module
