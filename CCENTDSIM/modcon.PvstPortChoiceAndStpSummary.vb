' Renders show-command text for one device into the shared buffer1 and fills the PVST working
' table, querying the database over the shared connection con with the globals deviceused and
' interface_type as filters. The frame-relay check writes an interface configuration block for
' each subinterface mapped to the current interface. proctosel_desport_forpvst clears temppvst and
' condfor_pvst1 inserts root-switch, root-port and designated-port rows into it.
' display_stp_summary1 later reads per-VLAN roots back from temppvst, while display_stp_summary
' reads only tempstp. display_stp_summary1 hands the mode, the root-VLAN list and a VLAN number to
' display_stpsummary, which joins the header with text from other helpers.
Imports System.Data.OleDb
Partial Module modcon
    ''' <summary>
    ''' Returns True and replaces buffer1 with a frame-relay configuration listing when the current
    ''' interface has subinterface map rows. Otherwise it returns False and leaves buffer1
    ''' untouched.
    ''' </summary>
    Private Function condtocheck_encapsulation_isframe_relay(ByVal showquery As String) As Boolean
        Dim net1 As String
        Dim shutt As Boolean
        Dim query2 As String
        Dim subint_sw As Boolean
        Dim net_data As OleDbDataAdapter
        Dim dlci As String
        Dim net_mask As String
        Dim mycomm As OleDbCommand
        Dim myReader As OleDbDataReader
        Dim c_findintf_encapsulation As OleDbDataReader
        Dim int_name As String
        Dim dt3 As New DataTable
        Dim X As Integer
        Dim inf_type As String
        Dim ip1 As String
        Dim mmask As String
        Dim net_shut As String
        Dim net_desc As String
        Dim framerelaysubint As String
        Dim drws As DataRow
        condtocheck_encapsulation_isframe_relay = False
        ' Joins the device table to its interface table on dev_no and then to the subinterface map
        ' on int_index. The two positional placeholders are bound in order: device name first,
        ' interface name second.
        net_data = New OleDbDataAdapter("SELECT " & frmaptble & ".subint_num, " & frmaptble & ".subint_ip, " & frmaptble & ".subint_mask," & frmaptble & ".dlci_num," & frmaptble & ".shutdown," & frmaptble & ".description FROM (" & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref) INNER JOIN " & frmaptble & " ON " & friptble & ".int_index = " & frmaptble & ".ref where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name =  ? ", con)
        ' If() swaps a Nothing global for an empty string, so a parameter value is always present;
        ' an empty name matches no row.
        net_data.SelectCommand.Parameters.AddWithValue("?", If(deviceused, ""))
        net_data.SelectCommand.Parameters.AddWithValue("?", If(interface_type, ""))
        ' Each filled row describes one subinterface, with columns in the SELECT order: number,
        ' IP, mask, DLCI, shutdown flag, description.
        net_data.Fill(dt3)
        If dt3.Rows.Count > 0 Then
            subint_sw = True
            ' Reads the parent interface row. Ordinal 4 of the joined row is taken as its IP
            ' address.
            mycomm = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_name=?", con)
            mycomm.Parameters.AddWithValue("?", If(deviceused, ""))
            mycomm.Parameters.AddWithValue("?", If(interface_type, ""))
            myReader = mycomm.ExecuteReader()
            myReader.Read()
            ip1 = myReader(4)
            myReader.Close()
            ' Assignment rather than append, so earlier buffer1 text is discarded and the listing
            ' starts with the physical interface block.
            buffer1 = "interface " & interface_type & vbCrLf & "ip address " & ip1 & vbCrLf & "encapsulation frame-relay" & vbCrLf & "no shut" & vbCrLf & "!"
            For Each drws In dt3.Rows
                X = drws(0)
                net1 = drws(1)
                net_mask = drws(2)
                dlci = drws(3)
                shutt = drws(4)
                net_desc = drws(5)
                ' A number of -1 gives "Sub Interface NA". Otherwise the name is built from the
                ' number, e.g. interface Serial0 with number 2 becomes "Serial0.2 Point-to-Point".
                If X = -1 Then
                    int_name = interface_type & " Sub Interface NA"
                Else
                    int_name = interface_type & "." & X & " Point-to-Point"
                End If
                ' "UA" is the table's marker for an unset value and is printed as "Unassigned".
                ' The mask and description get the same mapping below.
                If net1 = "UA" Then
                    net1 = "Unassigned"
                Else
                    net1 = net1
                End If
                If net_mask = "UA" Then
                    net_mask = "Unassigned"
                Else
                    net_mask = net_mask
                End If
                ' A DLCI stored as "0" counts as not set.
                If dlci = "0" Then
                    dlci = "Unassigned"
                Else
                    dlci = dlci
                End If
                ' A False flag prints "shutdown" and a True flag prints "no shut".
                If shutt = False Then
                    net_shut = "shutdown"
                Else
                    net_shut = "no shut"
                End If
                If net_desc = "UA" Then
                    net_desc = "Unassigned"
                Else
                    net_desc = net_desc
                End If
                ' Each subinterface adds a block of five lines ending with a "!" separator.
                buffer1 = buffer1 & vbCrLf & "interface " & int_name
                buffer1 = buffer1 & vbCrLf & "description " & net_desc
                buffer1 = buffer1 & vbCrLf & "ip address " & net1 & " mask address " & net_mask
                buffer1 = buffer1 & vbCrLf & "frame-relay interface-dlci " & dlci
                buffer1 = buffer1 & vbCrLf & net_shut & vbCrLf & "!"
            Next
            buffer1 = buffer1 & vbCrLf
            ' True tells the caller buffer1 now holds the frame-relay listing.
            condtocheck_encapsulation_isframe_relay = True
        Else
            ' With no map rows, only the interface's short encapsulation name is consulted.
            mycomm = New OleDbCommand("SELECT int_det.encap_short FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", con)
            mycomm.Parameters.AddWithValue("?", If(deviceused, ""))
            mycomm.Parameters.AddWithValue("?", If(interface_type, ""))
            c_findintf_encapsulation = mycomm.ExecuteReader
            If c_findintf_encapsulation.HasRows Then
                c_findintf_encapsulation.Read()
                framerelaysubint = c_findintf_encapsulation(0)
                c_findintf_encapsulation.Close()
                ' Only the exact value "framerelay" extends showquery. The return value stays
                ' False either way.
                If framerelaysubint = "framerelay" Then
                    showquery = showquery & " framerelay"
                End If
            End If
            condtocheck_encapsulation_isframe_relay = False
            ' Covers the path where HasRows was false and the reader was not closed inside the If.
            c_findintf_encapsulation.Close()
        End If
        net_data.Dispose()
    End Function

    ''' <summary>
    ''' Resets temppvst, then walks the device's non-zero VLANs in ascending order and resolves each
    ''' VLAN's root switch name and device id.
    ''' </summary>
    Private Sub proctosel_desport_forpvst()
        Dim rootdev As String
        Dim returnvlanrootswitch As String
        Dim STRNG() As String
        Dim rootdev_ind As Integer
        rootdev = ""
        Dim cmd As OleDbCommand
        rootdev = ""
        ' Emptying temppvst first stops rows from an earlier run from mixing with the rows
        ' inserted for this one.
        cmd = New OleDbCommand("delete * from temppvst", con)
        cmd.ExecuteNonQuery()
        ' Runs before the VLAN loop, so root lookups see the connection set it leaves behind.
        remove_redundant_connection()
        cmd = New OleDbCommand("select vlan_num,vlan_name from pvst_info where vlan_num<>0  and devname=? order by vlan_num ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim cmdreaderPVST As OleDbDataReader = cmd.ExecuteReader
        Do While cmdreaderPVST.Read
            Dim spvlan_num As Integer = cmdreaderPVST(0)
            Dim spvlan_name As String = cmdreaderPVST(1)
            ' The helper returns a '#'-separated string whose first field is taken as the root
            ' device name.
            returnvlanrootswitch = functofind_rootswitchforpvst(spvlan_num)
            STRNG = Split(returnvlanrootswitch, "#")
            ' UBound above 0 means at least one '#' was present. Without it, rootdev keeps the
            ' previous VLAN's value, which is empty for the first VLAN.
            If UBound(STRNG) > 0 Then
                rootdev = STRNG(0)
            End If
            rootdev_ind = functofnddevid(rootdev)
            If rootdev <> "" Then
            End If
        Loop
        cmdreaderPVST.Close()
    End Sub
    ''' <summary>
    ''' For one VLAN, marks the bridge device's connected ports as root-switch designated ports. For
    ''' each neighbour it then assigns root ports and designated ports by comparing bridge priority
    ''' and then MAC address among devices reachable through that neighbour.
    ''' </summary>
    Private Sub condfor_pvst1(ByVal brdgdev_ind As Integer, ByVal brdgdevname As String, ByVal spvlannum As Integer)
        'this fun_ction tries to find the best path in case of equal path condition
        Dim mycommand As OleDbCommand
        Dim cmxreader As OleDbDataReader
        Dim cmxreader1 As OleDbDataReader
        Dim cmxreader2 As OleDbDataReader
        Dim port, rootport As String
        Dim minimumpriority As Long
        Dim swhname As String
        Dim minimummacaddr As String
        Dim smacaddr As Boolean
        Dim smacadd As String
        Dim rootdevindex As Integer
        ' These arrays grow by one slot after each append, so the last slot is always empty and
        ' loops stop at UBound-1. For example, two neighbours give UBound 2 and J runs 0 to 1.
        Dim bridgeddev(0) As String
        Dim inpbridgeddev As String
        Dim SrcPriority(0) As Long
        Dim mac_addattable(0) As String
        Dim vlanequal_copathavailable As Boolean
        'fetch the bridged devices from temptbl
        mycommand = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & CStr(brdgdev_ind) & " and next_hop_devname<>'UA'", con)
        cmxreader = mycommand.ExecuteReader()
        Do While cmxreader.Read
            'collect all the neighbouring switches & their ports
            bridgeddev(UBound(bridgeddev)) = cmxreader(1)
            'now the neighbouring devices need to be inserted so that they can be ORed & process after the current device is completely processed
            'that is update temppvst by port and neighbour switch & neighbour switch port
            mycommand = New OleDbCommand("insert into temppvst(rootswitch,devname,ports,desport,vlannum) values(" & True & ",'" & brdgdevname & "','" & cmxreader(0) & "'," & True & "," & spvlannum & ")", con)
            mycommand.ExecuteNonQuery()
            ReDim Preserve bridgeddev(UBound(bridgeddev) + 1)
        Loop
        cmxreader.Close()

        For J = 0 To CInt(UBound(bridgeddev)) - 1
            ' Turns the neighbour name into the ref key used by temptbl.
            rootdevindex = functofnddevid(bridgeddev(J))
            'ports are updated port & neighbour switch; now update neighbour switch's port & its neighbour switch & port; fetch them in cmxreader
            mycommand = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & CStr(rootdevindex) & " and next_hop_devname<>'UA' order by next_hop_devname", con)
            cmxreader = mycommand.ExecuteReader()
            Do While cmxreader.Read()

                vlanequal_copathavailable = False
                inpbridgeddev = cmxreader(1)
                ' A link back to the bridge device makes this neighbour port its root port.
                If inpbridgeddev = brdgdevname Then
                    'inserting switches port(remote switch) in temppvst
                    mycommand = New OleDbCommand("insert into temppvst(devname,ports,rootport,vlannum) values(?,?," & True & "," & spvlannum & ")", con)
                    mycommand.Parameters.AddWithValue("?", bridgeddev(J))
                    mycommand.Parameters.AddWithValue("?", cmxreader(0))
                    mycommand.ExecuteNonQuery()
                Else
                    ' If the far end is another neighbour, both ends are passed on as
                    ' "device#port" strings and the search stops at the first match.
                    For K = 0 To CInt(UBound(bridgeddev)) - 1
                        If inpbridgeddev = bridgeddev(K) Then
                            swhname = bridgeddev(J) & "#" & cmxreader(0)
                            rootport = inpbridgeddev & "#" & cmxreader(2)
                            insertupdatestptblforpvst(swhname, rootport, spvlannum)
                            vlanequal_copathavailable = True
                            Exit For
                        End If
                    Next
                    ' rootdevindex now holds the far device's index. The port lookups in both
                    ' priority branches below rely on this reassignment.
                    rootdevindex = functofnddevid(cmxreader(1))
                    mycommand = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & CStr(rootdevindex) & " and next_hop_devname<>'UA' order by next_hop_devname", con)
                    cmxreader1 = mycommand.ExecuteReader()
                    Do While cmxreader1.Read()
                        ' For each link of the far device that leads to a neighbour with a
                        ' pvst_info row for this VLAN, one priority and one MAC are appended. Exit
                        ' For limits this to one entry per link.
                        For X = 0 To CInt(UBound(bridgeddev)) - 1
                            'to find the neighbouring device is rootswitch or not ; by now we have not established connection between these switches
                            If cmxreader1(1) = bridgeddev(X) Then
                                mycommand = New OleDbCommand("select devname from pvst_info where devname=? and vlan_num=" & spvlannum, con)
                                mycommand.Parameters.AddWithValue("?", cmxreader1(1))
                                cmxreader2 = mycommand.ExecuteReader()
                                If cmxreader2.HasRows Then
                                    cmxreader2.Read()
                                    ' SrcPriority and mac_addattable are never reset inside this
                                    ' method, so entries build up over all links and neighbours of
                                    ' the call.
                                    SrcPriority(UBound(SrcPriority)) = func_tofindpriority(cmxreader1(1), spvlannum)
                                    ReDim Preserve SrcPriority(UBound(SrcPriority) + 1)
                                    mac_addattable(UBound(mac_addattable)) = functofndmacadd(cmxreader1(1))
                                    ReDim Preserve mac_addattable(UBound(mac_addattable) + 1)
                                    cmxreader2.Close()
                                    Exit For
                                Else
                                    cmxreader2.Close()
                                End If
                            End If
                        Next
                        ' When the far device links back to neighbour J, J's port on that link
                        ' (next_hop_intname) becomes a designated port.
                        If cmxreader1(1) = bridgeddev(J) Then
                            mycommand = New OleDbCommand("insert into temppvst(devname,ports,desport,vlannum) values(?,?," & True & "," & spvlannum & ")", con)
                            mycommand.Parameters.AddWithValue("?", cmxreader1(1))
                            mycommand.Parameters.AddWithValue("?", cmxreader1(2))
                            mycommand.ExecuteNonQuery()
                        End If
                    Loop
                    cmxreader1.Close()
                    ' Takes the minimum over the filled slots. If nothing was appended,
                    ' SrcPriority(0) is the default 0, which leads into the tie branch below.
                    minimumpriority = SrcPriority(0)

                    For Y = 0 To CInt(UBound(SrcPriority)) - 1
                        If SrcPriority(Y) < minimumpriority Then
                            minimumpriority = SrcPriority(Y)
                        End If
                    Next

                    ' 0 and 32768 both count as the default priority, so the tie is settled by the
                    ' lowest MAC using string comparison. Any other value, e.g. 4096 against
                    ' 32768, is resolved by name in the Else branch.
                    If minimumpriority = 0 Or minimumpriority = 32768 Then
                        minimumpriority = 32768
                        minimummacaddr = mac_addattable(0)
                        For Y = 0 To CInt(UBound(mac_addattable)) - 1
                            If mac_addattable(Y) < minimummacaddr Then
                                minimummacaddr = mac_addattable(Y)
                            End If
                        Next
                        ' Maps the winning MAC back to its device name.
                        mycommand = New OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", con)
                        mycommand.Parameters.AddWithValue("?", If(minimummacaddr, ""))
                        cmxreader1 = mycommand.ExecuteReader()
                        If cmxreader1.HasRows Then
                            cmxreader1.Read()
                            ' If neighbour J owns the lowest MAC, the far device's port facing J
                            ' is stored as that far device's root port.
                            If cmxreader1(0) = bridgeddev(J) Then
                                mycommand = New OleDbCommand("select int_name,next_hop_intname from temptbl where next_hop_devname=? and ref=" & CStr(rootdevindex), con)
                                mycommand.Parameters.AddWithValue("?", bridgeddev(J))
                                cmxreader2 = mycommand.ExecuteReader
                                If cmxreader2.HasRows Then
                                    cmxreader2.Read()
                                    mycommand = New OleDbCommand("insert into temppvst(devname,ports,rootport,vlannum) values(?,?," & True & "," & spvlannum & ")", con)
                                    mycommand.Parameters.AddWithValue("?", cmxreader(1))
                                    mycommand.Parameters.AddWithValue("?", cmxreader2(0))
                                    mycommand.ExecuteNonQuery()
                                End If
                                cmxreader2.Close()
                            End If
                        End If
                        cmxreader1.Close()
                    Else
                        ' Resolves the lowest priority value to a device name through the helper.
                        smacadd = functofinddevname(minimumpriority)
                        If smacadd = bridgeddev(J) Then
                            ' Same root-port insert as the tie branch, but the facing port is
                            ' looked up in the table named by riptbl rather than temptbl.
                            mycommand = New OleDbCommand("select int_name,next_hop_intname from " & riptbl & " where next_hop_devname=? and ref=" & CStr(rootdevindex), con)
                            mycommand.Parameters.AddWithValue("?", bridgeddev(J))
                            cmxreader2 = mycommand.ExecuteReader()
                            If cmxreader2.HasRows Then
                                cmxreader2.Read()
                                mycommand = New OleDbCommand("insert into temppvst(devname,ports,rootport,vlannum) values(?,?," & True & "," & spvlannum & ")", con)
                                mycommand.Parameters.AddWithValue("?", cmxreader(1))
                                mycommand.Parameters.AddWithValue("?", cmxreader2(0))
                                mycommand.ExecuteNonQuery()
                            End If
                            cmxreader2.Close()
                        End If
                    End If
                End If
            Loop
            cmxreader.Close()
        Next
    End Sub
    ''' <summary>
    ''' Builds a single-VLAN spanning-tree summary for deviceused from tempstp, using fixed portfast
    ''' and uplinkfast lines.
    ''' </summary>
    Private Sub display_stp_summary()
        Dim returnedstring() As String
        Dim l As Integer
        Dim noofports As Integer
        Dim strtemp As String
        Dim swhname As String
        Dim cmd As OleDbCommand
        Dim cmdreader As OleDbDataReader
        Dim frmsummarydata As String
        swhname = ""
        frmsummarydata = ""
        'display summary table
        cmd = New OleDbCommand("select devname from tempstp where rootswitch=yes", con)
        cmdreader = cmd.ExecuteReader()
        If cmdreader.HasRows = True Then
            cmdreader.Read()
            swhname = cmdreader(0)
        End If
        cmdreader.Close()
        If swhname = deviceused Then
            strtemp = "1"
        Else
            strtemp = "none"
        End If
        ' With no root row, frmsummarydata stays empty and buffer1 ends up as just a line break.
        If swhname <> "" Then

            frmsummarydata = "Root switch for vlans: " & strtemp & vbCrLf & "Portfast bpdu-guard disabled for bridge." & vbCrLf & "UplinkFast is disabled" & vbCrLf & vbCrLf & "Summary of connected spanning tree ports by vlan" & vbCrLf & "Name      Blocking   Listening   Learning  Forwarding   STP Active"
            frmsummarydata = frmsummarydata & vbCrLf & "------------------------------------------------------------------"
            cmd = New OleDbCommand("select count(ports) from tempstp where devname=?", con)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            cmdreader = cmd.ExecuteReader()
            If cmdreader.HasRows Then
                cmdreader.Read()
                noofports = cmdreader(0)
                ' Sixteen ports are treated as the total. Blocking is 16 minus the counted ports,
                ' e.g. 3 ports give 13 blocking, 3 forwarding and 16 STP active.
                l = 16 - noofports
                ' The Space padding keeps the blocking figure plus spaces at 11 characters, e.g.
                ' "13" followed by 9 spaces, so the columns line up under the header.
                frmsummarydata = frmsummarydata & vbCrLf & "VLAN1     " & l & Space(11 - Len(CStr(l))) & "0           0         " & noofports & Space(13) & 16
                frmsummarydata = frmsummarydata & vbCrLf & "------------------------------------------------------------------"
                ' The totals line repeats the same figures because only one VLAN is reported.
                frmsummarydata = frmsummarydata & vbCrLf & "1 VLAN    " & l & Space(11 - Len(CStr(l))) & "0           0         " & noofports & Space(13) & 16

            End If
        End If
        buffer1 = frmsummarydata & vbCrLf
    End Sub
    ''' <summary>
    ''' Builds the list of VLANs for which deviceused is root, reads the spanning-tree mode, and
    ''' passes both to display_stpsummary when any root exists.
    ''' </summary>
    Private Sub display_stp_summary1()
        'SHOW SPANNING_TREE SUMMARY TOTALS
        Dim cmd As OleDbCommand
        Dim cmdreader As OleDbDataReader
        Dim cmdreader1 As OleDbDataReader
        Dim swhname As String
        Dim spmode As String
        Dim strtemp As String
        Dim pvstvlan_name As String
        Dim pvstvlan_num As Integer
        strtemp = ""
        swhname = ""
        spmode = ""
        ' Being root in tempstp puts "VLAN0001" at the start of the list.
        cmd = New OleDbCommand("select devname from tempstp where rootswitch=Yes", con)
        cmdreader = cmd.ExecuteReader
        If cmdreader.HasRows = True Then
            cmdreader.Read()
            swhname = cmdreader(0)
        End If
        cmdreader.Close()
        If swhname = deviceused Then
            strtemp = "VLAN0001"
        Else
            strtemp = "none"
        End If
        ' Unlike proctosel_desport_forpvst, VLAN 0 is not filtered out here.
        cmd = New OleDbCommand("select vlan_num,vlan_name from pvst_info where devname=?", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        cmdreader = cmd.ExecuteReader()
        Do While cmdreader.Read
            pvstvlan_num = cmdreader(0)
            pvstvlan_name = cmdreader(1)
            Dim vlanroot As String = ""
            ' Looks up this VLAN's root among the rows condfor_pvst1 stored in temppvst.
            cmd = New OleDbCommand("select devname from temppvst where vlannum=" & pvstvlan_num & " and rootswitch=Yes", con)
            cmdreader1 = cmd.ExecuteReader()
            If cmdreader1.HasRows = True Then
                cmdreader1.Read()
                ' swhname keeps the last root found, while vlanroot holds only this VLAN's
                ' root.
                swhname = cmdreader1(0)
                vlanroot = swhname
            End If
            cmdreader1.Close()
            ' Each VLAN rooted at this device is appended by name. For example, "VLAN0001" plus a
            ' VLAN named Sales gives "VLAN0001,Sales", and "none" plus Sales gives "Sales".
            If vlanroot = deviceused Then
                If strtemp <> "none" Then
                    strtemp = strtemp & "," & pvstvlan_name
                Else
                    strtemp = pvstvlan_name
                End If
            End If
        Loop
        cmdreader.Close()
        ' spmode stays empty when stp_info has no row for the device.
        cmd = New OleDbCommand("select sp_mode from stp_info where devname=?", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        cmdreader = cmd.ExecuteReader
        If cmdreader.HasRows = True Then
            cmdreader.Read()
            spmode = cmdreader(0)
        End If
        cmdreader.Close()
        ' swhname is non-empty if tempstp or any VLAN had a root. The number passed is the last
        ' VLAN read, or 0 when the device has no pvst_info rows.
        If swhname <> "" Then
            display_stpsummary(spmode, strtemp, pvstvlan_num)
        End If
    End Sub
    ''' <summary>
    ''' Assembles the spanning-tree summary header, then appends blocked/forwarding port text and
    ''' further per-VLAN detail from helpers.
    ''' </summary>
    Private Sub display_stpsummary(ByVal swmode As String, ByVal strtemp As String, ByVal spvlannum As Integer)
        Dim returnedstring As String
        Dim returnedstring1() As String
        Dim struplinkfast As String
        Dim strbackbonefast As String
        Dim strportfast As String
        Dim newstr As String
        ' Expects at least three '#'-separated fields, in the order uplinkfast, backbonefast,
        ' portfast. Fewer fields raise an index error on the reads below.
        returnedstring = fetch_fromstptable()
        returnedstring1 = Split(returnedstring, "#")
        struplinkfast = returnedstring1(0)
        strbackbonefast = returnedstring1(1)
        strportfast = returnedstring1(2)
        ' A mode of "UA" omits the "Switch is in ... mode" line. Any other value is printed as
        ' given.
        If swmode = "UA" Then
            newstr = "Root switch for vlans: " & strtemp & vbCrLf & "Portfast is " & strportfast & " for bridge." & vbCrLf & "UplinkFast is " & struplinkfast & vbCrLf & "Backbonefast is " & strbackbonefast & vbCrLf & vbCrLf & "Summary of connected spanning tree ports by vlan" & vbCrLf & "Name      Blocking   Listening   Learning  Forwarding   STP Active"
        Else
            newstr = "Switch is in " & swmode & " mode" & vbCrLf & "Root switch for vlans: " & strtemp & vbCrLf & "Portfast is " & strportfast & " for bridge." & vbCrLf & "UplinkFast is " & struplinkfast & vbCrLf & "Backbonefast is " & strbackbonefast & vbCrLf & vbCrLf & "Summary of connected spanning tree ports by vlan" & vbCrLf & "Name      Blocking   Listening   Learning  Forwarding   STP Active"
        End If
        ' buffer1 is replaced here, and the two helper results are then appended in a fixed order,
        ' each after a line break.
        buffer1 = newstr
        newstr = functoret_blkedandfwdport()
        buffer1 = buffer1 & vbCrLf & newstr

        ' Detail text is fetched for the single VLAN number passed in.
        newstr = functoret_otherstpdet(spvlannum)
        buffer1 = buffer1 & vbCrLf & newstr & vbCrLf

    End Sub


End Module
