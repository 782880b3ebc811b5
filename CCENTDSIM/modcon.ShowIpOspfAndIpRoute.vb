' Produces router command-line style text for OSPF neighbor, OSPF database, OSPF process and IP
' route displays. It reads an OLE DB connection `con` against device and interface tables whose
' names are held in osdevtble, osiptbl and rdevtble. Each display Sub filters on the device named
' in deviceused and writes its finished text to the shared buffer1, replacing what was there.
' disp_routeripospfdatabase builds its body by calling fetch_ospfinterfacedet and then
' fetch_lsatypedet once per area. Age, sequence, checksum, priority, state and dead time are fixed
' literals rather than stored values.
Imports System.Data.OleDb
Partial Module modcon
    ''' <summary>
    ''' Builds the neighbor table by walking each active OSPF interface of the current device to the
    ''' interface row at the other end of its link. That far row supplies the neighbor's router ID
    ''' and address. Its own next_hop_intname points back at the local interface.
    ''' </summary>
    Private Sub disp_routeripospfneighbors()
        Dim intname, devname, int_add As String
        Dim cmdrouter As OleDbCommand
        Dim drrouterdevnext, drrouteripnext As OleDbDataReader
        devname = ""
        intname = ""
        int_add = ""
        Dim forstr = "Neighbor ID       pri    State    Dead Time    Address           Interface"
        ' The join matches device rows to their interface rows through dev_no = ref. The filter
        ' keeps only interfaces whose protocol code is 'o' and whose int_status is true. A Nothing
        ' deviceused is sent as "" and matches no device name.
        cmdrouter = New OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[nw_protocol] = 'o' and [" & osiptbl & "].[int_status] = yes ", con)
        cmdrouter.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        drrouterdevnext = cmdrouter.ExecuteReader
        While drrouterdevnext.Read
            ' Column 2 is the next-hop IP; "UA" or an empty value marks a link with no neighbor,
            ' and such a row does not update devname and intname.
            If drrouterdevnext(2) <> "UA" And drrouterdevnext(2) <> "" Then
                devname = drrouterdevnext(0)
                intname = drrouterdevnext(1)
            End If
            ' Reuses the cmdrouter variable while the outer reader is still open, so the outer
            ' loop continues reading its own result set.
            cmdrouter = New OleDbCommand("SELECT [" & osdevtble & "].[device_id],[" & osiptbl & "].[ip],[" & osiptbl & "].[next_hop_intname] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[int_name] = ? and [" & osiptbl & "].[nw_protocol] = 'o' and [" & osiptbl & "].[int_status] = yes ", con)
            cmdrouter.Parameters.AddWithValue("@dev_name", devname)
            cmdrouter.Parameters.AddWithValue("@int_name", intname)
            drrouteripnext = cmdrouter.ExecuteReader
            If drrouteripnext.HasRows Then
                drrouteripnext.Read()
                ' The neighbor's next_hop_intname names the local interface, which
                ' functocheck_waninterfaces turns into the text shown in the Interface column.
                int_add = drrouteripnext(2)
                int_add = functocheck_waninterfaces(int_add)
                If drrouteripnext(1) <> "UA" And drrouteripnext(1) <> "" Then
                    forstr = forstr & vbCrLf & drrouteripnext(0) & Space(18 - Len(drrouteripnext(0))) & "1      " & "FULL     " & "00:00:36     " & drrouteripnext(1) & Space(18 - Len(drrouteripnext(1))) & int_add & vbCrLf
                End If
            End If
            drrouteripnext.Close()

        End While
        drrouterdevnext.Close()
        buffer1 = forstr
    End Sub
    ''' <summary>
    ''' Builds the OSPF database display, a header with the router ID followed by router-link and
    ''' net-link sections for each distinct area of the device's OSPF interfaces.
    ''' </summary>
    Private Sub disp_routeripospfdatabase()
        Dim foreth, routerl_id As String
        Dim cmdrouter As OleDbCommand
        Dim drrouterdevnext As OleDbDataReader
        Dim interface_num As Integer
        foreth = ""
        ' Unlike the neighbor query, this one ignores int_status, so a device with only shut OSPF
        ' interfaces still gets a router ID.
        cmdrouter = New OleDbCommand("SELECT  [" & osdevtble & "].[device_id] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[nw_protocol] = 'o' ", con)
        cmdrouter.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        drrouterdevnext = cmdrouter.ExecuteReader
        routerl_id = "0.0.0.0"
        If drrouterdevnext.HasRows Then
            drrouterdevnext.Read()
            routerl_id = drrouterdevnext(0)
        End If
        drrouterdevnext.Close()
        If routerl_id <> "0.0.0.0" Then
            foreth = "        OSPF Router with ID (" & routerl_id & ") (process ID 1)"
            cmdrouter = New OleDbCommand("SELECT DISTINCT [" & osiptbl & "].[int_area_num] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[nw_protocol] = 'o' ", con)
            cmdrouter.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            drrouterdevnext = cmdrouter.ExecuteReader
            While drrouterdevnext.Read
                ' Despite the variable name, this holds an area number, which both helpers use to
                ' filter rows.
                interface_num = drrouterdevnext(0)
                foreth = foreth & vbCrLf & fetch_ospfinterfacedet(interface_num, routerl_id)
                foreth = foreth & vbCrLf & fetch_lsatypedet(interface_num, routerl_id)
            End While
            drrouterdevnext.Close()
        End If
        buffer1 = foreth & vbCrLf
    End Sub

    ''' <summary>
    ''' Returns the "Net Link States" section for one area, built only from the device's active OSPF
    ''' interfaces whose names begin with "Ethernet". The first row always shows the local router ID
    ''' with a fixed link count of 5. Each further row describes a neighbor reached through a
    ''' non-Ethernet interface name.
    ''' </summary>
    Private Function fetch_lsatypedet(ByVal area_num As Integer, ByVal device_id As String) As String

        Dim cmdrouter As OleDbCommand
        Dim drrouterdevnext, drrouterdevnext1, drrouterdevnext2 As OleDbDataReader
        Dim whr = "Ethernet%"
        Dim netl_no As Integer
        Dim netfor = ""
        Dim interface_id, dev_name, int_name As String


        ' area_num is concatenated into the SQL as an integer, while device names go through
        ' positional ? parameters. OleDb binds these by order, not by the @ names.
        cmdrouter = New OleDbCommand("SELECT [" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[int_area_num] = " & area_num & " and [" & osiptbl & "].[int_status] = yes and [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[nw_protocol] = 'o' and [" & osiptbl & "].[int_name] like '" & whr & "' ", con)
        cmdrouter.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        drrouterdevnext = cmdrouter.ExecuteReader
        If drrouterdevnext.HasRows Then
            ' The header and the local row are written only when the area has at least one
            ' matching interface, so an area without one contributes an empty string.
            netfor = netfor & vbCrLf & " " & vbCrLf & "                         Net Link States" & " " & "(Area " & area_num & ")" & vbCrLf & " "
            netfor = netfor & vbCrLf & "Link ID               ADV Router            Age   Seq#          Checksum    Link Count"
            netfor = netfor & vbCrLf & device_id & Space(22 - Len(device_id)) & device_id & Space(22 - Len(device_id)) & "128   0x80000007    0XCEFF         5"
        End If
        While drrouterdevnext.Read()
            dev_name = drrouterdevnext(0)
            int_name = drrouterdevnext(1)
            ' InStr returns 0 when "Ethernet" does not occur in the neighbor's interface name, so
            ' only those neighbors are listed.
            If InStr(int_name, "Ethernet") = 0 Then
                cmdrouter = New OleDbCommand("SELECT [" & osdevtble & "].[device_id] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name]= ? and [" & osiptbl & "].[int_name] = ? and [" & osiptbl & "].[int_area_num] = " & area_num & " and [" & osiptbl & "].[int_status] = yes and [" & osiptbl & "].[nw_protocol] = 'o' ", con)
                cmdrouter.Parameters.AddWithValue("@dev_name", dev_name)
                cmdrouter.Parameters.AddWithValue("@int_name", int_name)
                drrouterdevnext1 = cmdrouter.ExecuteReader
                If drrouterdevnext1.HasRows Then
                    drrouterdevnext1.Read()
                    interface_id = drrouterdevnext1(0)
                    ' Closes the lookup reader before the next command is run, so only the outer
                    ' reader stays open while the neighbor's interfaces are counted.
                    drrouterdevnext1.Close()
                    cmdrouter = New OleDbCommand("SELECT [" & osiptbl & "].[int_name] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name]= ? and [" & osiptbl & "].[int_area_num] = " & area_num & " and [" & osiptbl & "].[int_status] = yes and [" & osiptbl & "].[nw_protocol] = 'o' ", con)
                    cmdrouter.Parameters.AddWithValue("@dev_name", dev_name)
                    drrouterdevnext2 = cmdrouter.ExecuteReader
                    netl_no = 0
                    ' Sets the link count from every active OSPF interface the neighbor has in
                    ' this area: 2 for a name containing "Serial", otherwise 1. For example,
                    ' Serial0/0, Serial0/1 and FastEthernet0/0 give 5.
                    While drrouterdevnext2.Read()
                        If InStr(drrouterdevnext2(0), "Serial") <> 0 Then
                            netl_no = netl_no + 2
                        Else
                            netl_no = netl_no + 1
                        End If
                    End While
                    drrouterdevnext2.Close()
                    ' Uses 22-character columns, so the router ID may be at most 22 characters
                    ' before Space fails.
                    netfor = netfor & vbCrLf & interface_id & Space(22 - Len(interface_id)) & interface_id & Space(22 - Len(interface_id)) & "128   0x80000007    0XCEFF         " & netl_no
                End If
            End If
        End While
        drrouterdevnext.Close()
        Return netfor
    End Function


    ''' <summary>
    ''' Returns the "Router Link States" section for one area, using the same lookup and link-count
    ''' rule as fetch_lsatypedet. Here every active OSPF interface of the device in the area is
    ''' included, not just Ethernet-named ones.
    ''' </summary>
    Private Function fetch_ospfinterfacedet(ByVal area_num As Integer, ByVal device_id As String) As String

        Dim cmdrouter1, cmdrouter As OleDbCommand
        Dim drrouterdevnext1, drrouterdevnext, drrouterdevnextint As OleDbDataReader
        Dim totalrouterlsa As Integer
        Dim foreth = ""
        Dim dev_name, int_name, int_id As String
        Dim retstr As String
        int_id = ""
        dev_name = ""
        int_name = ""
        totalrouterlsa = 0

        cmdrouter1 = New OleDbCommand("SELECT [" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[int_area_num] = " & area_num & " and [" & osiptbl & "].[int_status] = yes and [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[nw_protocol] = 'o' ", con)
        cmdrouter1.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        drrouterdevnext1 = cmdrouter1.ExecuteReader
        If drrouterdevnext1.HasRows Then
            foreth = foreth & vbCrLf & " " & vbCrLf & "                         Router Link States" & " " & "(Area " & area_num & ")" & vbCrLf & " "
            foreth = foreth & vbCrLf & "Link ID               ADV Router            Age   Seq#          Checksum    Link Count"
            ' The local router's own row always reports a link count of 5, whatever its interface
            ' count.
            foreth = foreth & vbCrLf & device_id & Space(22 - Len(device_id)) & device_id & Space(22 - Len(device_id)) & "128   0x80000007    0XCEFF         5"
            While drrouterdevnext1.Read()
                dev_name = drrouterdevnext1(0)
                int_name = drrouterdevnext1(1)
                ' A neighbor reached through an interface whose name contains "Ethernet" is left
                ' out of the section.
                If InStr(int_name, "Ethernet") = 0 Then
                    cmdrouter = New OleDbCommand("SELECT [" & osdevtble & "].[device_id] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name]= ? and [" & osiptbl & "].[int_name] = ? and [" & osiptbl & "].[int_area_num] = " & area_num & " and [" & osiptbl & "].[int_status] = yes and [" & osiptbl & "].[nw_protocol] = 'o' ", con)
                    cmdrouter.Parameters.AddWithValue("@dev_name", dev_name)
                    cmdrouter.Parameters.AddWithValue("@int_name", int_name)
                    drrouterdevnext = cmdrouter.ExecuteReader
                    If drrouterdevnext.HasRows Then
                        drrouterdevnext.Read()
                        int_id = drrouterdevnext(0)
                        drrouterdevnext.Close()
                        cmdrouter = New OleDbCommand("SELECT [" & osiptbl & "].[int_name] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name]= ? and [" & osiptbl & "].[int_area_num] = " & area_num & " and [" & osiptbl & "].[int_status] = yes and [" & osiptbl & "].[nw_protocol] = 'o' ", con)
                        cmdrouter.Parameters.AddWithValue("@dev_name", dev_name)
                        drrouterdevnextint = cmdrouter.ExecuteReader
                        ' Reset for each neighbor so each row counts only that neighbor's
                        ' interfaces.
                        totalrouterlsa = 0
                        While drrouterdevnextint.Read()
                            If InStr(drrouterdevnextint(0), "Serial") <> 0 Then
                                totalrouterlsa = totalrouterlsa + 2
                            Else
                                totalrouterlsa = totalrouterlsa + 1
                            End If
                        End While
                        drrouterdevnextint.Close()
                        foreth = foreth & vbCrLf & int_id & Space(22 - Len(int_id)) & int_id & Space(22 - Len(int_id)) & "128   0x80000007    0XCEFF         " & totalrouterlsa
                    Else
                        ' Closes the lookup reader when the neighbor has no matching row, so the
                        ' next loop pass can open a new one.
                        drrouterdevnext.Close()
                    End If
                End If
            End While
        End If
        drrouterdevnext1.Close()
        retstr = foreth
        Return retstr
    End Function

    ''' <summary>
    ''' Builds the OSPF process summary: the router ID, the number of areas, and for each area its
    ''' interface count and type.
    ''' </summary>
    Private Sub disp_routeripospf()
        Dim cmdrouter As OleDbCommand
        Dim drrouterdevnext As OleDbDataReader
        Dim dest_inters() As Integer
        Dim int_type As String
        Dim i, result_int As Integer
        Dim forstr, routerl_id As String
        forstr = ""
        result_int = 0
        int_type = ""
        ' Reads device_id straight from the device table with no join, so a router ID is found
        ' even when no OSPF interface rows exist.
        cmdrouter = New OleDbCommand("SELECT [" & osdevtble & "].[device_id] FROM " & osdevtble & " where [" & osdevtble & "].[dev_name] = ? ", con)
        cmdrouter.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        drrouterdevnext = cmdrouter.ExecuteReader
        routerl_id = "0.0.0.0"
        If drrouterdevnext.HasRows Then
            drrouterdevnext.Read()
            routerl_id = drrouterdevnext(0)
        End If
        drrouterdevnext.Close()
        If routerl_id = "0.0.0.0" Then
            routerl_id = ""
        End If
        ' Area numbers come from rdevtble joined to osiptbl, and an area of -1 is excluded from
        ' the list.
        cmdrouter = New OleDbCommand("SELECT DISTINCT [" & osiptbl & "].[int_area_num] FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
        cmdrouter.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        drrouterdevnext = cmdrouter.ExecuteReader
        ' dest_inters always keeps one unused slot at its end, so UBound equals the number of
        ' areas stored. For example, areas 0 and 1 give slots 0 to 2, UBound 2, and the loop runs
        ' i = 0 to 1.
        ReDim dest_inters(0)
        While drrouterdevnext.Read
            If drrouterdevnext(0) <> -1 Then
                dest_inters(UBound(dest_inters)) = drrouterdevnext(0)
                ReDim Preserve dest_inters(UBound(dest_inters) + 1)
            End If
        End While
        drrouterdevnext.Close()
        forstr = "Routing Process " & Chr(34) & "OSPF 1" & Chr(34) & " with ID " & routerl_id
        forstr = forstr & vbCrLf & "Supports only single TOS(TOS0) routes "
        forstr = forstr & vbCrLf & "...."
        forstr = forstr & vbCrLf & "Number of areas in this router is " & UBound(dest_inters) & ".   0 normal 1 stub 0 nssa"
        For i = 0 To UBound(dest_inters) - 1
            forstr = forstr & vbCrLf & "    Area " & dest_inters(i)
            ' Counts every interface row of the device in the area, without filtering on protocol
            ' or status.
            cmdrouter = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type] FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & osiptbl & "].[int_area_num] = " & dest_inters(i) & " ", con)
            cmdrouter.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            drrouterdevnext = cmdrouter.ExecuteReader
            result_int = 0
            While drrouterdevnext.Read
                ' Only the last row's int_area_type survives the loop, so that row decides the
                ' type shown for the area.
                int_type = drrouterdevnext(2)
                result_int = result_int + 1
            End While
            drrouterdevnext.Close()
            ' Maps N, S and T to their names; any other code is printed as stored, and an area
            ' with no rows reuses the previous area's type.
            If int_type = "N" Then
                int_type = "Normal"
            ElseIf int_type = "S" Then
                int_type = "Stub"
            ElseIf int_type = "T" Then
                int_type = "Totally Stub"
            End If
            forstr = forstr & vbCrLf & "        Number of interfaces in this area is " & result_int
            forstr = forstr & vbCrLf & "        It is a " & int_type & " area"
            forstr = forstr & vbCrLf & "        Area has no authentication"
            forstr = forstr & vbCrLf & "        ......"
        Next i

        ' Adds a leading blank line only when at least one area was listed.
        If UBound(dest_inters) > 0 Then

            forstr = vbCrLf & forstr

        End If
        buffer1 = forstr & vbCrLf
    End Sub

    ''' <summary>
    ''' Builds the routing-table display: the code legend, a gateway-of-last-resort line, then the
    ''' route lines produced by the RIP, EIGRP, OSPF and BGP helpers.
    ''' </summary>
    Private Sub disp_routeriproutedet()
        Dim dg, static_nw, static_ip As String

        Dim maxrecord As Integer
        Dim cmdrouter As OleDbCommand
        Dim drrouterdevnext, drrouterdevnext1 As OleDbDataReader
        Dim totalstr As String
        Dim finalstr As String
        Dim eig, ospf, rip, bgp As String
        eig = ""
        ospf = ""
        maxrecord = 0
        rip = ""
        bgp = ""
        static_ip = ""
        static_nw = ""
        ' Tried first; the static route is used only when this value is one of the unset markers.
        dg = finddefgateway()
        cmdrouter = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        cmdrouter.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        drrouterdevnext = cmdrouter.ExecuteReader
        If drrouterdevnext.HasRows Then
            drrouterdevnext.Read()
            ' maxrecord holds the device's dev_no and stays 0 when the device is not found.
            maxrecord = drrouterdevnext(0)
        End If
        drrouterdevnext.Close()
        ' SELECT * is read by column position, so column 0 is taken as the network and column 2 as
        ' the next-hop address. Only the first static route row of the device is used.
        cmdrouter = New OleDbCommand("SELECT * from staticroutedet where refdev =" & maxrecord, con)
        drrouterdevnext1 = cmdrouter.ExecuteReader
        If drrouterdevnext1.HasRows Then
            drrouterdevnext1.Read()

            static_nw = drrouterdevnext1(0)
            static_ip = drrouterdevnext1(2)
        End If
        drrouterdevnext1.Close()
        ' "UA", "NA", "", "Unassigned" and "unassigned" all count as an unset gateway. The check
        ' is case-sensitive, so other spellings pass through as addresses.
        If dg <> "UA" And dg <> "NA" And dg <> "" And dg <> "Unassigned" And dg <> "unassigned" Then
            finalstr = " Gateway of last resort is " & dg & " to network 0.0.0.0 "
        ElseIf static_nw <> "UA" And static_nw <> "NA" And static_nw <> "" And static_nw <> "Unassigned" And static_nw <> "unassigned" Then
            finalstr = " Gateway of last resort is " & static_ip & " to network " & static_nw
        Else
            finalstr = " Gateway of last resort is not set"
        End If
        ' The legend has a fixed text. finalstr follows it on its own line, and each non-empty
        ' route section is appended after that.
        totalstr = "Codes: C - connected, S - static, I - IGRP, R - RIP, M - mobile, B - BGP_" & vbCrLf & "D - EIGRP, EX - EIGRP external, O - OSPF, IA - OSPF inter area" & vbCrLf & "N1 - OSPF NSSA external type 1, N2 - OSPF NSSA external type 2" & vbCrLf & "E1 - OSPF external type 1, E2 - OSPF external type 2, E - EGP" & vbCrLf & "i - IS-IS, L1 - IS-IS level-1, L2 - IS-IS level-2, ia - IS-IS inter area" & vbCrLf & "* - candidate default, U - per-user static route, o - ODR" & vbCrLf & "P - periodic downloaded static route" & vbCrLf & finalstr
        ' Route sections are appended in the order RIP, EIGRP, OSPF, BGP, and empty ones are skipped.
        rip = findriproute("R")
        If rip <> "" Then
            totalstr = totalstr & vbCrLf & rip
        End If
        eig = findeigrpdet("D")
        If eig <> "" Then
            totalstr = totalstr & vbCrLf & eig
        End If
        ospf = findospfdet("O")
        If ospf <> "" Then
            totalstr = totalstr & vbCrLf & ospf
        End If
        bgp = findbgproute("B")
        If bgp <> "" Then
            totalstr = totalstr & vbCrLf & bgp
        End If
        ' The trailing vbCrLf is added here once for the whole display, not per section.
        buffer1 = totalstr & vbCrLf
    End Sub

End Module
