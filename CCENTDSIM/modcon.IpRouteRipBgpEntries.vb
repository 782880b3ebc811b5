' Builds routing-table text for the simulated device named by deviceused, reading an OLE DB
' database through the shared connection con. findriproute and findbgproute first collect the
' device's own active RIP or BGP networks. They then add the networks learned from each neighbour
' whose next-hop address passes interfaceup_check, keeping all entries in four parallel arrays
' (network, via address, interface name, resolve flag). Next they group the entries by classful
' network through the condfor_class helpers. Finally they append the redistributed routes produced
' by functo_retredistforrip, which formats one R entry for each other router in redist_tbl that
' redistributes EIGRP or OSPF. Every query uses con, so it must already be open before any of
' these functions runs.
Imports System.Data.OleDb

Partial Module modcon

    ''' <summary>
    ''' Returns the RIP route text for deviceused, or an empty string when no entry falls in class
    ''' A, B or C. strtmp is not used here directly; it is only passed on to the class helpers.
    ''' </summary>
    Private Function findriproute(ByVal strtmp As String) As String
        Dim cmd As OleDbCommand
        Dim r1, r2 As OleDbDataReader
        Dim mainstr, class3, ciptemp As String
        Dim j, i As Integer
        Dim t, t2 As String()
        Dim tempstr, intname As String
        Dim nxthopintname, nxthopdev, nxthopip As String
        Dim ipadd, intnames, via_ip As String()
        Dim mymask, resolveflag As String()
        mainstr = ""
        tempstr = ""
        'extracting the rip interfaces that are active
        cmd = New OleDbCommand("SELECT [" + riptbl + "].[int_name],[" + riptbl + "].[ip],[" + riptbl + "].[mask]" + " FROM " + rdevtble + " INNER JOIN " + riptbl + " ON [" + rdevtble + "].[dev_no]=[" + riptbl + "].[ref] where [" + rdevtble + "].[dev_name] = ? and [" + riptbl + "].[nw_protocol] = 'r' and [" + riptbl + "].[int_status] = yes ", con)
        cmd.Parameters.AddWithValue("?", deviceused)
        r1 = cmd.ExecuteReader
        ' The four arrays start with one slot, and each row fills the last slot before growing
        ' them all by one. The arrays therefore stay the same length and always end with one empty
        ' slot, which is why the classifying loop stops at UBound - 1.
        ReDim Preserve ipadd(0)
        ReDim Preserve via_ip(0)
        ReDim Preserve intnames(0)
        ReDim Preserve resolveflag(0)
        While r1.Read
            t = Split(r1.Item(1), ".")
            t2 = Split(r1.Item(2), ".")
            tempstr = CStr(CLng(t(0)) And CLng(t2(0)))
            For j = 1 To 3
                tempstr = tempstr + "." + CStr(CLng(t(j)) And CLng(t2(j)))
            Next
            ipadd(UBound(ipadd)) = tempstr
            ' "NA" marks a directly connected network, which has no via address.
            via_ip(UBound(via_ip)) = "NA"
            intnames(UBound(intnames)) = r1.Item(0)
            resolveflag(UBound(resolveflag)) = "N"
            ReDim Preserve ipadd(UBound(ipadd) + 1)
            ReDim Preserve via_ip(UBound(via_ip) + 1)
            ReDim Preserve intnames(UBound(intnames) + 1)
            ReDim Preserve resolveflag(UBound(resolveflag) + 1)
        End While
        r1.Close()
        'extracting the rip interfaces of the next hop device
        cmd = New OleDbCommand("SELECT [" + riptbl + "].[int_name],[" + riptbl + "].[next_hop_devname],[" + riptbl + "].[next_hop_intname],[" + riptbl + "].[next_hopip] FROM " + rdevtble + " INNER JOIN " + riptbl + " ON [" + rdevtble + "].[dev_no]=[" + riptbl + "].[ref] where [" + rdevtble + "].[dev_name] = ? and [" + riptbl + "].[nw_protocol] = 'r' ", con)
        cmd.Parameters.AddWithValue("?", deviceused)
        ' This query does not filter on int_status, so it lists every RIP interface of the device;
        ' the link check happens per row below.
        r1 = cmd.ExecuteReader
        While r1.Read
            intname = r1.Item(0)
            nxthopdev = r1.Item(1)
            nxthopintname = r1.Item(2)
            nxthopip = r1.Item(3)
            ' A neighbour contributes its networks only if its next-hop address passes
            ' interfaceup_check.
            If interfaceup_check(nxthopip) = True Then
                cmd = New OleDbCommand("SELECT [" + riptbl + "].[int_name],[" + riptbl + "].[ip],[" + riptbl + "].[mask]" + " FROM " + rdevtble + " INNER JOIN " + riptbl + " ON [" + rdevtble + "].[dev_no]=[" + riptbl + "].[ref] where [" + rdevtble + "].[dev_name] = ? and [" + riptbl + "].[nw_protocol] = 'r' and [" + riptbl + "].[next_hop_devname] <> ? and [" + riptbl + "].[int_status] = yes", con)
                ' OLE DB parameters are positional, so the first ? (dev_name) takes nxthopdev and
                ' the second (next_hop_devname <>) takes deviceused. Swapping these two calls
                ' would query the wrong device. The filter drops the neighbour's interfaces that
                ' point back at this device.
                cmd.Parameters.AddWithValue("?", nxthopdev)
                cmd.Parameters.AddWithValue("?", deviceused)
                r2 = cmd.ExecuteReader
                While r2.Read
                    t = Split(r2.Item(1), ".")
                    t2 = Split(r2.Item(2), ".")
                    tempstr = CStr(CLng(t(0)) And CLng(t2(0)))
                    For j = 1 To 3
                        tempstr = tempstr + "." + CStr(CLng(t(j)) And CLng(t2(j)))
                    Next
                    ipadd(UBound(ipadd)) = tempstr
                    via_ip(UBound(via_ip)) = nxthopip
                    intnames(UBound(intnames)) = intname
                    resolveflag(UBound(resolveflag)) = "N"
                    ReDim Preserve ipadd(UBound(ipadd) + 1)
                    ReDim Preserve via_ip(UBound(via_ip) + 1)
                    ReDim Preserve intnames(UBound(intnames) + 1)
                    ReDim Preserve resolveflag(UBound(resolveflag) + 1)
                End While
                r2.Close()
            End If
        End While
        r1.Close()
        ' Only entries still flagged "N" start a class group. Each helper receives all four arrays
        ' plus the class prefix, so any flag it changes stops that entry from starting another
        ' group.
        For i = 0 To UBound(ipadd) - 1
            If resolveflag(i) = "N" Then
                ciptemp = ipadd(i)
                mymask = Split(ipadd(i), ".")
                class3 = mymask(0)
                If class3 > 0 And class3 < 128 Then
                    ' Each group is prefixed with a line break, so a non-empty result starts with
                    ' an empty line.
                    mainstr = mainstr + vbCrLf + condfor_classAipadd(ipadd, resolveflag, intnames, via_ip, class3, strtmp)
                ElseIf class3 > 127 And class3 < 192 Then
                    class3 = mymask(0) + "." + mymask(1)
                    mainstr = mainstr + vbCrLf + condfor_classBipadd(ipadd, resolveflag, intnames, via_ip, class3, strtmp)
                ElseIf class3 > 191 And class3 < 224 Then
                    class3 = mymask(0) + "." + mymask(1) + "." + mymask(2)
                    mainstr = mainstr + vbCrLf + condfor_classCipadd(ipadd, resolveflag, intnames, via_ip, class3, strtmp)
                End If
            End If
        Next
        'mark either class A , B , C ...
        If mainstr <> "" Then
            Dim tempstring2 As String
            ' Redistributed routes are added only when at least one local or learned network was
            ' classified.
            tempstring2 = functo_retredistforrip()
            mainstr = mainstr + vbCrLf + tempstring2
        End If
        findriproute = mainstr
    End Function
    ''' <summary>
    ''' Mirrors findriproute step for step but reads the BGP device and interface tables, filters on
    ''' nw_protocol 'b', and matches int_status against 1 instead of yes.
    ''' </summary>
    Private Function findbgproute(ByVal strtmp As String) As String
        Dim cmd As OleDbCommand
        Dim r1, r2 As OleDbDataReader
        Dim mainstr, class3, ciptemp As String
        Dim i, j As Integer
        Dim t, t2 As String()
        Dim tempstr, intname As String
        Dim nxthopintname, nxthopdev, nxthopip As String
        Dim ipadd, intnames, via_ip As String()
        Dim mymask, resolveflag As String()
        mainstr = ""
        tempstr = ""
        'extracting the bgp interfaces that are active
        cmd = New OleDbCommand("SELECT [" + bgpiptbl + "].[int_name],[" + bgpiptbl + "].[ip_add],[" + bgpiptbl + "].[mask_add]" + " FROM " + bgpdevtbl + " INNER JOIN " + bgpiptbl + " ON [" + bgpdevtbl + "].[dev_no]=[" + bgpiptbl + "].[ref] where [" + bgpdevtbl + "].[dev_name] = ? and [" + bgpiptbl + "].[nw_protocol] = 'b' and [" + bgpiptbl + "].[int_status] = 1 ", con)
        cmd.Parameters.AddWithValue("?", deviceused)
        r1 = cmd.ExecuteReader
        ReDim Preserve ipadd(0)
        ReDim Preserve via_ip(0)
        ReDim Preserve intnames(0)
        ReDim Preserve resolveflag(0)
        While r1.Read
            ' Same AND of address and mask octets as the RIP version, here from the ip_add and
            ' mask_add columns.
            t = Split(r1.Item(1), ".")
            t2 = Split(r1.Item(2), ".")
            tempstr = CStr(CLng(t(0)) And CLng(t2(0)))
            For j = 1 To 3
                tempstr = tempstr + "." + CStr(CLng(t(j)) And CLng(t2(j)))
            Next
            ipadd(UBound(ipadd)) = tempstr
            via_ip(UBound(via_ip)) = "NA"
            intnames(UBound(intnames)) = r1.Item(0)
            resolveflag(UBound(resolveflag)) = "N"
            ReDim Preserve ipadd(UBound(ipadd) + 1)
            ReDim Preserve via_ip(UBound(via_ip) + 1)
            ReDim Preserve intnames(UBound(intnames) + 1)
            ReDim Preserve resolveflag(UBound(resolveflag) + 1)
        End While
        r1.Close()
        cmd = New OleDbCommand("SELECT [" + bgpiptbl + "].[int_name],[" + bgpiptbl + "].[next_hop_devname],[" + bgpiptbl + "].[next_hop_intname],[" + bgpiptbl + "].[next_hopip] FROM " + bgpdevtbl + " INNER JOIN " + bgpiptbl + " ON [" + bgpdevtbl + "].[dev_no]=[" + bgpiptbl + "].[ref] where [" + bgpdevtbl + "].[dev_name] = ? and [" + bgpiptbl + "].[nw_protocol] = 'b' ", con)
        cmd.Parameters.AddWithValue("?", deviceused)
        r1 = cmd.ExecuteReader
        While r1.Read
            intname = r1.Item(0)
            nxthopdev = r1.Item(1)
            nxthopintname = r1.Item(2)
            nxthopip = r1.Item(3)
            'check if interface status is up and running
            If interfaceup_check(nxthopip) = True Then
                cmd = New OleDbCommand("SELECT [" + bgpiptbl + "].[int_name],[" + bgpiptbl + "].[ip_add],[" + bgpiptbl + "].[mask_add]" + " FROM " + bgpdevtbl + " INNER JOIN " + bgpiptbl + " ON [" + bgpdevtbl + "].[dev_no]=[" + bgpiptbl + "].[ref] where [" + bgpdevtbl + "].[dev_name] = ? and [" + bgpiptbl + "].[nw_protocol] = 'b' and [" + bgpiptbl + "].[next_hop_devname] <> ? and [" + bgpiptbl + "].[int_status] = 1  ", con)
                ' The parameter order again follows the ? order: the neighbour's device name
                ' first, then deviceused for the <> filter.
                cmd.Parameters.AddWithValue("?", nxthopdev)
                cmd.Parameters.AddWithValue("?", deviceused)
                r2 = cmd.ExecuteReader
                While r2.Read
                    t = Split(r2.Item(1), ".")
                    t2 = Split(r2.Item(2), ".")
                    tempstr = CStr(CLng(t(0)) And CLng(t2(0)))
                    For j = 1 To 3
                        tempstr = tempstr + "." + CStr(CLng(t(j)) And CLng(t2(j)))
                    Next
                    ipadd(UBound(ipadd)) = tempstr
                    via_ip(UBound(via_ip)) = nxthopip
                    intnames(UBound(intnames)) = intname
                    resolveflag(UBound(resolveflag)) = "N"
                    ReDim Preserve ipadd(UBound(ipadd) + 1)
                    ReDim Preserve via_ip(UBound(via_ip) + 1)
                    ReDim Preserve intnames(UBound(intnames) + 1)
                    ReDim Preserve resolveflag(UBound(resolveflag) + 1)
                End While
                r2.Close()
            End If
        End While
        r1.Close()
        ' Classification and the trailing redistribution text follow the same rules as in
        ' findriproute.
        For i = 0 To UBound(ipadd) - 1
            If resolveflag(i) = "N" Then
                ciptemp = ipadd(i)
                mymask = Split(ipadd(i), ".")
                class3 = mymask(0)
                If class3 > 0 And class3 < 128 Then
                    mainstr = mainstr + vbCrLf + condfor_classAipadd(ipadd, resolveflag, intnames, via_ip, class3, strtmp)
                ElseIf class3 > 127 And class3 < 192 Then
                    class3 = mymask(0) + "." + mymask(1)
                    mainstr = mainstr + vbCrLf + condfor_classBipadd(ipadd, resolveflag, intnames, via_ip, class3, strtmp)
                ElseIf class3 > 191 And class3 < 224 Then
                    class3 = mymask(0) + "." + mymask(1) + "." + mymask(2)
                    mainstr = mainstr + vbCrLf + condfor_classCipadd(ipadd, resolveflag, intnames, via_ip, class3, strtmp)
                End If
            End If
        Next
        'mark either class A , B , C ...
        If mainstr <> "" Then
            Dim tempstring2 As String
            tempstring2 = functo_retredistforrip()
            mainstr = mainstr + vbCrLf + tempstring2
        End If
        findbgproute = mainstr
    End Function

    ''' <summary>
    ''' Builds redistributed-route text from redist_tbl rows that belong to routers other than
    ''' deviceused. Each router gives at most one entry: a "subnetted" header and an R line showing
    ''' the router's neighbour network, the administrative distance/metric pair 170/284160, and the
    ''' router's own address and interface as the via hop.
    ''' </summary>
    Private Function functo_retredistforrip() As String
        Dim cmd As OleDbCommand
        Dim dev_no As Integer
        Dim r As OleDbDataReader
        Dim r1, r2 As OleDbDataReader
        Dim redistripeigrp As Boolean
        Dim redistripospf As Boolean
        Dim onexthopdev, outintname, nextthopipadd As String
        Dim myrouter As Integer
        Dim subnwpr As String
        Dim temp() As String
        Dim firstoct, secondoct As String
        functo_retredistforrip = ""
        outintname = ""
        nextthopipadd = ""


        ' The first column of the device row is taken as its number. If deviceused has no row,
        ' dev_no stays 0 and the next query excludes only ref 0.
        cmd = New OleDbCommand("SELECT * from " + rdevtble + " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("?", deviceused)
        r = cmd.ExecuteReader()
        If r.HasRows = True Then
            r.Read()
            dev_no = r.Item(0)
        End If
        r.Close()

        ' dev_no is concatenated into the SQL as a number rather than passed as a parameter.
        cmd = New OleDbCommand("select * from redist_tbl where nw_protocol='r' and ref<>" + CStr(dev_no), con)
        r = cmd.ExecuteReader()
        While r.Read
            ' Columns are read by position: 1 is the EIGRP redistribution flag, 2 the OSPF flag,
            ' and 10 the router reference used to find that router's interfaces.
            redistripeigrp = r.Item(1)
            redistripospf = r.Item(2)
            myrouter = r.Item(10)
            ' Because of ElseIf, a router with both flags set gets only its EIGRP entry.
            If redistripeigrp = True Then
                cmd = New OleDbCommand("select int_name,ip,mask,next_hop_devname,next_hop_intname,next_hopip,next_hopmask from " + eiiptbl + " where nw_protocol='e' and ip<>'UA' and ref=" + CStr(myrouter) + " and next_hop_devname<>?", con)
                cmd.Parameters.AddWithValue("?", deviceused)
                r1 = cmd.ExecuteReader
                ' Only the first matching interface row is read, so each router adds at most one
                ' subnet; this is why the header always says "1 subnets".
                If r1.HasRows = True Then
                    r1.Read()
                    ' The advertised subnet and its class come from the neighbour's address and
                    ' mask (next_hopip, next_hopmask), not from the router's own interface.
                    subnwpr = subnetanding(r1.Item(5), r1.Item(6))
                    temp = Split(r1.Item(5), ".")
                    firstoct = temp(0)
                    secondoct = temp(1)
                    onexthopdev = r1.Item(3)
                    ' The first interface of that router whose next hop differs from onexthopdev
                    ' supplies the outgoing interface name and the via address.
                    cmd = New OleDbCommand("select int_name,ip from " + eiiptbl + " where ref=" + CStr(myrouter) + " and ip<>'UA' and next_hop_devname<>?", con)
                    cmd.Parameters.AddWithValue("?", onexthopdev)
                    r2 = cmd.ExecuteReader
                    ' Cleared for each router so values from an earlier router are never reused.
                    ' If no other interface matches, the line ends with an empty via address and
                    ' interface.
                    outintname = ""
                    nextthopipadd = ""
                    If r2.HasRows = True Then
                        r2.Read()
                        outintname = r2.Item(0)
                        nextthopipadd = r2.Item(1)
                    End If
                    r2.Close()
                    If firstoct > 0 And firstoct < 128 Then
                        functo_retredistforrip = functo_retredistforrip + Space(6) + firstoct + ".0.0.0 is subnetted, 1 subnets " + vbCrLf + "R       " + subnwpr + " [170/284160] via " + nextthopipadd + " " + outintname
                    ElseIf firstoct > 127 And firstoct < 192 Then
                        functo_retredistforrip = functo_retredistforrip + Space(6) + firstoct + "." + secondoct + ".0.0 is subnetted, 1 subnets " + vbCrLf + "R       " + subnwpr + " [170/284160] via " + nextthopipadd + " " + outintname
                    ElseIf firstoct > 191 And firstoct < 224 Then
                        functo_retredistforrip = functo_retredistforrip + Space(6) + subnwpr + " is subnetted, 1 subnets " + vbCrLf + "R       " + subnwpr + " [170/284160] via " + nextthopipadd + " " + outintname
                    End If
                End If
                r1.Close()
            ElseIf redistripospf = True Then
                ' The OSPF branch repeats the EIGRP steps against the OSPF interface table,
                ' filtering on nw_protocol 'o'.
                cmd = New OleDbCommand("select int_name,ip,mask,next_hop_devname,next_hop_intname,next_hopip,next_hopmask from " + osiptbl + " where nw_protocol='o' and ip<>'UA' and ref=" + CStr(myrouter) + " and next_hop_devname<>?", con)
                cmd.Parameters.AddWithValue("?", deviceused)
                r1 = cmd.ExecuteReader
                If r1.HasRows = True Then
                    r1.Read()
                    subnwpr = subnetanding(r1.Item(5), r1.Item(6))
                    temp = Split(r1.Item(5), ".")
                    firstoct = temp(0)
                    secondoct = temp(1)
                    onexthopdev = r1.Item(3)
                    ' As in the EIGRP branch, the router's first other interface supplies the
                    ' outgoing name and via address.
                    cmd = New OleDbCommand("select int_name,ip from " + osiptbl + " where ref=" + CStr(myrouter) + " and ip<>'UA' and next_hop_devname<>?", con)
                    cmd.Parameters.AddWithValue("?", onexthopdev)
                    r2 = cmd.ExecuteReader
                    outintname = ""
                    nextthopipadd = ""
                    If r2.HasRows = True Then
                        r2.Read()
                        outintname = r2.Item(0)
                        nextthopipadd = r2.Item(1)
                    End If
                    r2.Close()
                    If firstoct > 0 And firstoct < 128 Then
                        functo_retredistforrip = functo_retredistforrip + Space(6) + firstoct + ".0.0.0 is subnetted, 1 subnets " + vbCrLf + "R        " + subnwpr + " [170/284160] via " + nextthopipadd + " " + outintname
                    ElseIf firstoct > 127 And firstoct < 192 Then
                        functo_retredistforrip = functo_retredistforrip + Space(6) + firstoct + "." + secondoct + ".0.0 is subnetted, 1 subnets " + vbCrLf + "R       " + subnwpr + " [170/284160] via " + nextthopipadd + " " + outintname
                    ElseIf firstoct > 191 And firstoct < 224 Then
                        functo_retredistforrip = functo_retredistforrip + Space(6) + subnwpr + " is subnetted, 1 subnets " + vbCrLf + "R       " + subnwpr + " [170/284160] via " + nextthopipadd + " " + outintname
                    End If
                End If
                r1.Close()
            End If
        End While
        ' r is closed only after all rows have been handled. The nested readers r1 and r2 are each
        ' closed within their own branch, before the next router is read.
        r.Close()
    End Function
End Module
