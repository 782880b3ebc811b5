' Builds the text of simulated MPLS show commands (forwarding entries, LDP neighbours, MPLS
' interfaces) from interface rows in the table named by riptbl, keyed by device number in column
' ref. The entry-point routines read the module-level device name deviceused and return or store
' text in buffer1. Next-hop entries are built in two stages: fetch_negipnetworkaddrdet records
' networks in stripaddarr, and the second-hop helpers skip those networks and record printed
' network#IP pairs in deviceinfoarr. Both arrays are read only up to UBound-1, so they must be
' allocated before these routines run. Every per-interface decision for MPLS goes through
' checkmplsenabled.
Imports System.Data.OleDb
Imports System.Math
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Net.NetworkInformation


Partial Module modcon

    ''' <summary>
    ''' Returns one fixed-width line per MPLS/LDP-enabled, addressed interface of strnegdevname,
    ''' skipping the row whose ip equals strnegip. Each line holds two random labels, the
    ''' interface's network, the local interface strdevintname as mapped by
    ''' functocheck_waninterfaces, and strnegip as the next hop. Each network is also appended to
    ''' stripaddarr, so the later second-hop passes do not print it again.
    ''' </summary>
    Private Function fetch_negipnetworkaddrdet(ByVal strnegdevname As String, ByVal strnegip As String, ByVal strdevintname As String) As String
        Dim cmd2 As OleDbCommand
        Dim Dev_id As Integer
        Dim dtr2 As OleDbDataReader
        Dim tmpnegip, tmpmask As String
        Dim int_number1, int_number, tmpnegdevicename As String
        Dim lbl1, lbl2 As Integer
        Dim label1 As String
        label1 = ""
        tmpnegdevicename = ""
        tmpmask = ""
        int_number1 = strdevintname
        int_number1 = functocheck_waninterfaces(int_number1)
        Dev_id = functoret_devnumfrom_routdevtable(strnegdevname)
        ' Columns are read by position from select *: index 2 is the interface name, 3 the address
        ' and 4 the mask. The code depends on the table's column order.
        cmd2 = New OleDbCommand("select * from " & riptbl & " where ref=" & Dev_id & " and ip<>?", con)
        cmd2.Parameters.AddWithValue("@ip", If(strnegip, ""))
        dtr2 = cmd2.ExecuteReader
        Do While dtr2.Read = True
            If checkmplsenabled(CStr(dtr2(2)), Dev_id, strnegdevname) = True Then
                int_number = CStr(dtr2(2))
                tmpnegip = CStr(dtr2(3))
                tmpmask = CStr(dtr2(4))
                tmpnegdevicename = CStr(dtr2(5))
                If tmpnegip <> "UA" Then
                    lbl1 = generatempls_label()
                    lbl2 = generatempls_label()
                    ' The test ignores case. A loopback address is printed as the host address;
                    ' any other address is reduced to its network by ANDing with the mask.
                    If InStr(UCase(int_number), "LOOPBACK") > 0 Then
                        tmpnegip = tmpnegip

                    Else
                        tmpnegip = subnetanding(tmpnegip, tmpmask)

                    End If

                    ' The array is grown the same way throughout the module: write into the last
                    ' slot, then add one empty slot. Valid entries therefore run from 0 to
                    ' UBound-1.
                    stripaddarr(UBound(stripaddarr)) = tmpnegip
                    ReDim Preserve stripaddarr(UBound(stripaddarr) + 1)

                    ' Pads each value to a fixed column: the labels to 11 and 14 characters, the
                    ' network and interface to 22. For example, label 523 is followed by 8 spaces,
                    ' so the next column starts at position 12.
                    label1 = label1 & lbl1 & Space(11 - Len(CStr(lbl1))) & lbl2 & Space(14 - Len(CStr(lbl2))) & tmpnegip & Space(22 - Len(tmpnegip)) & int_number1 _
                                    & Space(22 - Len(int_number1)) & strnegip & vbCrLf

                End If
            End If



        Loop
        dtr2.Close()

        fetch_negipnetworkaddrdet = label1

    End Function
    ''' <summary>
    ''' Does the same as fetchotheripsofthe_nexthopdev1, but the output has no label columns and
    ''' uses strint1 unmapped, giving network, first-hop IP and local interface per line. It also
    ''' does no MPLS check on the second-hop device's interfaces.
    ''' </summary>
    Private Function fetchotheripsofthe_nexthopdev1_1(ByVal strint1, ByVal strdevip1, ByVal strtmpnxthopdev) As String


        Dim mpls_discovery As String
        Dim cmd2 As OleDbCommand
        Dim Dev_id As Integer
        Dim dtr2 As OleDbDataReader
        Dim tmpnegip, tmpmask As String
        Dim int_number As String
        Dim lbl1, lbl2 As Integer

        tmpmask = ""
        mpls_discovery = ""
        Dev_id = functoret_devnumfrom_routdevtable(strtmpnxthopdev)
        cmd2 = New OleDbCommand("select int_name,ip,mask from " & riptbl & " where ref=" & Dev_id & " and ip<>'UA'", con)
        dtr2 = cmd2.ExecuteReader
        Do While dtr2.Read = True
            int_number = CStr(dtr2(0))
            tmpnegip = CStr(dtr2(1))
            tmpmask = CStr(dtr2(2))

            If InStr(UCase(int_number), "LOOPBACK") > 0 Then
                tmpnegip = tmpnegip
            Else
                tmpnegip = subnetanding(tmpnegip, tmpmask)
            End If


            ' Only networks found by fetch_negipnetworkaddrdet are filtered here. This routine
            ' never adds to stripaddarr.
            If checknegipexistalready(tmpnegip) = False Then
                lbl1 = generatempls_label()
                lbl2 = generatempls_label()

                ' Suppresses a repeat of the same network reached through the same first-hop IP.
                ' The pair is recorded below even when already present, so deviceinfoarr can hold
                ' duplicates without changing the result.
                If checkipaddfinalrepeat(deviceinfoarr, tmpnegip, CStr(strdevip1)) = False Then
                    mpls_discovery = mpls_discovery & tmpnegip & Space(22 - Len(tmpnegip)) & strdevip1 & Space(22 - Len(strdevip1)) & strint1 & vbCrLf
                End If

                deviceinfoarr(UBound(deviceinfoarr)) = tmpnegip & "#" & strdevip1
                ReDim Preserve deviceinfoarr(UBound(deviceinfoarr) + 1)


            End If
        Loop
        dtr2.Close()

        fetchotheripsofthe_nexthopdev1_1 = mpls_discovery

    End Function
    ''' <summary>
    ''' Walks two hops out from deviceused. It first buffers each local neighbour row as
    ''' "interface#device#ip" and closes that reader. Then, for each neighbour, it lists that
    ''' neighbour's own next-hop devices other than deviceused and appends
    ''' fetchotheripsofthe_nexthopdev1_1's lines for each one, credited to the local interface and
    ''' first-hop IP.
    ''' </summary>
    Private Function fetchotheripsofthe_nexthopdev1_forcef() As String


        Dim reslt, tmpnxthopdev, tmpdevip As String
        Dim cmd2 As OleDbCommand
        Dim Dev_id As Integer
        Dim dtr2 As OleDbDataReader
        Dim str1, str2 As String
        Dim intdevice_id As Integer
        Dim allnxtdev(), allnxtdev_det() As String
        reslt = ""
        ReDim allnxtdev(0)
        Dev_id = functoret_devnumfrom_routdevtable(deviceused)
        cmd2 = New OleDbCommand("select int_name,next_hop_devname,next_hopip from " & riptbl & " where ref=" & Dev_id & " and next_hop_devname<>'UA'", con)
        dtr2 = cmd2.ExecuteReader
        Do While dtr2.Read = True
            ' Fields are joined with "#" and split apart again below. A value containing "#" would
            ' shift the fields.
            reslt = dtr2(0) & "#" & dtr2(1) & "#" & dtr2(2)
            allnxtdev(UBound(allnxtdev)) = reslt
            ReDim Preserve allnxtdev(UBound(allnxtdev) + 1)
        Loop
        dtr2.Close()

        reslt = ""

        ' Stops before the trailing empty slot. With no neighbours the loop does not run and the
        ' result is empty.
        For i = 0 To UBound(allnxtdev) - 1
            allnxtdev_det = Split(allnxtdev(i), "#")
            str1 = allnxtdev_det(0)
            tmpnxthopdev = allnxtdev_det(1)
            tmpdevip = allnxtdev_det(2)
            intdevice_id = functoret_devnumfrom_routdevtable(tmpnxthopdev)
            ' Excluding deviceused by name keeps the walk from turning back to the starting
            ' device.
            cmd2 = New OleDbCommand("select next_hop_devname from " & riptbl & " where ref=" & intdevice_id & " and next_hop_devname<>'UA'" _
          & "  and next_hop_devname<>?", con)
            cmd2.Parameters.AddWithValue("@devname", If(deviceused, ""))
            dtr2 = cmd2.ExecuteReader
            Do While dtr2.Read = True

                str2 = dtr2(0)

                reslt = reslt & fetchotheripsofthe_nexthopdev1_1(str1, tmpdevip, str2)

            Loop
            dtr2.Close()
        Next


        Return (reslt)


    End Function
    ''' <summary>
    ''' Uses the same two-hop walk as fetchotheripsofthe_nexthopdev1_forcef, but each second-hop
    ''' device goes through fetchotheripsofthe_nexthopdev1, whose lines carry the two label columns
    ''' and the mapped interface name.
    ''' </summary>
    Private Function fetchotheripsofthe_nexthopdev() As String


        Dim reslt, tmpnxthopdev, tmpdevip As String
        Dim cmd2 As OleDbCommand
        Dim Dev_id As Integer
        Dim dtr2 As OleDbDataReader
        Dim str1, str2 As String
        Dim intdevice_id As Integer
        Dim allnxtdev(), allnxtdev_det() As String
        reslt = ""
        ReDim allnxtdev(0)
        Dev_id = functoret_devnumfrom_routdevtable(deviceused)

        cmd2 = New OleDbCommand("select int_name,next_hop_devname,next_hopip from " & riptbl & " where ref=" & Dev_id & " and next_hop_devname<>'UA'", con)

        dtr2 = cmd2.ExecuteReader
        Do While dtr2.Read = True
            reslt = dtr2(0) & "#" & dtr2(1) & "#" & dtr2(2)
            allnxtdev(UBound(allnxtdev)) = reslt
            ReDim Preserve allnxtdev(UBound(allnxtdev) + 1)
        Loop
        dtr2.Close()

        reslt = ""

        For i = 0 To UBound(allnxtdev) - 1
            allnxtdev_det = Split(allnxtdev(i), "#")
            str1 = allnxtdev_det(0)
            tmpnxthopdev = allnxtdev_det(1)
            tmpdevip = allnxtdev_det(2)

            intdevice_id = functoret_devnumfrom_routdevtable(tmpnxthopdev)
            cmd2 = New OleDbCommand("select next_hop_devname from " & riptbl & " where ref=" & intdevice_id & " and next_hop_devname<>'UA'" _
          & "  and next_hop_devname<>?", con)
            cmd2.Parameters.AddWithValue("@devname", If(deviceused, ""))
            dtr2 = cmd2.ExecuteReader
            Do While dtr2.Read = True
                str2 = dtr2(0)

                reslt = reslt & fetchotheripsofthe_nexthopdev1(str1, tmpdevip, str2)

            Loop
            dtr2.Close()

        Next


        Return (reslt)


    End Function
    ''' <summary>
    ''' Linear search with exact string matching over the filled part of stripaddarr.
    ''' </summary>
    Private Function checknegipexistalready(ByVal strtmpip As String) As Boolean
        Dim res As Boolean

        res = False
        For i = 0 To UBound(stripaddarr) - 1
            If stripaddarr(i) = strtmpip Then
                res = True
                Exit For
            End If
        Next

        Return (res)
    End Function


    ''' <summary>
    ''' Lists the addressed interfaces of strtmpnxthopdev as networks, using the same loopback and
    ''' mask rule as fetch_negipnetworkaddrdet. Networks already in stripaddarr are skipped, and
    ''' each (network, strdevip1) pair is emitted once, via deviceinfoarr. Lines are laid out like
    ''' the first-stage lines, with strdevip1 as the next hop.
    ''' </summary>
    Private Function fetchotheripsofthe_nexthopdev1(ByVal strint1, ByVal strdevip1, ByVal strtmpnxthopdev) As String


        Dim mpls_discovery, int_number_1 As String
        Dim cmd2 As OleDbCommand
        Dim Dev_id As Integer
        Dim dtr2 As OleDbDataReader
        Dim tmpnegip, tmpmask As String
        Dim int_number As String
        Dim lbl1, lbl2 As Integer

        tmpmask = ""
        mpls_discovery = ""
        int_number_1 = strint1
        int_number_1 = functocheck_waninterfaces(int_number_1)
        Dev_id = functoret_devnumfrom_routdevtable(strtmpnxthopdev)
        cmd2 = New OleDbCommand("select int_name,ip,mask from " & riptbl & " where ref=" & Dev_id & " and ip<>'UA'", con)
        dtr2 = cmd2.ExecuteReader
        Do While dtr2.Read = True
            int_number = CStr(dtr2(0))
            tmpnegip = CStr(dtr2(1))
            tmpmask = CStr(dtr2(2))

            If InStr(UCase(int_number), "LOOPBACK") > 0 Then
                tmpnegip = tmpnegip
            Else
                tmpnegip = subnetanding(tmpnegip, tmpmask)
            End If


            If checknegipexistalready(tmpnegip) = False Then
                lbl1 = generatempls_label()
                lbl2 = generatempls_label()

                If checkipaddfinalrepeat(deviceinfoarr, tmpnegip, CStr(strdevip1)) = False Then
                    mpls_discovery = mpls_discovery & lbl1 & Space(11 - Len(CStr(lbl1))) & lbl2 & Space(14 - Len(CStr(lbl2))) & tmpnegip & Space(22 - Len(tmpnegip)) & int_number_1 _
            & Space(22 - Len(int_number_1)) & strdevip1 & vbCrLf
                End If

                deviceinfoarr(UBound(deviceinfoarr)) = tmpnegip & "#" & strdevip1
                ReDim Preserve deviceinfoarr(UBound(deviceinfoarr) + 1)


            End If
        Loop
        dtr2.Close()

        fetchotheripsofthe_nexthopdev1 = mpls_discovery

    End Function
    ''' <summary>
    ''' Each entry has the form "network#ip". A match needs both parts equal to stripadd and
    ''' strdevip1 as exact strings.
    ''' </summary>
    Private Function checkipaddfinalrepeat(ByVal strfinalresarr() As String, ByVal stripadd As String, ByVal strdevip1 As String) As Boolean
        Dim strdevandip() As String
        Dim res_boolean As Boolean
        Dim strfirstip, strseconip As String
        res_boolean = False
        For i = 0 To UBound(strfinalresarr) - 1
            strdevandip = Split(strfinalresarr(i), "#")
            strfirstip = strdevandip(0)
            strseconip = strdevandip(1)
            If strfirstip = stripadd And strdevip1 = strseconip Then
                res_boolean = True
                Exit For
            End If
        Next

        Return res_boolean

    End Function
    ''' <summary>
    ''' Rnd returns a value in [0, 1), so Int(1000*Rnd + 16) lies between 16 and 1015. For example,
    ''' Rnd = 0.5 gives 516. Randomize reseeds from the system timer on every call.
    ''' </summary>
    Private Function generatempls_label() As Integer
        Dim i As Integer
        Randomize()
        i = Int((1000 * Rnd()) + 16)

        generatempls_label = i
    End Function
    ''' <summary>
    ''' Fills buffer1 with one LDP neighbour block per link where both ends pass checkmplsenabled:
    ''' the local interface on deviceused and the neighbour's interface on its own device. Blocks
    ''' are separated by blank lines.
    ''' </summary>
    Private Sub mpls_ldpneighbordet()
        Dim cmd_1 As OleDbCommand
        Dim Dev_id, Dev_id_2 As Integer
        Dim dtr_1 As OleDbDataReader
        Dim tmpldpidentstr As String
        Dim strtemp1 As String
        tmpldpidentstr = ""
        strtemp1 = ""
        Dev_id = functoret_devnumfrom_routdevtable(deviceused)
        cmd_1 = New OleDbCommand("select max(ip) from " & riptbl & " where ip<>'UA' and ref=" & Dev_id & " and int_name not like 'loopback%'", con)
        dtr_1 = cmd_1.ExecuteReader
        If dtr_1.HasRows Then
            dtr_1.Read()
            ' max() over no rows still returns one row holding NULL. That case gives an empty
            ' ident rather than an error.
            tmpldpidentstr = CStr(IIf(IsDBNull(dtr_1(0)), "", dtr_1(0)))
        End If
        dtr_1.Close()


        cmd_1 = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from " & riptbl & " where ref=" & Dev_id & " and next_hop_devname<>'UA'", con)
        dtr_1 = cmd_1.ExecuteReader
        Do While dtr_1.Read = True

            If checkmplsenabled(CStr(dtr_1(0)), Dev_id, deviceused) = True Then
                Dev_id_2 = functoret_devnumfrom_routdevtable(CStr(dtr_1(1)))
                If checkmplsenabled(CStr(dtr_1(2)), Dev_id_2, CStr(dtr_1(1))) = True Then


                    strtemp1 = strtemp1 & vbCrLf & vbCrLf & fetch_ldpneighbordet(tmpldpidentstr, CStr(dtr_1(0)), CStr(dtr_1(1)))

                End If
            End If

        Loop
        dtr_1.Close()

        buffer1 = strtemp1 & vbCrLf
    End Sub
    ''' <summary>
    ''' Returns True only when the named device has CEF enabled, by check_ipcefenabled. A loopback
    ''' then always qualifies. Any other interface qualifies only if its first MPLS_prot_det row has
    ''' the flag in column 2 set and the protocol in column 3 exactly "ldp" (case-sensitive). A
    ''' missing row gives False.
    ''' </summary>
    Private Function checkmplsenabled(ByVal devintname As String, ByVal dev_id As Integer, ByVal strtmpdevname As String) As Boolean
        Dim retval As Boolean
        Dim dtr_1 As OleDbDataReader
        Dim cmd_1 As OleDbCommand
        Dim strprotlist As String
        strprotlist = ""
        If check_ipcefenabled(strtmpdevname) = True Then

            If InStr(UCase(devintname), "LOOPBACK") > 0 Then
                retval = True
            Else
                cmd_1 = New OleDbCommand("select * from MPLS_prot_det where dev_num=" & dev_id & " and interface_name=?", con)
                cmd_1.Parameters.AddWithValue("@intname", If(devintname, ""))
                dtr_1 = cmd_1.ExecuteReader
                If dtr_1.HasRows Then
                    dtr_1.Read()
                    retval = CBool(dtr_1(2))
                    strprotlist = CStr(IIf(IsDBNull(dtr_1(3)), "", dtr_1(3)))

                    If retval = True And strprotlist = "ldp" Then
                        retval = True
                    Else
                        retval = False
                    End If

                Else
                    retval = False
                End If

                dtr_1.Close()
            End If
        Else
            retval = False
        End If
        checkmplsenabled = retval

    End Function
    ''' <summary>
    ''' Formats one neighbour block. The peer ident is the neighbour's first loopback address. If
    ''' there is none, or it is "UA", the neighbour's address on the link facing deviceused is used
    ''' instead. Ports, message counts, state and up time are fixed text.
    ''' </summary>
    Private Function fetch_ldpneighbordet(ByVal strldpident As String, ByVal strldpintname As String, ByVal ldpnegname As String) As String
        Dim bufferstr As String
        Dim cmd_1 As OleDbCommand
        Dim Dev_id As Integer
        Dim dtr_1 As OleDbDataReader
        Dim tmpldpidentstr As String
        Dim strdevname, stripaddrstrtemp As String
        Dim strinttmp As String
        Dim ldpnegadrstr As String
        Dim ipconfarr() As String
        tmpldpidentstr = ""
        strinttmp = strldpintname
        strinttmp = functocheck_waninterfaces(strinttmp)

        Dev_id = functoret_devnumfrom_routdevtable(ldpnegname)
        cmd_1 = New OleDbCommand("select ip from " & riptbl & " where int_name like 'loopback%' and ref=" & Dev_id, con)
        dtr_1 = cmd_1.ExecuteReader
        If dtr_1.HasRows Then
            dtr_1.Read()
            tmpldpidentstr = CStr(dtr_1(0))
        End If
        dtr_1.Close()

        ldpnegadrstr = functoret_alladdressofneg(Dev_id)

        If tmpldpidentstr <> "" And tmpldpidentstr <> "UA" Then
            bufferstr = "Peer LDP Ident: " & tmpldpidentstr & ":0;" & "  Local LDP Ident " & strldpident & ":0" & vbCrLf

            bufferstr = bufferstr & "TCP connection: " & tmpldpidentstr & ".646" & " - " & strldpident & ".17752" & vbCrLf & "State: Oper; Msgs sent/rcvd: 15/15; Downstream" & vbCrLf _
            & "Up time: 00:05:24" & vbCrLf & "LDP discovery sources:"

            ' The helper returns "ip#interface", so element 0 is the neighbour's link address.
            stripaddrstrtemp = functo_retldpneighboripaddr(Dev_id)
            ipconfarr = Split(stripaddrstrtemp, "#")
            stripaddrstrtemp = ipconfarr(0)
            strdevname = ipconfarr(1)


            bufferstr = bufferstr & vbCrLf & strinttmp & ", Src IP addr: " & stripaddrstrtemp & vbCrLf & "Addresses bound to peer LDP Ident:" & vbCrLf & ldpnegadrstr

        Else
            stripaddrstrtemp = functo_retldpneighboripaddr(Dev_id)
            ipconfarr = Split(stripaddrstrtemp, "#")
            stripaddrstrtemp = ipconfarr(0)
            strdevname = ipconfarr(1)
            bufferstr = "Peer LDP Ident: " & stripaddrstrtemp & ":0;" & "  Local LDP Ident " & strldpident & ":0" & vbCrLf
            bufferstr = bufferstr & "TCP connection: " & stripaddrstrtemp & ".646" & " - " & strldpident & ".17752" & vbCrLf & "State: Oper; Msgs sent/rcvd: 15/15; Downstream" & vbCrLf _
            & "Up time: 00:05:24" & vbCrLf & "LDP discovery sources:" & vbCrLf & strinttmp & ", Src IP addr: " & stripaddrstrtemp _
            & vbCrLf & "Addresses bound to peer LDP Ident:" & vbCrLf & ldpnegadrstr

        End If

        fetch_ldpneighbordet = bufferstr

    End Function
    Private Function functoret_alladdressofneg(ByVal dev_id As Integer) As String
        Dim strtemp1 As String
        Dim arrneg() As String
        Dim i As Integer
        Dim cmd_1 As OleDbCommand
        Dim dtr_1 As OleDbDataReader
        ReDim arrneg(0)
        cmd_1 = New OleDbCommand("select ip from " & riptbl & " where ref=" & dev_id, con)
        dtr_1 = cmd_1.ExecuteReader
        Do While dtr_1.Read = True
            strtemp1 = CStr(dtr_1(0))

            If strtemp1 <> "UA" Then
                arrneg(UBound(arrneg)) = strtemp1
                ReDim Preserve arrneg(UBound(arrneg) + 1)
            End If

        Loop
        dtr_1.Close()

        strtemp1 = ""
        If UBound(arrneg) > 0 Then
            For i = 0 To UBound(arrneg) - 1

                strtemp1 = strtemp1 & arrneg(i) & " "
            Next
        End If
        Return (strtemp1)

    End Function
    ''' <summary>
    ''' Finds the first row of dev_id whose next hop is deviceused, meaning the neighbour's
    ''' interface on the shared link. It returns that row's ip and int_name as "ip#int_name".
    ''' </summary>
    Private Function functo_retldpneighboripaddr(ByVal dev_id As Integer) As String
        Dim strretval As String
        Dim cmd_1 As OleDbCommand
        Dim dtr_1 As OleDbDataReader

        cmd_1 = New OleDbCommand("select int_name,ip,next_hop_intname from " & riptbl & " where next_hop_devname=? and ref=" & dev_id, con)
        cmd_1.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dtr_1 = cmd_1.ExecuteReader
        If dtr_1.HasRows Then
            dtr_1.Read()
            strretval = dtr_1(1) & "#" & dtr_1(0)
        End If
        dtr_1.Close()

        Return (strretval)
    End Function
    ''' <summary>
    ''' Fills buffer1 with an MPLS interface table for deviceused. The device number is read
    ''' straight from the table named by rdevtble, and stays 0 if the name is not found. Enabled
    ''' rows with an empty protocol print "Yes", and those with "ldp" print "Yes (ldp)". Other rows
    ''' are omitted, and a device with no rows gets a message instead of the table.
    ''' </summary>
    Private Sub mpls_interface_det()
        Dim cmd_1 As OleDbCommand
        Dim Dev_id As Integer
        Dim dtr_1 As OleDbDataReader

        Dim strintval, strcheckmpls As String
        Dim bolmplsprot As Boolean

        ' Table and column names are bracketed, so the value in rdevtble is used as an identifier.
        cmd_1 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        cmd_1.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dtr_1 = cmd_1.ExecuteReader
        If dtr_1.HasRows Then
            dtr_1.Read()
            Dev_id = dtr_1(0)
        End If
        dtr_1.Close()

        cmd_1 = New OleDbCommand("select * from MPLS_prot_det where dev_num=" & Dev_id, con)
        dtr_1 = cmd_1.ExecuteReader
        If dtr_1.HasRows Then
            buffer1 = "Interface             IP          Tunnel  Operational"

            Do While dtr_1.Read = True
                ' Column 1 is the interface name, 2 the MPLS flag and 3 the protocol, which may be
                ' NULL and is then treated as empty.
                strintval = CStr(dtr_1(1))
                strintval = functocheck_waninterfaces(strintval)
                bolmplsprot = CBool(dtr_1(2))
                strcheckmpls = CStr(IIf(IsDBNull(dtr_1(3)), "", dtr_1(3)))
                If bolmplsprot = True And strcheckmpls = "" Then
                    buffer1 = buffer1 & vbCrLf & strintval & Space(22 - Len(strintval)) & "Yes         No        Yes"

                ElseIf bolmplsprot = True And strcheckmpls = "ldp" Then
                    buffer1 = buffer1 & vbCrLf & strintval & Space(22 - Len(strintval)) & "Yes (ldp)   No        Yes"
                End If
            Loop

        Else
            buffer1 = "MPLS is not configured on the interface or MPLS protocol LDP is not configured"
        End If
        dtr_1.Close()

    End Sub

End Module
