' Runs switch and router configuration commands against an OLE DB database through the shared
' connection con, which must already be open. The commands covered are adding and removing VLANs,
' switching off routing protocols, expanding interface ranges, storing spanning-tree settings,
' choosing the interface or subinterface context, and clearing the ARP table. The methods read
' module-level state set elsewhere, such as deviceused, query_rec, scmds, prot_used and the
' table-name variables. They report back through shared variables such as response, prompt,
' ifacetype and cmdfnd. Most methods first turn deviceused into a device number, then run UPDATE
' or DELETE statements keyed on it. Commands are split on single spaces, so the token count and
' token positions choose the branch taken.
Imports System.Data.OleDb
Imports System.Net.Sockets
Partial Module modcon
    ''' <summary>
    ''' vlancmd is the whole command text, and its tokens supply the VLAN number and an optional
    ''' name. vlancmd1 = "vlan" adds a VLAN. vlancmd1 = "no" together with vlancmd2 = "vlan" removes
    ''' one. Either branch acts only on rows for the device returned by functoret_finddeviceid.
    ''' </summary>
    Public Sub vlan_add(ByVal vlancmd As String, ByVal vlancmd1 As String, ByVal vlancmd2 As String)
        Dim vlanname As String = ""
        Dim vlanrowid As String = ""
        Dim devid As Integer
        devid = functoret_finddeviceid()
        Dim scmds() As String = Split(vlancmd, " ")
        Dim i As Integer
        Dim vname_leng As Integer = 0
        If vlancmd1 = "vlan" Then
            ' With exactly two tokens no name is given, so one is built from the number. A
            ' non-numeric second token makes the conversion to Integer throw.
            If UBound(scmds) = 1 Then
                i = scmds(1)
                vlanname = CType(i, String)
                vname_leng = Len(vlanname)
                ' Pads the number to four digits before the prefix is added. For 20, Len is 2, so
                ' j runs from 2 to 3 and adds two zeros, giving "VLAN0020". For 5 it adds three
                ' zeros, giving "VLAN0005". A four-digit number skips the loop.
                For j = vname_leng To 3
                    vlanname = "0" + vlanname
                Next
                vlanname = "VLAN" + vlanname
            ElseIf UBound(scmds) = 3 Then
                i = scmds(1)
                vlanname = scmds(3)
            End If
            Dim cmd15 As OleDbCommand = New OleDbCommand("SELECT * from vlan_info", con)
            Dim reader15 As OleDbDataReader = cmd15.ExecuteReader()
            Dim tot_num_of_vlan As Boolean = False
            ' Column 0 of vlan_info holds the VLAN number and column 2 holds the owning device.
            ' The scan stops at the first row matching both.
            While reader15.Read
                If (i = reader15(0)) And devid = reader15(2) Then
                    tot_num_of_vlan = True
                    Exit While
                End If
            End While
            reader15.Close()
            ' VLAN 1 is reserved as the default, so only a new number other than 1 is inserted.
            ' The name goes in as a parameter, while the number and the device are concatenated
            ' into the SQL.
            If Not tot_num_of_vlan And Not i = 1 Then
                cmd15 = New OleDbCommand("INSERT INTO vlan_info (vlan_num,vlan_name,ref_dev) VALUES ( " &
                CType(i, String) & ",?," & devid & ")", con)
                cmd15.Parameters.AddWithValue("@vlan_name", vlanname)
                cmd15.ExecuteNonQuery()
                response = "VLAN  " & i & "  added" & vbCrLf & "    Name: " & vlanname
            ElseIf Not tot_num_of_vlan And i = 1 Then
                response = "VLAN " & i & "is the default vlan give a different number"
                Exit Sub
            ElseIf tot_num_of_vlan Then
                response = "This Vlan number already exists,give a different number"
                Exit Sub
            End If
        ElseIf vlancmd1 = "no" And vlancmd2 = "vlan" Then
            ' Token 2 carries the number being removed, for example 20 in "no vlan 20".
            i = CType(scmds(2), Integer)
            Dim cmd111 As OleDbCommand = New OleDbCommand("SELECT * from vlan_info  ", con)
            Dim reader111 As OleDbDataReader = cmd111.ExecuteReader()
            Dim vlan_presence As Boolean = False
            While reader111.Read
                If (i = reader111(0)) And devid = reader111(2) Then
                    vlan_presence = True
                    Exit While
                End If
            End While
            reader111.Close()
            If vlan_presence = True Then
                ' Deletes only this device's row for the number. Other devices that use the same
                ' VLAN number keep theirs.
                cmd111 = New OleDbCommand("DELETE * from vlan_info where vlan_num = " & CType(i, String) & " and ref_dev = " & devid, con)
                cmd111.ExecuteNonQuery()
            End If
            ' Runs whether or not the VLAN existed. It returns every port FastEthernet0/1 through
            ' 0/12 that was assigned to the removed VLAN back to VLAN 1. The loop ends once m
            ' reaches 13, so twelve ports are visited.
            Dim dt23 As New DataTable
            Dim m As Integer = 1
            Do
                int_port = "FastEthernet0/" & CType(m, String) & "_vlan"
                ' Each port has one row in rvblestble, keyed by Config_Variable
                ' "FastEthernet0/m_vlan", with one column per device.
                Dim da11 As OleDbDataAdapter = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = '" & int_port & "' ", con)
                da11.Fill(dt23)
                Dim devused_ref As Integer
                For Each row11 As DataRow In dt23.Rows
                    For Each column11 As DataColumn In dt23.Columns
                        ' The device's own column is found by a case-insensitive name match, and
                        ' its cell holds that port's VLAN number.
                        If StrComp(column11.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            vlanrowid = column11.ColumnName
                            devused_ref = row11(column11)
                            If devused_ref = CType(i, Integer) Then
                                cmd111 = New OleDbCommand("UPDATE " & rvblestble & " SET " & vlanrowid & " = 1 where Config_Variable = '" & int_port & "' ", con)
                                cmd111.ExecuteNonQuery()
                                ' Both branches leave the nested loops once the device's column is
                                ' found, so only the first row filled is examined.
                                GoTo l1
                            Else
                                GoTo l1
                            End If
                        End If
                    Next
                Next
' Fill appends to dt23, so its rows are cleared before the next port. Otherwise the previous
' port's row would be read first.
l1:             dt23.Rows.Clear()
                m = m + 1
            Loop Until m = 13
        End If
    End Sub
    ''' <summary>
    ''' Reads the vtp_mode row and finds the current device's column. It returns False when that
    ''' cell is "client", compared case-insensitively, and True for any other value. If there is no
    ''' row or no matching column, the function ends without assignment and returns False.
    ''' </summary>
    Private Function vtpmode_check() As Boolean
        Dim dt2 As New DataTable
        Dim da2 As OleDbDataAdapter = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'vtp_mode' ", con)
        da2.Fill(dt2)
        For Each row2 As DataRow In dt2.Rows
            For Each column2 As DataColumn In dt2.Columns
                Dim co_li As String
                co_li = column2.ColumnName
                If StrComp(co_li, deviceused, CompareMethod.Text) = 0 Then
                    If StrComp(row2(column2), "client", CompareMethod.Text) = 0 Then
                        vtpmode_check = False
                        Exit Function
                    Else
                        vtpmode_check = True
                        Exit Function
                    End If
                End If
            Next
        Next
    End Function
    Private Sub condfor_nonetworkcommand()
        ' This local scmds hides the outer scmds and is split from query_rec. query_rec needs at
        ' least two tokens, or reading token 1 throws.
        Dim scmds() As String = Split(query_rec, " ")
        network_num = scmds(1)
        ' RIP, EIGRP and BGP accept at most three tokens. Any more sets cmdfnd to False and
        ' changes nothing.
        If prot_used = "r" Or prot_used = "e" Or prot_used = "b" Then
            If UBound(scmds) > 2 Then
                cmdfnd = False
                Exit Sub
            Else
                protocol_disable()
            End If
        ElseIf prot_used = "o" Then
            ' OSPF needs at least six tokens, because the wildcard mask comes from token 3 and the
            ' area from token 5. When prot_used holds any other code, nothing happens.
            If UBound(scmds) < 5 Then
                cmdfnd = False
                Exit Sub
            Else
                wild_mask = scmds(3)
                area_id = scmds(5)
                protocol_disable()
            End If
        End If
    End Sub
    Private Sub condfor_routingprotocol()
        ' Turns the protocol word at token 2 of the outer scmds into the one-letter code that
        ' protocol_disable branches on. An unknown word leaves prot_used unchanged, so
        ' protocol_disable then acts on whatever code was set before.
        Dim protocol As String = scmds(2)
        Select Case protocol
            Case "rip"
                prot_used = "r"
            Case "ospf"
                prot_used = "o"
            Case "eigrp"
                prot_used = "e"
            Case "bgp"
                prot_used = "b"
        End Select
        protocol_disable()
    End Sub
    Private Sub protocol_disable()
        Dim cmd99 As OleDbCommand
        Dim reader99 As OleDbDataReader
        Dim ref As Integer = 0
        Dim devused As String = deviceused
        ' Gets the device's ref by joining the device table to riptbl on dev_no = ref. That ref is
        ' then used for every protocol table and for the NAT tables below.
        cmd99 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name],[" & riptbl &
                                 "].[ref] FROM " & rdevtble & " INNER JOIN " & riptbl &
                                " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" &
                                 rdevtble & "].[dev_name] = ? ", con)
        cmd99.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        reader99 = cmd99.ExecuteReader()
        ' Reads only the first row. The device must have a matching riptbl row, or reading column
        ' 1 throws.
        reader99.Read()
        ref = CType(reader99(1), Integer)
        reader99.Close()
        ' Sets nw_protocol to 'd' only in the table of the selected protocol. EIGRP additionally
        ' has its AS-number rows deleted.
        If prot_used = "r" Then
            cmd99 = New OleDbCommand("UPDATE " & riptbl & " SET " &
            " nw_protocol " & " = 'd'" & " where ref = " &
            ref, con)
            cmd99.ExecuteNonQuery()
        ElseIf prot_used = "o" Then
            cmd99 = New OleDbCommand("UPDATE " & osiptbl & " SET " &
         " nw_protocol " & " = 'd'" & " where ref = " &
         ref, con)
            cmd99.ExecuteNonQuery()
        ElseIf prot_used = "e" Then
            cmd99 = New OleDbCommand("UPDATE " & eiiptbl & " SET " &
         " nw_protocol " & " = 'd'" & " where ref = " &
         ref, con)
            cmd99.ExecuteNonQuery()
            cmd99 = New OleDbCommand("delete * from eigrp_asnum where dev_no = " & ref, con)
            cmd99.ExecuteNonQuery()
        ElseIf prot_used = "b" Then
            cmd99 = New OleDbCommand("UPDATE " & bgpiptbl & " SET " &
         " nw_protocol " & " = 'd'" & " where ref = " &
         ref, con)
            cmd99.ExecuteNonQuery()
        End If
        ' Runs for every protocol. It sets the NAT inside and outside global fields and the NAT
        ' pool port to 'd' for the same ref.
        cmd99 = New OleDbCommand("UPDATE " & tbl_nat_inout & " SET " &
          " in_gl_rprot " & " = 'd'" & "," & "out_gl_rprot " &
         " = 'd'" & " where ref = " &
         ref, con)
        cmd99.ExecuteNonQuery()
        cmd99 = New OleDbCommand("UPDATE nat_pool SET " & " glob_port " &
        " = 'd'" & " where dev_ref = " & ref, con)
        cmd99.ExecuteNonQuery()
    End Sub
    Public Sub interface_range_gen()
        ' Token 3 carries the start port and token 5 the end port. In "interface range
        ' fastethernet 0/1 - 5", ts2 becomes "1" and ts3 becomes "5". The module-level ts2 and ts3
        ' keep that range for later use.
        Dim rangecmds() As String = Split(query_rec, " ")
        Dim pre_if As String = rangecmds(3)
        Dim s As String() = Split(pre_if, "/")
        ts2 = s(1)
        ts3 = rangecmds(5)
        ' Fills array slots ts2 through ts3, indexed by port number, so the arrays must be sized
        ' for the highest port. The type comes from the outer scmds token 2, and the slot is
        ' always written as "0/". With the example above, slots 1 to 5 get "fastethernet0/1"
        ' through "fastethernet0/5", assuming scmds holds the same command.
        For i As Integer = ts2 To ts3
            ifacetype_range(i) = scmds(2) & "0/" & CType(i, String)
            int_prot_range(i) = "0/" & CType(i, String)
        Next
    End Sub
    ''' <summary>
    ''' Gets the device number, then sorts stpquery by its token count: 3, 4, 5 or 7 tokens. Any
    ''' other count changes nothing. Only VLAN 1 is accepted, and any other number sets the error
    ''' response and returns. Every branch either updates or deletes, so a device with no stp_info
    ''' row gains none.
    ''' </summary>
    Private Sub update_stptbl(ByVal stpquery As String)
        Dim cmd222 As OleDbCommand
        Dim devnum As Integer = 0
        Dim reader222 As OleDbDataReader
        cmd222 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " &
                                 rdevtble & " where [" &
                                 rdevtble & "].[dev_name] = ? ", con)
        cmd222.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        reader222 = cmd222.ExecuteReader()
        ' Looks up the name in rdevtble first and falls back to the device table, reading column
        ' 0. If neither has the name, devnum stays 0.
        If reader222.HasRows Then
            reader222.Read()
            devnum = CType(reader222(0), Integer)
        Else
            reader222.Close()
            cmd222 = New OleDbCommand("select * from device where Device_Name = ?", con)
            cmd222.Parameters.AddWithValue("@Device_Name", If(deviceused, ""))
            reader222 = cmd222.ExecuteReader()
            If reader222.HasRows Then
                reader222.Read()
                devnum = CType(reader222(0), Integer)
            End If
        End If
        reader222.Close()
        Dim stpcmdterms() As String = Split(stpquery, " ")
        If UBound(stpcmdterms) > 0 Then
            If UBound(stpcmdterms) = 2 Then
                Dim stpinfobvar As Integer
                If stpcmdterms(0) = "spanning-tree" And stpcmdterms(1) = "vlan" Then
                    ' A non-numeric VLAN token makes this conversion throw, and the same holds in
                    ' every branch below.
                    stpinfobvar = CType(stpcmdterms(2), Integer)
                    If stpinfobvar = 1 Then
                        cmd222 = New OleDbCommand("update stp_info set sp_endis=true where devnum=" & devnum, con)
                        cmd222.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                        Exit Sub
                    End If
                ElseIf stpcmdterms(0) = "spanning-tree" And stpcmdterms(1) = "cost" Then
                    ' Port cost and port priority go to the stp_portinfo row whose ports value
                    ' equals interface_type. The typed command is then added to the saved console
                    ' text. The switch-wide settings below add nothing to it.
                    cmd222 = New OleDbCommand("update stp_portinfo set port_cost=? where devnum=" & devnum & " and ports=?", con)
                    cmd222.Parameters.AddWithValue("@port_cost", stpcmdterms(2))
                    cmd222.Parameters.AddWithValue("@ports", If(interface_type, ""))
                    cmd222.ExecuteNonQuery()
                    modsave.strconsoleres1 = modsave.strconsoleres1 & vbCrLf & deviceused & prompt & interface_type & "#" & stpquery
                ElseIf stpcmdterms(0) = "spanning-tree" And stpcmdterms(1) = "port-priority" Then
                    cmd222 = New OleDbCommand("update stp_portinfo set port_priority=? where devnum=" & devnum & " and ports=?", con)
                    cmd222.Parameters.AddWithValue("@port_priority", stpcmdterms(2))
                    cmd222.Parameters.AddWithValue("@ports", If(interface_type, ""))
                    cmd222.ExecuteNonQuery()
                    modsave.strconsoleres1 = modsave.strconsoleres1 & vbCrLf & deviceused & prompt & interface_type & "#" & stpquery
                ElseIf stpcmdterms(0) = "spanning-tree" And stpcmdterms(1) = "priority" Then
                    ' This form has no VLAN number. It writes the same switch_priority column as
                    ' the "spanning-tree vlan 1 priority" form further down.
                    cmd222 = New OleDbCommand("update stp_info set switch_priority=? where devnum=" & devnum, con)
                    cmd222.Parameters.AddWithValue("@switch_priority", stpcmdterms(2))
                    cmd222.ExecuteNonQuery()
                End If
            ElseIf UBound(stpcmdterms) = 3 Then
                Dim stpinfobvar As Integer
                If stpcmdterms(0) = "no" And stpcmdterms(1) = "spanning-tree" And stpcmdterms(2) = "vlan" Then
                    stpinfobvar = CType(stpcmdterms(3), Integer)
                    If stpinfobvar = 1 Then
                        ' "no spanning-tree vlan 1" deletes the device's whole stp_info row, so
                        ' later stp_info updates for this device match no rows.
                        cmd222 = New OleDbCommand("delete from stp_info where devnum=" & devnum, con)
                        cmd222.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                        Exit Sub
                    End If
                ElseIf stpcmdterms(0) = "spanning-tree" And stpcmdterms(1) = "vlan" And stpcmdterms(3) = "root" Then
                    stpinfobvar = CType(stpcmdterms(2), Integer)
                    If stpinfobvar = 1 Then
                        cmd222 = New OleDbCommand("update stp_info set root_switch =true where devnum=" & devnum, con)
                        cmd222.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                        Exit Sub
                    End If
                End If
            ElseIf UBound(stpcmdterms) = 4 Then
                Dim stpinfobvar As Integer
                If stpcmdterms(0) = "spanning-tree" And stpcmdterms(1) = "vlan" And stpcmdterms(3) = "port-priority" Then
                    stpinfobvar = CType(stpcmdterms(2), Integer)
                    If stpinfobvar = 1 Then
                        ' In every five-token form, token 4 is stored as a parameter with no range
                        ' check. For example, "spanning-tree vlan 1 hello-time 2" stores 2 as
                        ' hello_time.
                        cmd222 = New OleDbCommand("update stp_info set vlan_portpriority=? where devnum =" & devnum, con)
                        cmd222.Parameters.AddWithValue("@vlan_portpriority", stpcmdterms(4))
                        cmd222.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                        Exit Sub
                    End If
                ElseIf stpcmdterms(0) = "spanning-tree" And stpcmdterms(1) = "vlan" And stpcmdterms(3) = "hello-time" Then
                    stpinfobvar = CType(stpcmdterms(2), Integer)
                    If stpinfobvar = 1 Then
                        cmd222 = New OleDbCommand("update stp_info set hello_time=? where devnum=" & devnum, con)
                        cmd222.Parameters.AddWithValue("@hello_time", stpcmdterms(4))
                        cmd222.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                        Exit Sub
                    End If
                ElseIf stpcmdterms(0) = "spanning-tree" And stpcmdterms(1) = "vlan" And stpcmdterms(3) = "forward-time" Then
                    stpinfobvar = CType(stpcmdterms(2), Integer)
                    If stpinfobvar = 1 Then
                        cmd222 = New OleDbCommand("update stp_info set forward_time=? where devnum=" & devnum, con)
                        cmd222.Parameters.AddWithValue("@forward_time", stpcmdterms(4))
                        cmd222.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                        Exit Sub
                    End If
                ElseIf stpcmdterms(0) = "spanning-tree" And stpcmdterms(1) = "vlan" And stpcmdterms(3) = "max-age" Then
                    stpinfobvar = CType(stpcmdterms(2), Integer)
                    If stpinfobvar = 1 Then
                        cmd222 = New OleDbCommand("update stp_info set max_age=? where devnum=" & devnum, con)
                        cmd222.Parameters.AddWithValue("@max_age", stpcmdterms(4))
                        cmd222.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                        Exit Sub
                    End If
                ElseIf stpcmdterms(0) = "spanning-tree" And stpcmdterms(1) = "vlan" And stpcmdterms(3) = "cost" Then
                    stpinfobvar = CType(stpcmdterms(2), Integer)
                    If stpinfobvar = 1 Then
                        cmd222 = New OleDbCommand("update stp_info set vlan_cost=? where devnum=" & devnum, con)
                        cmd222.Parameters.AddWithValue("@vlan_cost", stpcmdterms(4))
                        cmd222.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                        Exit Sub
                    End If
                ElseIf stpcmdterms(0) = "spanning-tree" And stpcmdterms(1) = "vlan" And stpcmdterms(3) = "priority" Then
                    stpinfobvar = CType(stpcmdterms(2), Integer)
                    If stpinfobvar = 1 Then
                        cmd222 = New OleDbCommand("update stp_info set switch_priority=? where devnum=" & devnum, con)
                        cmd222.Parameters.AddWithValue("@switch_priority", stpcmdterms(4))
                        cmd222.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                        Exit Sub
                    End If
                End If
            ElseIf UBound(stpcmdterms) = 6 Then
                Dim stpinfobvar As Integer
                ' Matches "spanning-tree vlan 1 root primary diameter N" and stores N, taken from
                ' token 6, as the diameter.
                If stpcmdterms(0) = "spanning-tree" And stpcmdterms(1) = "vlan" And stpcmdterms(3) = "root" And stpcmdterms(4) = "primary" And stpcmdterms(5) = "diameter" Then
                    stpinfobvar = CType(stpcmdterms(2), Integer)
                    If stpinfobvar = 1 Then
                        cmd222 = New OleDbCommand("update stp_info set diameter=? where devnum=" & devnum, con)
                        cmd222.Parameters.AddWithValue("@diameter", stpcmdterms(6))
                        cmd222.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                        Exit Sub
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub cond_for_interfacerangecommand()
        ' Device type 2 takes the interface number from cmdtypedsplit(2) and also records it in
        ' int_port.
        If dev_used_ind = 2 Then
            ifacetype = scmds(1) & cmdtypedsplit(2)
            int_port = cmdtypedsplit(2)
        ElseIf scmds(1) = "serial" And scmds(3) = "point-to-point" Then
            ifacetype = "serial" & int_num
            ' A subinterface is created only when int_config_check returns False. Otherwise the
            ' prompt goes back to config mode, the interface is cleared with ifacetype set to
            ' "nill", and an error message is set.
            If Not int_config_check() Then
                prompt = "(config-subif)#"
                frame_subint_insert()
            Else
                prompt = "(config)#"
                interface_type = ""
                ifacetype = "nill"
                response = "Please remove the IP address and manual resolution for the interface to configure subinterface"
            End If
        ElseIf scmds(1) = "ethernet" And (int_num <> "" And subint_num <> "") Then
            ifacetype = "ethernet" & int_num
            If Not int_config_check() Then
                prompt = "(config-subif)#"
                frame_subint_insert()
            Else
                prompt = "(config)#"
                interface_type = ""
                ifacetype = "nill"
                response = "Please remove the IP address and manual resolution for the interface to configure subinterface"
            End If
        ElseIf scmds(1) = "fastethernet" And (int_num <> "" And subint_num <> "") Then
            ifacetype = "fastethernet" & int_num
            If Not int_config_check() Then
                prompt = "(config-subif)#"
                frame_subint_insert()
            Else
                prompt = "(config)#"
                interface_type = ""
                ifacetype = "nill"
                response = "Please remove the IP address and manual resolution for the interface to configure subinterface"
            End If
        Else
            ' Selects a plain interface. Split gives an empty token when spaces repeat, and then
            ' the current names are kept. The subinterface numbers are cleared in either case.
            If scmds(2) <> "" Then
                ifacetype = scmds(1) & scmds(2)
                interface_type = scmds(1) & scmds(2)
            End If
            int_num = ""
            subint_num = ""
        End If

    End Sub
    Private Sub cleararptbl()
        Dim cmd17 As OleDbCommand
        Dim ref As Integer
        Dim reader17 As OleDbDataReader
        ' If the device name is not found, ref stays 0 and the delete targets ref 0.
        cmd17 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " &
                                 rdevtble & " where [" &
                                 rdevtble & "].[dev_name] = ? ", con)
        cmd17.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        reader17 = cmd17.ExecuteReader()
        If reader17.HasRows Then
            reader17.Read()
            ref = CType(reader17(0), Integer)
        End If
        reader17.Close()
        ' Removes every ARP row for the device in one statement.
        cmd17 = New OleDbCommand("delete * from ARP where ref = " &
           ref, con)
        cmd17.ExecuteNonQuery()
    End Sub
End Module
