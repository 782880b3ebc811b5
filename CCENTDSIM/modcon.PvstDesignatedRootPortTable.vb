' Works out per-VLAN spanning tree port roles for a simulated switch network and renders them as
' text, using OleDb queries on the shared connection con. proctosel_desport_forpvst1 rebuilds the
' temppvst scratch table from the link rows in temptbl. It marks the root switch's ports
' designated and its neighbours' ports toward it as root ports, and settles other links by switch
' priority, then by MAC address. fetch_pvstinfo_forrootswitch reads back the root-switch row that
' rebuild writes and packs its timers into a "#"-joined string.
' display_spanningtree_pvstinfo_fordeviceused parses that string and writes show-style output into
' buffer1. Several helpers append array entries by filling the last slot and then growing the
' array, so these arrays always end in one empty slot that loops skip.
Imports System.Data.OleDb
Partial Module modcon

    ''' <summary>
    ''' Builds the VLAN header and one role line per listed interface into buffer1. Port priority
    ''' and neighbour links are looked up for the switch named in the first field of strpvstinfo,
    ''' not for deviceused.
    ''' </summary>
    Private Sub display_spanningtree_pvstinfo_fordeviceused(ByVal vlannum As Integer, ByVal strpvstinfo As String, ByVal rtswintname() As String, ByVal rtmacaddr As String)
        Dim strpvstinfo1(), strpvstinfo2, strpvstinfo3 As String
        Dim ik As Integer
        Dim buff As String
        Dim strtst As New OleDbCommand
        Dim rs2tst As OleDbDataReader
        Dim priotst As Long
        Dim portltst As String
        Dim rs3tst As OleDbDataReader
        Dim r_hellotime, r_forwarddelay, r_maxage As Integer
        Dim r_rootswitchprio, r_rootport As String
        Dim deviceindexid As Integer
        Dim rootswitchprio As Long
        ' strpvstinfo is in the "name#hello#forward#maxage#priority" layout that
        ' fetch_pvstinfo_forrootswitch returns, so at least five fields are needed.
        strpvstinfo1 = Split(strpvstinfo, "#")
        r_rootswitchprio = strpvstinfo1(0)
        r_hellotime = CInt(strpvstinfo1(1))
        r_forwarddelay = CInt(strpvstinfo1(2))
        r_maxage = CInt(strpvstinfo1(3))
        rootswitchprio = strpvstinfo1(4)
        ' The device index of the named switch is the ref key for its rows in temptbl, used in the
        ' link lookup below.
        deviceindexid = functofnddevid(r_rootswitchprio)
        buff = "VLAN" & vlannum.ToString("0000") & vbCrLf & _
        "Spanning tree enabled protocol ieee" & vbCrLf & _
        "Root ID Priority " & rootswitchprio & vbCrLf & _
        "Address " & rtmacaddr & vbCrLf & _
        "Cost 19" & vbCrLf & _
        "Hello Time " & r_hellotime & " sec Max Age " & r_maxage & " sec Forward Delay " & r_forwarddelay & " sec"
        ' Replaces whatever buffer1 held before rather than appending to it.
        buffer1 = buff
        buff = "Interface        Role    Sts   Cost  Prio.Nbr  Type"
        buffer1 = buffer1 & vbCrLf & buff
        ' The last element is skipped, which matches arrays built with a trailing empty slot.
        For ik = 0 To UBound(rtswintname) - 1
            portltst = rtswintname(ik)
            strtst = New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", con)
            strtst.Parameters.AddWithValue("?", r_rootswitchprio)
            strtst.Parameters.AddWithValue("?", portltst)
            rs2tst = strtst.ExecuteReader
            If rs2tst.HasRows Then
                rs2tst.Read()
                priotst = rs2tst(0)
            Else
                ' 128 is used as the port priority when stp_portinfo has no row for this switch
                ' and port.
                priotst = 128
            End If
            rs2tst.Close()
            Dim spacnum As Integer
            ' Counts the digits of the priority. For example, 128 becomes "128", so spacnum is 3
            ' and Space(7) pads the priority column to ten characters before "P2p".
            spacnum = CStr(priotst)
            spacnum = Len(CStr(spacnum))
            ' A port with no temptbl row for this switch index produces no output line at all.
            strtst = New OleDbCommand("select next_hop_devname from temptbl where int_name=? and ref=" & deviceindexid, con)
            strtst.Parameters.AddWithValue("?", portltst)
            rs2tst = strtst.ExecuteReader
            If rs2tst.HasRows Then
                rs2tst.Read()
                r_rootport = rs2tst(0)
                strtst = New OleDbCommand("select devname from pvst_info where devname=? and vlan_num=" & vlannum, con)
                strtst.Parameters.AddWithValue("?", r_rootport)
                rs3tst = strtst.ExecuteReader
                ' The port is shown as designated and forwarding when the neighbour on it has a
                ' pvst_info row for this VLAN, and as alternate and blocking otherwise. The cost
                ' is always printed as 19.
                If rs3tst.HasRows Then
                    rs3tst.Read()
                    buff = portltst & Space(2) & "Desg    FWD   19    " & priotst & Space(10 - spacnum) & "P2p"
                    buffer1 = buffer1 & vbCrLf & buff
                Else
                    buff = portltst & Space(2) & "Altn    BLK   19    " & priotst & Space(10 - spacnum) & "P2p"
                    buffer1 = buffer1 & vbCrLf & buff
                End If
                rs3tst.Close()
            End If
            rs2tst.Close()
        Next

    End Sub
    ''' <summary>
    ''' Returns the root switch's timers and priority for the VLAN as
    ''' "name#hello#forward#maxage#priority".
    ''' </summary>
    Private Function fetch_pvstinfo_forrootswitch(ByVal vlannum As Integer) As String
        Dim strtst As New OleDbCommand
        Dim rs2tst, rs3tst As OleDbDataReader
        Dim strtmpp As String
        Dim r_hellotime, r_forwarddelay, r_maxage As Integer
        Dim r_priority, r_macaddr As Long
        Dim r_rootswitchname As String = ""
        ' Reads the row flagged rootswitch, which insert_pvsttable writes. Only the first such row
        ' is used.
        strtst = New OleDbCommand("select devname from temppvst where rootswitch=Yes and vlannum=" & vlannum, con)
        rs2tst = strtst.ExecuteReader
        If rs2tst.HasRows Then
            rs2tst.Read()
            r_rootswitchname = rs2tst(0)
            strtst = New OleDbCommand("select hello_time,forward_time,max_age,switch_priority from pvst_info where devname=? and vlan_num=" & vlannum, con)
            strtst.Parameters.AddWithValue("?", r_rootswitchname)
            rs3tst = strtst.ExecuteReader()
            If rs3tst.HasRows Then
                rs3tst.Read()
                r_hellotime = rs3tst(0)
                r_forwarddelay = rs3tst(1)
                r_maxage = rs3tst(2)
                ' Nothing equals 0 for an Integer, so stored zero timers become the defaults 2, 15
                ' and 20.
                If r_hellotime = Nothing Then r_hellotime = 2
                If r_forwarddelay = Nothing Then r_forwarddelay = 15
                If r_maxage = Nothing Then r_maxage = 20
                r_priority = rs3tst(3)
            Else
                ' These defaults, with priority 32768, apply when the root switch has no pvst_info
                ' row for the VLAN.
                r_hellotime = 2
                r_maxage = 20
                r_forwarddelay = 15
                r_priority = 32768
            End If
            rs3tst.Close()
        End If
        rs2tst.Close()

        ' Example: "SW1#2#15#20#32768". If no root row was found, the result is "#0#0#0#0" with an
        ' empty name.
        strtmpp = r_rootswitchname & "#" & r_hellotime & "#" & r_forwarddelay & "#" & r_maxage & "#" & r_priority
        Return strtmpp
    End Function
    ''' <summary>
    ''' Rebuilds temppvst for one VLAN. It first writes the root switch's designated ports, then
    ''' walks each neighbour's links to assign root and designated ports.
    ''' </summary>
    Private Sub proctosel_desport_forpvst1(ByVal vlannum As Integer)
        Dim strtst As New OleDbCommand
        Dim rs2tst As OleDbDataReader
        Dim strpvstinfo, strpvstinfo1, strpvstinfo2 As String
        Dim rootswitchinfo() As String
        Dim intarr() As String
        Dim strtmppvst As String
        Dim brdgdev_name, rootswitchname As String
        Dim switch_ref As Boolean
        Dim tmpvlannum, tmpi As Integer
        Dim deviceindexid As Integer
        Dim brdgpvstdeviceport As String = ""
        ReDim intarr(0)
        ' Deletes every temppvst row for all VLANs, so only the VLAN just processed remains
        ' afterwards. Redundant links are removed before temptbl is read.
        strtst = New OleDbCommand("delete * from temppvst", con)
        strtst.ExecuteNonQuery()
        Call remove_redundant_connection()
        strtmppvst = functoret_vlanname(vlannum)
        tmpvlannum = vlannum
        rootswitchname = functofind_rootswitchforpvst(tmpvlannum)
        rootswitchinfo = Split(rootswitchname, "#")
        ' The root switch name is taken only when the returned string has at least two "#" fields;
        ' otherwise it stays empty.
        If UBound(rootswitchinfo) > 0 Then
            brdgpvstdeviceport = rootswitchinfo(0)
        End If
        deviceindexid = functofnddevid(brdgpvstdeviceport)
        ' With no root switch name, nothing is inserted and temppvst stays empty.
        If brdgpvstdeviceport <> "" Then
            ' intarr receives the root's neighbour names, one per link and so possibly repeated,
            ' plus the trailing empty slot.
            intarr = insert_pvsttable(deviceindexid, brdgpvstdeviceport, tmpvlannum)
            For tmpi = 0 To UBound(intarr) - 1
                Dim rs2tst1 As OleDbDataReader
                Dim nhdev_name, nhint_name As String
                Dim devdup_ind As Integer = functofnddevid(intarr(tmpi))

                Dim strtst1 As New OleDbCommand
                ' The current neighbour's links, excluding next hops of 'UA', ordered by next hop
                ' name.
                strtst1 = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & devdup_ind & " and next_hop_devname<>'UA' order by next_hop_devname", con)
                rs2tst1 = strtst1.ExecuteReader
                While rs2tst1.Read
                    Dim i As Integer
                    Dim flgarr As Boolean = False

                    nhdev_name = rs2tst1(1)
                    'see if the next hop devname [nhdev_name] is any of the root switch device names [intarr() variable] and if not 
                    'and try to find the spanning tree info with PVST and add the connection and also try to add the connection if 
                    'the device is part of the root switch [devname=tmpdevname1] the tree.
                    If nhdev_name = brdgpvstdeviceport Then
                        strtst1 = New OleDbCommand("insert into temppvst(devname,ports,rootport,vlannum) values(?,?," & True & "," & tmpvlannum & ")", con)
                        strtst1.Parameters.AddWithValue("?", intarr(tmpi))
                        strtst1.Parameters.AddWithValue("?", rs2tst1(0))
                        strtst1.ExecuteNonQuery()
                    Else
                        ' A link between two root-adjacent neighbours is visited once from each
                        ' end, so insertupdatestptblforpvst runs for both directions with the
                        ' device order swapped.
                        For i = 0 To UBound(intarr) - 1
                            If nhdev_name = intarr(i) Then
                                strpvstinfo = intarr(tmpi) & "#" & rs2tst1(0)
                                strpvstinfo1 = nhdev_name & "#" & rs2tst1(2)
                                Call insertupdatestptblforpvst(strpvstinfo, strpvstinfo1, tmpvlannum)
                                flgarr = True
                                Exit For
                            End If
                        Next
                        ' A next hop that is not root-adjacent is handed to condfor_pvst, along
                        ' with the full neighbour list and the current neighbour.
                        If flgarr = False Then
                            Call condfor_pvst(nhdev_name, intarr, intarr(tmpi), tmpvlannum)
                        End If
                    End If
                End While
                rs2tst1.Close()
            Next
        End If
    End Sub
    ''' <summary>
    ''' Decides which end of a link between two switches gets the designated port and writes that
    ''' side to temppvst.
    ''' </summary>
    Private Sub insertupdatestptblforpvst(ByVal s1 As String, ByVal s2 As String, ByVal vlannum As Integer)
        Dim strtst As OleDbCommand
        Dim rs2tst As OleDbDataReader
        Dim strpvstinfo1(), strpvstinfo2() As String

        Dim devind1, devind2 As Long
        Dim devmac1, devmac2, strmacaddr As String
        Dim gtdev1, gtdev2 As String

        Dim strdev1 As String
        ' s1 and s2 are "device#port" pairs for the two ends, for example "SW2#Fa0/1" and
        ' "SW3#Fa0/2".
        strpvstinfo1 = Split(s1, "#")
        strpvstinfo2 = Split(s2, "#")
        gtdev1 = strpvstinfo1(0)
        strdev1 = strpvstinfo1(1)
        gtdev2 = strpvstinfo2(0)
        Dim strdev2 As String = strpvstinfo2(1)
        ' A device with no pvst_info row keeps priority 0 and therefore wins the comparison.
        strtst = New OleDbCommand("select switch_priority from pvst_info where devname=? and vlan_num=" & vlannum, con)
        strtst.Parameters.AddWithValue("?", gtdev1)
        rs2tst = strtst.ExecuteReader
        If rs2tst.HasRows Then
            rs2tst.Read()
            devind1 = rs2tst(0)
        End If
        rs2tst.Close()
        strtst = New OleDbCommand("select switch_priority from pvst_info where devname=? and vlan_num=" & vlannum, con)
        strtst.Parameters.AddWithValue("?", gtdev2)
        rs2tst = strtst.ExecuteReader
        If rs2tst.HasRows Then
            rs2tst.Read()
            devind2 = rs2tst(0)
        End If
        rs2tst.Close()
        ' The lower priority wins, for example 4096 against 32768 picks gtdev1. Deleting before
        ' inserting keeps one row per device, port and VLAN when both directions of the same link
        ' are processed.
        If devind1 < devind2 Then
            strtst = New OleDbCommand("delete from temppvst where devname=? and ports=? and vlannum=" & vlannum, con)
            strtst.Parameters.AddWithValue("?", gtdev1)
            strtst.Parameters.AddWithValue("?", strdev1)
            strtst.ExecuteNonQuery()
            strtst = New OleDbCommand("insert into temppvst(devname,ports,desport,vlannum) values(?,?," & True & "," & vlannum & ")", con)
            strtst.Parameters.AddWithValue("?", gtdev1)
            strtst.Parameters.AddWithValue("?", strdev1)
            strtst.ExecuteNonQuery()
        ElseIf devind2 < devind1 Then
            strtst = New OleDbCommand("delete from temppvst where devname=? and ports=? and vlannum=" & vlannum, con)
            strtst.Parameters.AddWithValue("?", gtdev2)
            strtst.Parameters.AddWithValue("?", strdev2)
            strtst.ExecuteNonQuery()
            strtst = New OleDbCommand("insert into temppvst(devname,ports,desport,vlannum) values(?,?," & True & "," & vlannum & ")", con)
            strtst.Parameters.AddWithValue("?", gtdev2)
            strtst.Parameters.AddWithValue("?", strdev2)
            strtst.ExecuteNonQuery()
        ElseIf devind1 = devind2 Then
            devmac1 = functofndmacadd(gtdev1)
            devmac2 = functofndmacadd(gtdev2)
            ' On equal priority, the MAC strings are compared and the lower one wins. Equal MACs
            ' fall to the second device.
            If devmac1 < devmac2 Then
                strtst = New OleDbCommand("delete from temppvst where devname=? and ports=? and vlannum = " & vlannum, con)
                strtst.Parameters.AddWithValue("?", gtdev1)
                strtst.Parameters.AddWithValue("?", strdev1)
                strtst.ExecuteNonQuery()
                strtst = New OleDbCommand("insert into temppvst(devname,ports,desport,vlannum) values(?,?," & True & "," & vlannum & ")", con)
                strtst.Parameters.AddWithValue("?", gtdev1)
                strtst.Parameters.AddWithValue("?", strdev1)
                strtst.ExecuteNonQuery()
            Else
                strtst = New OleDbCommand("delete from temppvst where devname=? and ports=?and vlannum=" & vlannum, con)
                strtst.Parameters.AddWithValue("?", gtdev2)
                strtst.Parameters.AddWithValue("?", strdev2)
                strtst.ExecuteNonQuery()
                strtst = New OleDbCommand("insert into temppvst(devname,ports,desport,vlannum) values(?,?," & True & "," & vlannum & ")", con)
                strtst.Parameters.AddWithValue("?", gtdev2)
                strtst.Parameters.AddWithValue("?", strdev2)
                strtst.ExecuteNonQuery()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Handles a device two hops from the root, meaning one reached through neighbour tmpdevname1.
    ''' It marks tmpdevname1's facing port designated and may pick the far device's root port by
    ''' lowest MAC.
    ''' </summary>
    Private Sub condfor_pvst(ByVal tmpnxthopdev As String, ByVal tmpdevname() As String, ByVal tmpdevname1 As String, ByVal spvlannum As Integer)
        Dim strtst As OleDbCommand
        Dim rs2tst, rs3tst As OleDbDataReader
        Dim smallmacaddr As String
        Dim priorityarr() As Long
        Dim macaddrarr() As String
        Dim tmpdevind, i As Integer
        Dim kt, minpriority As Long
        ReDim priorityarr(0)
        ReDim macaddrarr(0)
        tmpdevind = functofnddevid(tmpnxthopdev)
        ' Reads the far device's own links, identified by its device index.
        strtst = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & tmpdevind & " and next_hop_devname<>'UA' order by next_hop_devname", con)
        rs2tst = strtst.ExecuteReader
        While rs2tst.Read
            ' For each link, the priority and MAC of the first matching root-adjacent device with
            ' a pvst_info row for the VLAN are collected. A device linked twice is collected
            ' twice.
            For i = 0 To UBound(tmpdevname) - 1
                If rs2tst(1) = tmpdevname(i) Then
                    strtst = New OleDbCommand("select devname from pvst_info where devname=? and vlan_num=" & spvlannum, con)
                    strtst.Parameters.AddWithValue("?", rs2tst(1))
                    rs3tst = strtst.ExecuteReader
                    If rs3tst.HasRows Then
                        rs3tst.Read()
                        priorityarr(UBound(priorityarr)) = func_tofindpriority(rs2tst(1), spvlannum)
                        ReDim Preserve priorityarr(UBound(priorityarr) + 1)
                        macaddrarr(UBound(macaddrarr)) = functofndmacadd(rs2tst(1))
                        ReDim Preserve macaddrarr(UBound(macaddrarr) + 1)
                        rs3tst.Close()
                        Exit For
                    End If
                    rs3tst.Close()
                End If
            Next
            ' The link that leads back to the current neighbour marks that neighbour's interface,
            ' next_hop_intname, as designated.
            If rs2tst(1) = tmpdevname1 Then
                strtst = New OleDbCommand("insert into temppvst(devname,ports,desport,vlannum) values(?,?," & True & "," & spvlannum & ")", con)
                strtst.Parameters.AddWithValue("?", rs2tst(1))
                strtst.Parameters.AddWithValue("?", rs2tst(2))
                strtst.ExecuteNonQuery()
            End If
        End While
        rs2tst.Close()
        ' Finds the minimum collected priority. If nothing was collected, priorityarr(0) is the
        ' empty trailing slot, so kt is 0.
        kt = priorityarr(0)
        For i = 0 To UBound(priorityarr) - 1
            If priorityarr(i) < kt Then
                kt = priorityarr(i)
            End If
        Next

        ' Only a minimum of 0 or 32768 goes on to the MAC tie-break. For example, two neighbours
        ' both at 32768 are decided by the smaller MAC string, while a minimum of 4096 writes
        ' nothing here.
        If kt = 0 Or kt = 32768 Then
            kt = 32768
            smallmacaddr = macaddrarr(0)
            For i = 0 To UBound(macaddrarr) - 1
                If macaddrarr(i) < smallmacaddr Then
                    smallmacaddr = macaddrarr(i)
                End If
            Next
            Call insertupdate_pvsttablefor_priorityzero(tmpdevname1, tmpnxthopdev, spvlannum, smallmacaddr, tmpdevind)
        End If
    End Sub
    ''' <summary>
    ''' Writes the far device's root port toward tmpdevname1, but only if tmpdevname1 owns the
    ''' smallest MAC found.
    ''' </summary>
    Private Sub insertupdate_pvsttablefor_priorityzero(ByVal tmpdevname1 As String, ByVal tmpnxthopdev As String, ByVal spvlannum As Integer, ByVal smallmacaddr As String, ByVal tmpdevind As Integer)
        Dim strtst As OleDbCommand
        Dim rs2tst, rs2tst1 As OleDbDataReader
        Dim macdevnamea As String
        strtst = New OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", con)
        ' smallmacaddr is Nothing when no neighbour was collected, and an empty string is sent in
        ' its place.
        strtst.Parameters.AddWithValue("?", If(smallmacaddr, ""))
        rs2tst = strtst.ExecuteReader

        If rs2tst.HasRows Then
            rs2tst.Read()
            ' When another neighbour owns the smallest MAC, nothing is written on this call. The
            ' far device's root port then comes from the call made for that neighbour.
            If rs2tst(0) = tmpdevname1 Then
                ' Finds the far device's interface, under its index tmpdevind, that links to
                ' tmpdevname1, and records it as a root port.
                strtst = New OleDbCommand("select int_name,next_hop_intname from temptbl where next_hop_devname=? and ref=" & tmpdevind, con)
                strtst.Parameters.AddWithValue("?", tmpdevname1)
                rs2tst1 = strtst.ExecuteReader
                If rs2tst1.HasRows Then
                    rs2tst1.Read()
                    strtst = New OleDbCommand("insert into temppvst(devname,ports,rootport,vlannum) values(?,?," & True & "," & spvlannum & ")", con)
                    strtst.Parameters.AddWithValue("?", tmpnxthopdev)
                    strtst.Parameters.AddWithValue("?", rs2tst1(0))
                    strtst.ExecuteNonQuery()
                End If
                rs2tst1.Close()
            End If
        End If
        rs2tst.Close()
    End Sub
    ''' <summary>
    ''' Marks each linked port of the root switch as root and designated in temppvst, and returns
    ''' the neighbour names found on those links.
    ''' </summary>
    Private Function insert_pvsttable(ByVal brdgdev_ind As Integer, ByVal brdgdevname As String, ByVal spvlannum As Integer) As String()
        Dim strtst As OleDbCommand
        Dim rs2tst As OleDbDataReader
        Dim tmpdevname1() As String
        ReDim tmpdevname1(0)
        ' No ordering is applied, and a neighbour reached by two links is listed twice.
        strtst = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & brdgdev_ind & " and next_hop_devname<>'UA'", con)
        rs2tst = strtst.ExecuteReader
        While rs2tst.Read
            tmpdevname1(UBound(tmpdevname1)) = rs2tst(1)
            strtst = New OleDbCommand("insert into temppvst(rootswitch,devname,ports,desport,vlannum) values(" & True & ",?,?," & True & "," & spvlannum & ")", con)
            strtst.Parameters.AddWithValue("?", brdgdevname)
            strtst.Parameters.AddWithValue("?", rs2tst(0))
            strtst.ExecuteNonQuery()
            ReDim Preserve tmpdevname1(UBound(tmpdevname1) + 1)
        End While
        rs2tst.Close()
        ' With no links, this returns a single empty element. UBound is then 0, so callers' loops
        ' do not run.
        Return tmpdevname1
    End Function
    ''' <summary>
    ''' Returns the VLAN name stored in pvst_info for the module-level deviceused, or an empty
    ''' string if there is no row.
    ''' </summary>
    Private Function functoret_vlanname(ByVal vlannum As Integer) As String
        Dim strtst As OleDbCommand
        Dim rs2tst As OleDbDataReader
        Dim strpvstexists, strpvstname As String
        strpvstname = ""
        strtst = New OleDbCommand("select vlan_name from pvst_info where vlan_num=" & vlannum & " and devname=?", con)
        strtst.Parameters.AddWithValue("?", If(deviceused, ""))
        rs2tst = strtst.ExecuteReader
        If rs2tst.HasRows Then
            rs2tst.Read()
            strpvstname = rs2tst(0)
        End If
        rs2tst.Close()
        Return strpvstname
    End Function
    ''' <summary>
    ''' Reports whether the VLAN is defined on deviceused, looking up that device's number first.
    ''' </summary>
    Private Function fnd_vlanexists(ByVal vnum As Integer) As Boolean
        Dim strtst As OleDbCommand
        Dim rs2tst As OleDbDataReader
        Dim refdevicenum As Integer = 0
        ' The device table name comes from rdevtble, and the first matching dev_no is used.
        strtst = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        strtst.Parameters.AddWithValue("?", If(deviceused, ""))
        rs2tst = strtst.ExecuteReader
        If rs2tst.HasRows Then
            rs2tst.Read()
            refdevicenum = rs2tst(0)
        Else
            rs2tst.Close()
            ' As a fallback, the first column of the matching row in the device table is used as
            ' the device number.
            strtst = New OleDbCommand("select * from device where Device_Name = ?", con)
            strtst.Parameters.AddWithValue("?", If(deviceused, ""))
            rs2tst = strtst.ExecuteReader
            If rs2tst.HasRows Then
                rs2tst.Read()
                refdevicenum = rs2tst(0)
            End If
            rs2tst.Close()
        End If
        rs2tst.Close()
        ' VLAN 1 is reported as existing without any query.
        If vnum = 1 Then
            fnd_vlanexists = True
        Else
            ' When the device was not found in either table, refdevicenum stays 0 and the lookup
            ' uses ref_dev=0.
            strtst = New OleDbCommand("select * from vlan_info where vlan_num=" & vnum & " and ref_dev=" & refdevicenum, con)
            rs2tst = strtst.ExecuteReader
            If rs2tst.HasRows Then
                rs2tst.Read()
                fnd_vlanexists = True
            Else
                fnd_vlanexists = False
            End If
            rs2tst.Close()
        End If
    End Function
End Module
