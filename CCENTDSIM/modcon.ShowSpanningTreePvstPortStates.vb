' Builds the text of spanning-tree display commands for a simulated switch. It reads per-device
' STP and PVST state from OleDb tables such as pvst_info, temppvst, tempstp, temptbl and
' stp_portinfo, keyed by the shared deviceused name and the open connection con. One path writes
' blocking and forwarding counters per VLAN for a summary table. The other path writes a per-VLAN
' detail block with root ID, bridge ID and one row per port. A port's role and state come from
' whether its neighbour (next_hop_devname in temptbl) has a pvst_info row for the same VLAN. Most
' rows go straight into the shared buffer1 string, while some helpers return strings that their
' caller appends.
Imports System.Data.OleDb

Partial Module modcon

    '********FUNCTIONS AND SUBROUTINES ADDED NOW **************
    Private Function functoret_otherstpdet(ByVal spvlannum As Integer) As String
        ' Appends one summary row for each of deviceused's PVST VLANs that has spanning tree
        ' enabled, then a totals row, to buffer1. The incoming spvlannum value is replaced by each
        ' VLAN number read. The columns are name, blocking, two fixed zeros, forwarding and total.
        Dim blkedport As Integer
        Dim cmd3 As OleDbCommand
        Dim dbrder2 As OleDbDataReader
        Dim binary1 As Boolean
        Dim tmpstrings1 As String = ""
        Dim tmpstrings As String
        Dim strtempport As String
        Dim stuffplusblkfwd As Integer
        Dim templen As Integer
        Dim totblkedports As Integer
        Dim noofvlans As Integer
        Dim totstuffblked As Integer
        Dim chkme As String
        Dim calctot As Integer
        Dim ret As String
        Dim dbrder4 As OleDbDataReader
        cmd3 = New OleDbCommand("select vlan_num from pvst_info where devname=?", con)
        cmd3.Parameters.AddWithValue("?", If(deviceused, ""))
        ' The outer reader stays open while the per-VLAN queries below run on the same connection.
        dbrder2 = cmd3.ExecuteReader
        While dbrder2.Read
            spvlannum = dbrder2(0)
            cmd3 = New OleDbCommand("select sp_endis from pvst_info where devname=? and vlan_num=" & spvlannum, con)
            cmd3.Parameters.AddWithValue("?", If(deviceused, ""))
            dbrder4 = cmd3.ExecuteReader
            If dbrder4.HasRows = True Then
                dbrder4.Read()
                binary1 = dbrder4(0)
            End If
            dbrder4.Close()
            If binary1 = True Then
                noofvlans = noofvlans + 1
                strtempport = func_tofindfwdandblkedports(spvlannum)
                ' func_tofindfwdandblkedports returns "forwarding#blocked", e.g. "3#1" gives
                ' stuffplusblkfwd 3 and totblkedports 1. If the split yields fewer than two parts,
                ' the values from the previous VLAN are kept.
                Dim m1() As String = Split(strtempport, "#")
                If UBound(m1) > 0 Then
                    stuffplusblkfwd = m1(0)
                    totblkedports = m1(1)
                End If
                totstuffblked = totstuffblked + stuffplusblkfwd
                ' The blocked column adds interfaces of deviceused found anywhere in temppvst to
                ' ports whose neighbour lacks this VLAN, e.g. 2 + 1 = 3. templen keeps the running
                ' total for the summary row.
                blkedport = func_tofindblockedportforpvst(deviceused)
                blkedport = blkedport + totblkedports
                templen = templen + blkedport
                chkme = "VLAN" & spvlannum
                ' Columns are padded by length: "VLAN10" is 6 characters, so it gets 4 spaces to
                ' reach 10. Blocked 3 gets 10 spaces to fill 11, forwarding 3 gets 12 spaces to
                ' fill 13, and the last column is 3 + 3 = 6.
                tmpstrings = "VLAN" & spvlannum & Space(10 - Len(chkme)) & blkedport & Space(11 - Len(CStr(blkedport))) & "0           0         " & stuffplusblkfwd & Space(13 - Len(CStr(stuffplusblkfwd))) & stuffplusblkfwd + blkedport
                tmpstrings1 = tmpstrings
                buffer1 = buffer1 & vbCrLf & tmpstrings1
            End If
        End While
        dbrder2.Close()
        ' With no enabled VLAN, this writes an empty line and then a "1 VLAN" row built from the
        ' counters as they stand, which are zeros when nothing was read.
        If noofvlans = 0 Then
            calctot = templen + totstuffblked
            buffer1 = buffer1 & vbCrLf & tmpstrings1
            tmpstrings = "1 VLAN    " & blkedport & Space(11 - Len(CStr(blkedport))) & "0           0         " & stuffplusblkfwd & Space(13 - Len(CStr(stuffplusblkfwd))) & calctot
            tmpstrings1 = tmpstrings
            buffer1 = buffer1 & vbCrLf & tmpstrings1
        Else
            calctot = templen + totstuffblked
            ' The printed VLAN count is one more than the enabled VLANs found, so two VLANs print
            ' "3 VLANS". Its columns are sums across VLANs, e.g. blocked 3+1=4, forwarding 3+2=5,
            ' total 9.
            noofvlans = noofvlans + 1
            buffer1 = buffer1 & vbCrLf
            tmpstrings = noofvlans & " VLANS   " & templen & Space(11 - Len(CStr(templen))) & "0           0         " & totstuffblked & Space(13 - Len(CStr(totstuffblked))) & totstuffblked + templen
            tmpstrings1 = tmpstrings
            buffer1 = buffer1 & vbCrLf & tmpstrings1
        End If
        Return ret
    End Function


    ''' <summary>
    ''' Classifies deviceused's temppvst ports in one VLAN by neighbour and returns
    ''' "forwarding#blocked". A port whose neighbour has a pvst_info row for the VLAN counts as
    ''' forwarding, otherwise as blocked. A port with no temptbl entry counts in neither.
    ''' </summary>
    Private Function func_tofindfwdandblkedports(ByVal spvlannum As Integer) As String
        Dim cmd As OleDbCommand
        Dim dbrder, dbrder1, dbrder2 As OleDbDataReader
        Dim temp21 As Integer, nexthop As String, flag1 As Integer, blkedport As Integer, stuff As String
        ' The device id from functofnddevid is the ref key that ties interfaces in temptbl to this
        ' device.
        temp21 = functofnddevid(deviceused)

        ' OleDb binds "?" placeholders by position, so AddWithValue calls must follow placeholder
        ' order. The integer VLAN number is concatenated into the text instead. If() substitutes
        ' "" when deviceused is Nothing.
        cmd = New OleDbCommand("select ports from temppvst where devname=? and vlannum=" & spvlannum, con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        dbrder = cmd.ExecuteReader
        While dbrder.Read
            nexthop = dbrder(0)
            cmd = New OleDbCommand("select next_hop_devname from temptbl where int_name=? and ref=" & temp21, con)
            cmd.Parameters.AddWithValue("?", nexthop)
            dbrder1 = cmd.ExecuteReader
            If dbrder1.HasRows Then
                dbrder1.Read()

                stuff = dbrder1(0)

                cmd = New OleDbCommand("select devname from pvst_info where devname=? and vlan_num=" & spvlannum, con)
                cmd.Parameters.AddWithValue("?", stuff)
                dbrder2 = cmd.ExecuteReader()
                If dbrder2.HasRows Then
                    dbrder2.Read()

                    flag1 = flag1 + 1
                Else

                    blkedport = blkedport + 1
                End If
                dbrder2.Close()
            End If
            dbrder1.Close()

        End While
        dbrder.Close()

        ' Example: three ports whose neighbours are A (in the VLAN), B (in the VLAN) and C (not in
        ' it) give "2#1".
        stuff = flag1 & "#" & blkedport
        Return stuff
    End Function
    ''' <summary>
    ''' Counts interfaces of the device that appear at least once in temppvst, in any VLAN. The
    ''' lookups are keyed on deviceused.
    ''' </summary>
    Private Function func_tofindblockedportforpvst(ByVal devname As String) As Integer
        Dim blkedport, j, temp22 As Integer
        Dim cmd, cmd1, cmd2 As OleDbCommand
        Dim dbrder1 As OleDbDataReader
        Dim str1(0) As String
        temp22 = functofnddevid(deviceused)
        cmd1 = New OleDbCommand("select int_name from temptbl where ref=" & temp22 & " order by int_name", con)

        dbrder1 = cmd1.ExecuteReader
        While dbrder1.Read()
            ' Each row fills the last slot and then grows the array by one, so an empty slot
            ' always trails. The loop therefore stops at UBound - 1, and with no interfaces it
            ' runs zero times and returns 0.
            str1(UBound(str1)) = dbrder1(0)
            ReDim Preserve str1(UBound(str1) + 1)
        End While
        dbrder1.Close()
        For j = 0 To UBound(str1) - 1
            ' This query has no vlannum filter, so a port listed for any VLAN is counted once.
            cmd1 = New OleDbCommand("select ports from temppvst where devname=? and ports=?", con)
            cmd1.Parameters.AddWithValue("?", If(deviceused, ""))
            cmd1.Parameters.AddWithValue("?", str1(j))

            dbrder1 = cmd1.ExecuteReader
            If dbrder1.HasRows Then
                dbrder1.Read()
                blkedport = blkedport + 1
            End If
            dbrder1.Close()
        Next
        func_tofindblockedportforpvst = blkedport
    End Function

    ''' <summary>
    ''' Builds the single "VLAN1" summary row for classic STP. Forwarding is the count of
    ''' deviceused's tempstp ports and blocking comes from func_tofindblockedport. For example, 4
    ''' ports and 1 blocked print 1, 0, 0, 4 and total 5.
    ''' </summary>
    Private Function functoret_blkedandfwdport() As String
        Dim temp11, numofports, blkedport As Integer
        Dim tempblkedport, calctot As Integer
        Dim tmpstrings As String
        Dim cmd1 As OleDbCommand
        cmd1 = New OleDbCommand("select count(ports) from tempstp where devname=?", con)
        cmd1.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim dbrder As OleDbDataReader
        dbrder = cmd1.ExecuteReader()
        ' A count query yields one row even when no ports match, and the count is then 0.
        If dbrder.HasRows = True Then
            dbrder.Read()
            temp11 = dbrder(0)
            numofports = temp11
            blkedport = func_tofindblockedport(deviceused)
            tempblkedport = blkedport
            calctot = numofports + blkedport
            tmpstrings = "VLAN1     " & blkedport & Space(11 - Len(CStr(blkedport))) & "0           0         " & numofports & Space(13 - Len(CStr(numofports))) & numofports + blkedport
            functoret_blkedandfwdport = tmpstrings

        End If
        dbrder.Close()

    End Function
    ''' <summary>
    ''' Works like func_tofindblockedportforpvst but checks membership in tempstp: interfaces of
    ''' deviceused listed in tempstp are counted.
    ''' </summary>
    Private Function func_tofindblockedport(ByVal devname As String) As Integer

        Dim blkedport, j, temp22 As Integer
        Dim cmd, cmd1, cmd2 As OleDbCommand
        Dim dbrder1 As OleDbDataReader
        Dim str1(0) As String

        temp22 = functofnddevid(deviceused)
        ' Interfaces come back ordered by name, and the trailing empty array slot is skipped by
        ' the UBound - 1 bound below.
        cmd1 = New OleDbCommand("select int_name from temptbl where ref=" & temp22 & " order by int_name", con)

        dbrder1 = cmd1.ExecuteReader
        While dbrder1.Read()
            str1(UBound(str1)) = dbrder1(0)
            ReDim Preserve str1(UBound(str1) + 1)
        End While
        dbrder1.Close()
        For j = 0 To UBound(str1) - 1

            cmd1 = New OleDbCommand("select ports from tempstp where devname=? and ports=?", con)
            cmd1.Parameters.AddWithValue("?", If(deviceused, ""))
            cmd1.Parameters.AddWithValue("?", str1(j))

            dbrder1 = cmd1.ExecuteReader
            If dbrder1.HasRows Then
                dbrder1.Read()
                blkedport = blkedport + 1
            End If
            dbrder1.Close()
        Next
        func_tofindblockedport = blkedport
    End Function
    ''' <summary>
    ''' Returns the uplink fast, backbone fast and port fast flags of deviceused as words joined by
    ''' "#", e.g. "enabled#disabled#enabled". With no stp_info row it returns "##".
    ''' </summary>
    Private Function fetch_fromstptable() As String
        Dim uplnk, bkbnk, portfte, uplnktype, portfsttype As String
        Dim cmd As OleDbCommand
        Dim dbrder As OleDbDataReader
        Dim tmpstrings, temp1 As String
        Dim ret As String
        tmpstrings = ""
        uplnktype = ""
        bkbnk = ""
        portfsttype = ""
        cmd = New OleDbCommand("select uplink_fast,backbone_fast,port_fast from stp_info where devname=?", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        dbrder = cmd.ExecuteReader
        If dbrder.HasRows Then
            dbrder.Read()
            If dbrder(0) = True Then
                uplnktype = "enabled"
            Else
                uplnktype = "disabled"
            End If
            If dbrder(1) = True Then
                bkbnk = "enabled"
            Else
                bkbnk = "disabled"
            End If
            If dbrder(2) = True Then
                portfsttype = "enabled"
            Else
                portfsttype = "disabled"
            End If
        End If
        dbrder.Close()
        tmpstrings = uplnktype & "#" & bkbnk & "#" & portfsttype
        ret = tmpstrings
        Return ret
    End Function

    ''' <summary>
    ''' Prints PVST detail for one VLAN only when the VLAN exists and more than one device has a
    ''' pvst_info row for it. With one device or none, it prints nothing. An unknown VLAN sets
    ''' response instead.
    ''' </summary>
    Private Sub display_pvst_vlaninfo(ByVal vlannum As Integer)
        Dim cmd As OleDbCommand
        Dim dbrder As OleDbDataReader
        Dim numofrows As Integer
        If fnd_vlanexists(vlannum) = True Then
            cmd = New OleDbCommand("select count(devname) from pvst_info where vlan_num=" & vlannum, con)
            dbrder = cmd.ExecuteReader
            If dbrder.HasRows Then
                dbrder.Read()
                numofrows = dbrder(0)
                If numofrows > 1 Then
                    ' proctosel_desport_forpvst1 runs before the display, which reads the temppvst
                    ' desport and rootport flags.
                    proctosel_desport_forpvst1(vlannum)
                    display_spanningtree_pvstinfo(vlannum)
                Else
                    ' This branch closes the reader itself because Exit Sub skips the Close that
                    ' follows.
                    dbrder.Close()
                    Exit Sub
                End If
            End If
            dbrder.Close()
        Else
            response = "This Vlan number doesn't exist in the vlan database"
        End If
    End Sub
    ''' <summary>
    ''' Chooses the detail layout for deviceused in one VLAN. Nothing is printed when no root switch
    ''' name comes back or when spanning tree is not enabled on deviceused for that VLAN.
    ''' </summary>
    Private Sub display_spanningtree_pvstinfo(ByVal vlannum As Integer)
        Dim cmd4 As OleDbCommand
        Dim dbrder3 As OleDbDataReader
        Dim str7 As String
        Dim temp76() As String
        Dim choo As Boolean
        Dim strtmp1, actdesport As String
        Dim tmpstrings1 As String
        str7 = ""
        strtmp1 = ""
        tmpstrings1 = ""
        ReDim temp76(0)
        cmd4 = New OleDbCommand("select sp_endis from pvst_info where devname=? and vlan_num=" & vlannum, con)
        cmd4.Parameters.AddWithValue("?", If(deviceused, ""))
        dbrder3 = cmd4.ExecuteReader()
        If dbrder3.HasRows Then
            dbrder3.Read()
            ' choo stays False when deviceused has no sp_endis row for this VLAN.
            choo = dbrder3(0)
        End If
        dbrder3.Close()
        ' str7 is "#"-separated, with the root switch name first. Fields 1 to 4 are read by the
        ' non-root path as hello time, forward delay, max age and root priority.
        str7 = fetch_pvstinfo_forrootswitch(vlannum)
        Dim m3() As String = Split(str7, "#")
        strtmp1 = m3(0) 'this is the root switch
        If strtmp1 <> "" Then
            tmpstrings1 = find_macaddressof_switch(strtmp1)
            ' Collects the root switch's designated ports from temppvst in every VLAN. temp76
            ' keeps an empty trailing slot and is passed on only when deviceused is itself the
            ' root.
            cmd4 = New OleDbCommand("select ports from temppvst where devname=? and desport=Yes", con)
            cmd4.Parameters.AddWithValue("?", strtmp1)
            dbrder3 = cmd4.ExecuteReader()
            While dbrder3.Read()
                temp76(UBound(temp76)) = dbrder3(0)
                ReDim Preserve temp76(UBound(temp76) + 1)
            End While
            If choo = True Then
                If strtmp1 = deviceused Then
                    display_spanningtree_pvstinfo_fordeviceused(vlannum, str7, temp76, tmpstrings1)
                Else
                    display_spanningtree_pvstinfo_forotherdeviceused(vlannum, str7, tmpstrings1)
                End If
            End If
            dbrder3.Close()
        End If
    End Sub

    ''' <summary>
    ''' Writes the non-root detail block into buffer1 in this order: root ID lines from strpvstinfo,
    ''' bridge ID lines for deviceused, the port table header, the root port row, then the
    ''' designated and other port rows. Cost 19 and aging time 300 are fixed text.
    ''' </summary>
    Private Sub display_spanningtree_pvstinfo_forotherdeviceused(ByVal vlannum As Integer, ByVal strpvstinfo As String, ByVal rtmacaddr As String)
        Dim actmacaddr As String
        Dim t_helotime, m_age, farwdelay As Integer
        Dim printpri As Long
        Dim tmpdevind As Integer
        Dim rtmstrings34, Newstr4() As String, oldstrings34 As String
        Dim tmpstrings34 As String, mroot2 As Long
        tmpdevind = functofnddevid(deviceused)
        Newstr4 = Split(strpvstinfo, "#")
        t_helotime = Newstr4(1)
        farwdelay = Newstr4(2)
        m_age = Newstr4(3)
        mroot2 = Newstr4(4)
        ' ToString("0000") pads the VLAN number to four digits, so 10 prints as "VLAN0010".
        tmpstrings34 = "VLAN" & vlannum.ToString("0000") & vbCrLf & "Spanning tree enabled protocol ieee" & vbCrLf & "Root ID Priority " & mroot2 & vbCrLf & "Address " & rtmacaddr & vbCrLf & "Cost 19" & vbCrLf & "Hello Time " & t_helotime & " sec Max Age " & m_age & " sec Forward Delay " & farwdelay & " sec"
        buffer1 = buffer1 & vbCrLf & tmpstrings34
        actmacaddr = functofndmacadd(deviceused)
        printpri = func_tofindpriority(deviceused, vlannum)

        ' The local timer string is "hello#forward delay#max age", starting at index 0. The root
        ' string starts at index 1 because its first field is the switch name.
        oldstrings34 = functofindtimedelay(deviceused, vlannum)
        Newstr4 = Split(oldstrings34, "#")
        t_helotime = Newstr4(0)
        farwdelay = Newstr4(1)
        m_age = Newstr4(2)

        tmpstrings34 = "Bridge ID Priority " & printpri & vbCrLf & "Address " & actmacaddr & vbCrLf & "Hello Time " & t_helotime & " sec Max Age " & m_age & " sec Forward Delay " & farwdelay & " sec" & vbCrLf & "Aging Time 300"
        buffer1 = buffer1 & vbCrLf & tmpstrings34
        tmpstrings34 = "Interface        Role    Sts   Cost  Prio.Nbr  Type"
        buffer1 = buffer1 & vbCrLf & tmpstrings34

        rtmstrings34 = display_rootportdet(tmpdevind, vlannum)

        buffer1 = buffer1 & vbCrLf & rtmstrings34

        ' display_otherdesportdet writes its rows into buffer1 during this call, so those rows
        ' appear above the designated rows appended here.
        tmpstrings34 = display_desportdet(tmpdevind, vlannum)
        buffer1 = buffer1 & vbCrLf & tmpstrings34


    End Sub
    ''' <summary>
    ''' Builds one row per designated port of deviceused in the VLAN. A port whose neighbour has the
    ''' VLAN in pvst_info prints "Desg FWD", otherwise "Altn BLK". Ports with no temptbl neighbour
    ''' give no row. Rows are joined with line breaks, and the first row has no leading break.
    ''' </summary>
    Private Function display_desportdet(ByVal tmpdevind As Integer, ByVal vlannum As Integer) As String
        Dim sa, strtmp3, nexthop As String
        Dim m2, t12 As Integer
        Dim cmd6 As OleDbCommand
        Dim dbrder4, dbrder6, dbrder5 As OleDbDataReader
        Dim str4, str2 As String, lngportpriority As Long
        str2 = ""

        cmd6 = New OleDbCommand("select ports from temppvst where devname=? and desport=Yes" & " and vlannum=" & vlannum, con)
        cmd6.Parameters.AddWithValue("?", If(deviceused, ""))
        dbrder4 = cmd6.ExecuteReader()
        While dbrder4.Read()
            str4 = dbrder4(0) 'port
            cmd6 = New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", con)
            cmd6.Parameters.AddWithValue("?", If(deviceused, ""))
            cmd6.Parameters.AddWithValue("?", str4)
            dbrder6 = cmd6.ExecuteReader
            If dbrder6.HasRows Then
                dbrder6.Read()
                lngportpriority = dbrder6(0) 'port priority
            Else
                ' Ports without an stp_portinfo row show priority 128.
                lngportpriority = 128
            End If
            dbrder6.Close()
            t12 = CInt(CStr(lngportpriority))
            ' m2 is the digit count used to pad the priority to 10 columns, e.g. 128 gives
            ' Space(7) and 64 gives Space(8).
            m2 = Len(CStr(t12))
            cmd6 = New OleDbCommand("select next_hop_devname from temptbl where int_name=? and ref=" & tmpdevind, con)
            cmd6.Parameters.AddWithValue("?", str4)
            dbrder6 = cmd6.ExecuteReader
            If dbrder6.HasRows Then
                dbrder6.Read()
                nexthop = dbrder6(0)
                cmd6 = New OleDbCommand("select devname from pvst_info where devname=? and vlan_num=" & vlannum, con)
                cmd6.Parameters.AddWithValue("?", nexthop)
                dbrder5 = cmd6.ExecuteReader
                If dbrder5.HasRows Then
                    dbrder5.Read()
                    sa = str4 & Space(2) & "Desg    FWD   19    " & lngportpriority & Space(10 - m2) & "P2p"
                    str2 = If(str2 = "", sa, str2 & vbCrLf & sa)
                Else
                    strtmp3 = str4 & Space(2) & "Altn    BLK   19    " & lngportpriority & Space(10 - m2) & "P2p"
                    str2 = If(str2 = "", strtmp3, str2 & vbCrLf & strtmp3)
                End If
                dbrder5.Close()
            End If
            dbrder6.Close()
        End While
        dbrder4.Close()
        ' display_otherdesportdet contributes only the line break to str2. Its rows have already
        ' gone into buffer1 directly.
        str2 = str2 & vbCrLf & display_otherdesportdet(tmpdevind, vlannum)
        display_desportdet = str2
    End Function
    ''' <summary>
    ''' Walks every interface of deviceused in name order and writes a row to buffer1 for each one
    ''' listed in temppvst for the VLAN. A port whose neighbour has the VLAN prints "NDP BLK",
    ''' otherwise "Altn BLK". Role flags are not filtered, so root and designated ports are listed
    ''' here too.
    ''' </summary>
    Private Function display_otherdesportdet(ByVal tmpdevind As Integer, ByVal vlannum As Integer) As String
        Dim str3, strtmp2, nexthop As String
        Dim m, m_len, tmp_devptr As Integer
        Dim cmd6 As OleDbCommand
        Dim dbrder6, dbrder7, dbrder8 As OleDbDataReader
        Dim lngportpriority As Long, str As String, chosport(0) As String
        str = ""

        cmd6 = New OleDbCommand("select int_name from temptbl where ref=" & tmpdevind & " order by int_name", con)
        dbrder7 = cmd6.ExecuteReader
        While dbrder7.Read()
            ' The same grow-by-one pattern leaves an empty last slot, which the For bound of
            ' UBound - 1 skips.
            chosport(UBound(chosport)) = dbrder7(0)
            ReDim Preserve chosport(UBound(chosport) + 1)
        End While
        dbrder7.Close()

        For tmp_devptr = 0 To UBound(chosport) - 1
            cmd6 = New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", con)
            cmd6.Parameters.AddWithValue("?", If(deviceused, ""))
            cmd6.Parameters.AddWithValue("?", chosport(tmp_devptr))
            dbrder6 = cmd6.ExecuteReader()
            If dbrder6.HasRows Then
                dbrder6.Read()
                lngportpriority = dbrder6(0)
            Else
                lngportpriority = 128
            End If
            dbrder6.Close()
            m = CInt(CStr(lngportpriority))
            m_len = Len(CStr(m))
            ' This checks that the interface belongs to this VLAN in temppvst before any row is
            ' built.
            cmd6 = New OleDbCommand("select ports from temppvst where devname=? and ports=? and vlannum=" & vlannum, con)
            cmd6.Parameters.AddWithValue("?", If(deviceused, ""))
            cmd6.Parameters.AddWithValue("?", chosport(tmp_devptr))
            dbrder6 = cmd6.ExecuteReader
            If dbrder6.HasRows Then
                dbrder6.Read()

                cmd6 = New OleDbCommand("select next_hop_devname from temptbl where int_name=? and ref=" & tmpdevind, con)
                cmd6.Parameters.AddWithValue("?", chosport(tmp_devptr))
                dbrder7 = cmd6.ExecuteReader
                If dbrder7.HasRows Then
                    dbrder7.Read()
                    nexthop = dbrder7(0)
                    cmd6 = New OleDbCommand("select devname from pvst_info where devname=? and vlan_num=" & vlannum, con)
                    cmd6.Parameters.AddWithValue("?", nexthop)
                    dbrder8 = cmd6.ExecuteReader
                    If dbrder8.HasRows Then
                        dbrder8.Read()
                        ' Each row is appended to buffer1 as it is built, not collected into the
                        ' return value.
                        strtmp2 = chosport(tmp_devptr) & Space(2) & "NDP     BLK   19    " & lngportpriority & Space(10 - m_len) & "P2p"
                        str = strtmp2
                        buffer1 = buffer1 & vbCrLf & str
                    Else
                        str3 = chosport(tmp_devptr) & Space(2) & "Altn    BLK   19    " & lngportpriority & Space(10 - m_len) & "P2p"
                        str = str3
                        buffer1 = buffer1 & vbCrLf & str
                    End If
                    dbrder8.Close()
                End If
                dbrder7.Close()
            End If
            dbrder6.Close()
        Next


    End Function
    ''' <summary>
    ''' Builds the root port row for deviceused in the VLAN. A root port whose neighbour has the
    ''' VLAN in pvst_info prints "RP FWD", otherwise "Altn BLK". str holds a single row, so with
    ''' several root ports the last one that has a neighbour is returned, and with none it returns
    ''' "".
    ''' </summary>
    Private Function display_rootportdet(ByVal tmpdevind As Integer, ByVal vlannum As Integer) As String
        Dim str1, strtmp1, nexthop As String
        Dim m, m_len As Integer
        Dim cmd6 As OleDbCommand
        Dim dbrder6, dbrder7, dbrder8 As OleDbDataReader
        Dim lngportpriority As Long, str As String
        str = ""
        cmd6 = New OleDbCommand("select ports from temppvst where devname=? and rootport=Yes" & " and vlannum=" & vlannum, con)
        cmd6.Parameters.AddWithValue("?", If(deviceused, ""))
        dbrder6 = cmd6.ExecuteReader()
        While dbrder6.Read()
            str1 = dbrder6(0)
            cmd6 = New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", con)
            cmd6.Parameters.AddWithValue("?", If(deviceused, ""))
            cmd6.Parameters.AddWithValue("?", str1)
            dbrder7 = cmd6.ExecuteReader()
            If dbrder7.HasRows Then
                dbrder7.Read()
                lngportpriority = dbrder7(0)
            Else
                lngportpriority = 128
            End If
            dbrder7.Close()
            m = CInt(CStr(lngportpriority))
            ' m_len is the digit count of the priority, giving 10-column padding, e.g. 128 gives 7
            ' spaces.
            m_len = Len(CStr(m))

            cmd6 = New OleDbCommand("select next_hop_devname from temptbl where int_name=? and ref=" & tmpdevind, con)
            cmd6.Parameters.AddWithValue("?", str1)
            dbrder7 = cmd6.ExecuteReader
            If dbrder7.HasRows Then
                dbrder7.Read()
                nexthop = dbrder7(0)
                cmd6 = New OleDbCommand("select devname from pvst_info where devname=? and vlan_num=" & vlannum, con)
                cmd6.Parameters.AddWithValue("?", nexthop)
                dbrder8 = cmd6.ExecuteReader
                If dbrder8.HasRows Then
                    dbrder8.Read()
                    strtmp1 = str1 & Space(2) & "RP      FWD   19    " & lngportpriority & Space(10 - m_len) & "P2p"
                    str = strtmp1
                Else
                    strtmp1 = str1 & Space(2) & "Altn    BLK   19    " & lngportpriority & Space(10 - m_len) & "P2p"
                    str = strtmp1
                    'then this port will not be present here
                End If

            End If
        End While
        dbrder6.Close()
        display_rootportdet = str
    End Function


End Module
