' Maintains the eth_iplist table of (master_ip, sub_ip) address pairs and checks whether an IP
' address is already in use. insert_etheriplist_table_notrouter reads the next hops of a device
' from the routing tables and records a pair when a next hop's device has dev_index 1. It then
' tells condfor_nextroutercheck whether such a hop was seen, and only in that case does the second
' method search outward through further next hops for such a device. Each insertion follows the
' same sequence: scan eth_iplist for the pair, mask both addresses octet by octet, and insert only
' when the network parts match and the pair is new. The other members read single values from the
' device and configuration-variable tables, test an address for reuse, and write values into the
' frame map table, all through the module-level connection con and table-name variables.
Imports System.Data.OleDb

Partial Module modcon

    ''' <summary>
    ''' Parameters are ByVal, so master_ip and master_mask are overwritten for each qualifying row,
    ''' and the values from the last such row are what reaches condfor_nextroutercheck at the end.
    ''' </summary>
    Private Sub insert_etheriplist_table_notrouter(master_ip As String, sub_ip As String, master_mask As String, sub_mask As String, next_dev_name As String)
        Dim cmd As OleDbCommand

        Dim devind As Integer
        Dim rdr2, rdr3 As OleDbDataReader
        Dim iparray1(), routmaskarray1() As String
        Dim masterroutip As String
        Dim next_dev_name2 As String
        Dim subiparray(), submaskarray() As String
        Dim subipincrement As String
        Dim comparestartip, subip As String
        Dim nextiproutcheck As Boolean
        Dim dev_nocheck As Boolean

        ' next_dev_name is reassigned to each row's next hop inside the loop, so the original
        ' device name is kept here for the query parameter and the final call.
        next_dev_name2 = next_dev_name
        devind = 0
        ' Declared once outside the row loop, so after any row finds its pair already present, no
        ' later row in this call inserts.
        Dim counter_repeatip As Boolean = False
        ' Joins the device table to the routing table on dev_no = ref and returns next-hop name,
        ' IP and mask for every route of the given device; the name is bound as a parameter, with
        ' Nothing sent as "".
        cmd = New OleDb.OleDbCommand("SELECT [" + riptbl + "].[next_hop_devname],[" + riptbl + "].[next_hopip],[" + riptbl + "].[next_hopmask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(next_dev_name2, ""))
        rdr2 = cmd.ExecuteReader()
        dev_nocheck = False

        Do While rdr2.Read()
            next_dev_name = rdr2(0)
            cmd = New OleDb.OleDbCommand("SELECT dev_index FROM  device where Device_Name = ? ", con)
            cmd.Parameters.AddWithValue("@Device_Name", next_dev_name)
            rdr3 = cmd.ExecuteReader()
            ' Reset per row so that a next hop missing from the device table reads as 0 and is
            ' skipped, instead of inheriting the previous row's index.
            devind = 0
            If rdr3.HasRows Then
                rdr3.Read()
                devind = rdr3(0)

            End If
            rdr3.Close()

            ' Only next hops whose device row has dev_index 1 and whose name is not a UA/NA
            ' placeholder are paired; this also sets the flag that lets condfor_nextroutercheck
            ' run.
            If devind = 1 And next_dev_name <> "UA" And next_dev_name <> "NA" Then

                dev_nocheck = True
                master_ip = rdr2(1)
                master_mask = rdr2(2)
                cmd = New OleDb.OleDbCommand("SELECT * FROM  eth_iplist  ", con)
                rdr3 = cmd.ExecuteReader()
                ' Linear scan of the whole eth_iplist: the first two columns are read as master
                ' and sub address, and the pair counts as present only when both match exactly and
                ' neither is a UA/NA placeholder.
                Do While rdr3.Read()

                    masterroutip = rdr3(0)
                    subip = rdr3(1)
                    If master_ip = masterroutip And master_ip <> "UA" And master_ip <> "NA" And sub_ip = subip And sub_ip <> "UA" And sub_ip <> "NA" Then
                        counter_repeatip = True
                        Exit Do
                    End If
                Loop
                rdr3.Close()

                If master_ip <> "UA" And master_mask <> "UA" Then
                    iparray1 = Split(master_ip, ".")

                    routmaskarray1 = Split(master_mask, ".")
                    comparestartip = iparray1(0) And routmaskarray1(0)
                    For ctr3 = 1 To 3

                        comparestartip = comparestartip & "." & (iparray1(ctr3) And routmaskarray1(ctr3))
                    Next

                    If sub_ip <> "UA" And sub_ip <> "Unassigned" And sub_mask <> "UA" And sub_mask <> "Unassigned" Then
                        subiparray = Split(sub_ip, ".")
                        submaskarray = Split(sub_mask, ".")
                        subipincrement = subiparray(0) And submaskarray(0)
                        For ctr4 = 1 To 3
                            subipincrement = subipincrement & "." & (subiparray(ctr4) And submaskarray(ctr4))
                        Next
                        nextiproutcheck = False
                        If StrComp(comparestartip, subipincrement, vbTextCompare) = 0 Then
                            nextiproutcheck = True


                        End If

                        If counter_repeatip = False And master_ip <> "UA" And master_ip <> "NA" And sub_ip <> "UA" And sub_ip <> "NA" And
                                nextiproutcheck = True Then
                            Dim strQuery2 As String = "INSERT INTO eth_iplist (master_ip,sub_ip) VALUES (?,?)"
                            cmd = New OleDb.OleDbCommand(strQuery2, con)
                            cmd.Parameters.AddWithValue("@master_ip", master_ip)
                            cmd.Parameters.AddWithValue("@sub_ip", sub_ip)
                            cmd.ExecuteNonQuery()


                        End If
                    End If

                End If
            End If
        Loop

        rdr2.Close()

        ' Called once after all rows, with the original device name; dev_nocheck is True only if
        ' at least one next hop had dev_index 1.
        condfor_nextroutercheck(dev_nocheck, next_dev_name2, master_ip, sub_ip, master_mask, sub_mask)

    End Sub

    ''' <summary>
    ''' Does nothing unless next_router_check is True. Otherwise it searches outward from
    ''' next_hop_dev: next_devarray holds devices already expanded, next_devarray1 holds candidates
    ''' read from the end backward, and the search stops at the first next hop whose device has
    ''' dev_index 1, where the same duplicate and subnet test decides whether to insert.
    ''' </summary>
    Private Sub condfor_nextroutercheck(next_router_check As Boolean, next_hop_dev As String, master_ip As String, sub_ip As String, master_mask As String, sub_mask As String)
        Dim cmd As OleDbCommand
        Dim devind As Integer
        Dim rdr2, rdr3 As OleDbDataReader

        Dim iparray1(), routmaskarray1() As String
        Dim masterroutip As String
        Dim next_devarray() As String

        Dim next_devarray1() As String
        Dim subiparray(), submaskarray() As String
        Dim subipincrement As String
        Dim comparestartip, subip As String
        Dim nextiproutcheck As Boolean
        Dim dev_checked As Boolean
        dev_checked = False
        Dim counter_repeatip As Boolean
        counter_repeatip = False
        If next_router_check = True Then
            '''Perform different configuration by determining whether the next connected device is a router
            ReDim next_devarray(0)

            ' Seeds the expanded list with the starting device; each append leaves a trailing
            ' empty slot, so UBound always points one past the last filled entry.
            next_devarray(UBound(next_devarray)) = next_hop_dev

            ReDim Preserve next_devarray(UBound(next_devarray) + 1)


            cmd = New OleDbCommand("SELECT [" + riptbl + "].[next_hop_devname],[" + riptbl + "].[next_hopip],[" + riptbl + "].[next_hopmask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
            cmd.Parameters.AddWithValue("@dev_name", If(next_hop_dev, ""))

            rdr2 = cmd.ExecuteReader()
            ReDim next_devarray1(0)

            Do While rdr2.Read()

                ' Candidates are filled in query order, and the last slot is left empty, so ctr
                ' starts at UBound - 1; it is -1 when the device has no routes, which ends the
                ' search at the first decrement.
                next_devarray1(UBound(next_devarray1)) = rdr2(0)

                ReDim Preserve next_devarray1(UBound(next_devarray1) + 1)
            Loop



            rdr2.Close()


            Dim ctr = UBound(next_devarray1) - 1

            Do
                ' Candidates already in next_devarray were flagged through dev_checked at the
                ' bottom of the loop; for those this block is skipped and ctr only decrements.
                If ctr >= 0 And dev_checked = False Then
                    Dim next_hop As String = next_devarray1(ctr)

                    cmd = New OleDb.OleDbCommand("SELECT [" + riptbl + "].[next_hop_devname],[" + riptbl + "].[next_hopip],[" + riptbl + "].[next_hopmask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
                    cmd.Parameters.AddWithValue("@dev_name", If(next_hop, ""))
                    rdr2 = cmd.ExecuteReader()

                    next_router_check = False
                    Do While rdr2.Read()

                        Dim next_devinfo As String = rdr2(0)
                        cmd = New OleDb.OleDbCommand("SELECT dev_index FROM  device where Device_Name = ? ", con)
                        cmd.Parameters.AddWithValue("@Device_Name", next_devinfo)
                        rdr3 = cmd.ExecuteReader()
                        ' devind is not reset between rows, so when a next hop is absent from the
                        ' device table the previous row's index is kept, or 0 if there is none
                        ' yet.
                        rdr3.Read()

                        If rdr3.HasRows Then
                            devind = rdr3(0)

                        End If

                        rdr3.Close()


                        If devind = 1 And next_devinfo <> "UA" And next_devinfo <> "NA" Then


                            next_router_check = True
                            ' Setting ctr to 0 makes the decrement below drop it to -1, ending the
                            ' outer loop after the first such device, while Exit Do below leaves
                            ' the row loop.
                            ctr = 0
                            master_ip = rdr2(1)
                            master_mask = rdr2(2)

                            cmd = New OleDb.OleDbCommand("SELECT * FROM  eth_iplist  ", con)
                            rdr3 = cmd.ExecuteReader()
                            ' Unlike insert_etheriplist_table_notrouter, the duplicate flag is
                            ' cleared before each scan.
                            counter_repeatip = False
                            Do While rdr3.Read()

                                masterroutip = rdr3(0)
                                subip = rdr3(1)
                                If master_ip = masterroutip And master_ip <> "UA" And master_ip <> "NA" And sub_ip = subip And sub_ip <> "UA" And sub_ip <> "NA" Then
                                    counter_repeatip = True
                                    Exit Do
                                End If
                            Loop
                            rdr3.Close()

                            If master_ip <> "UA" And master_mask <> "UA" Then
                                iparray1 = Split(master_ip, ".")

                                routmaskarray1 = Split(master_mask, ".")
                                comparestartip = iparray1(0) And routmaskarray1(0)
                                For ctr5 = 1 To 3

                                    comparestartip = comparestartip & "." & (iparray1(ctr5) And routmaskarray1(ctr5))
                                Next

                                If sub_ip <> "UA" And sub_ip <> "Unassigned" And sub_mask <> "UA" And sub_mask <> "Unassigned" Then
                                    subiparray = Split(sub_ip, ".")
                                    submaskarray = Split(sub_mask, ".")
                                    subipincrement = subiparray(0) And submaskarray(0)
                                    For ctr5 = 1 To 3
                                        subipincrement = subipincrement & "." & (subiparray(ctr5) And submaskarray(ctr5))
                                    Next
                                    nextiproutcheck = False
                                    If StrComp(comparestartip, subipincrement, vbTextCompare) = 0 Then
                                        nextiproutcheck = True


                                    End If

                                    If counter_repeatip = False And master_ip <> "UA" And master_ip <> "NA" And sub_ip <> "UA" And sub_ip <> "NA" And
                                            nextiproutcheck = True Then
                                        Dim strQuery1 As String = "INSERT INTO eth_iplist (master_ip,sub_ip) VALUES (?,?)"
                                        cmd = New OleDb.OleDbCommand(strQuery1, con)
                                        cmd.Parameters.AddWithValue("@master_ip", master_ip)
                                        cmd.Parameters.AddWithValue("@sub_ip", sub_ip)
                                        cmd.ExecuteNonQuery()


                                    End If
                                End If

                            End If
                            Exit Do
                        End If
                    Loop

                    rdr2.Close()
                    ' No next hop of this candidate qualified, so it is recorded as expanded and
                    ' its own next hops are appended to the candidates. ctr is set to the trailing
                    ' slot, so the decrement moves to the newest candidate: with A's hops [B, C],
                    ' C is tried first, and if C's hop D is appended, D comes next, then B.
                    If next_router_check = False Then
                        cmd = New OleDb.OleDbCommand("SELECT [" + riptbl + "].[next_hop_devname],[" + riptbl + "].[next_hopip],[" + riptbl + "].[next_hopmask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
                        cmd.Parameters.AddWithValue("@dev_name", If(next_hop, ""))
                        rdr2 = cmd.ExecuteReader()

                        next_devarray(UBound(next_devarray)) = next_hop
                        ReDim Preserve next_devarray(UBound(next_devarray) + 1)
                        Do While rdr2.Read()
                            next_devarray1(UBound(next_devarray1)) = rdr2(0)

                            ReDim Preserve next_devarray1(UBound(next_devarray1) + 1)
                        Loop
                        rdr2.Close()
                        ctr = UBound(next_devarray1)

                    End If
                End If
                ctr = ctr - 1
                If ctr < 0 Then
                    Exit Do
                End If
                dev_checked = False
                ' Compares the next candidate against every expanded device, including the
                ' trailing empty slot; a match sets dev_checked, so the top of the loop passes
                ' that candidate without querying it.
                For i = 0 To UBound(next_devarray) Step 1
                    If next_devarray1(ctr) = next_devarray(i) Then
                        dev_checked = True
                        Exit For
                    End If
                Next


            Loop
        End If

    End Sub

    ''' <summary>
    ''' Applies the same subnet test to a pair supplied directly; here the duplicate scan compares
    ''' the pair without the UA/NA exclusions.
    ''' </summary>
    Private Sub insert_etheriplist_table(master_ip As String, sub_ip As String, master_mask As String, sub_mask As String)

        Dim cmd As OleDbCommand
        Dim rdr2 As OleDbDataReader

        Dim iparray1(), routmaskarray1() As String
        Dim masterroutip As String
        Dim subiparray(), submaskarray() As String
        ' Initialised to "" so that when the sub address or mask is a UA/Unassigned placeholder,
        ' the comparison below fails against the master's non-empty network string and nothing is
        ' inserted.
        Dim subipincrement As String = ""
        Dim comparestartip, subip As String
        Dim nextiproutcheck As Boolean


        Dim counter_repeatip As Boolean = False
        cmd = New OleDb.OleDbCommand("SELECT * FROM  eth_iplist  ", con)
        rdr2 = cmd.ExecuteReader()
        Do While rdr2.Read()

            masterroutip = rdr2(0)
            subip = rdr2(1)
            If master_ip = masterroutip And sub_ip = subip Then
                counter_repeatip = True
                Exit Do
            End If
        Loop
        rdr2.Close()

        If master_ip <> "UA" And master_mask <> "UA" Then
            iparray1 = Split(master_ip, ".")

            routmaskarray1 = Split(master_mask, ".")
            comparestartip = iparray1(0) And routmaskarray1(0)
            For ctr3 = 1 To 3

                comparestartip = comparestartip & "." & (iparray1(ctr3) And routmaskarray1(ctr3))
            Next

            If sub_ip <> "UA" And sub_ip <> "Unassigned" And sub_mask <> "UA" And sub_mask <> "Unassigned" Then
                subiparray = Split(sub_ip, ".")
                submaskarray = Split(sub_mask, ".")
                subipincrement = subiparray(0) And submaskarray(0)
                For ctr4 = 1 To 3
                    subipincrement = subipincrement & "." & (subiparray(ctr4) And submaskarray(ctr4))
                Next
            End If
            nextiproutcheck = False
            If StrComp(comparestartip, subipincrement, vbTextCompare) = 0 Then
                nextiproutcheck = True


            End If

            If counter_repeatip = False And master_ip <> "UA" And master_ip <> "NA" And sub_ip <> "UA" And sub_ip <> "NA" And
                    nextiproutcheck = True Then
                Dim strQuery3 As String = "INSERT INTO eth_iplist (master_ip,sub_ip) VALUES (?,?)"
                cmd = New OleDb.OleDbCommand(strQuery3, con)
                cmd.Parameters.AddWithValue("@master_ip", master_ip)
                cmd.Parameters.AddWithValue("@sub_ip", sub_ip)
                cmd.ExecuteNonQuery()


            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the dev_index of the first device row named next_dev_name, or 0 when no row matches;
    ''' Nothing is looked up as "".
    ''' </summary>
    Private Function find_devind_fornexthopdev(ByVal next_dev_name As String) As Integer
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim devind As Integer = 0
        cmd = New OleDb.OleDbCommand("SELECT dev_index FROM  device where Device_Name = ? ", con)
        cmd.Parameters.AddWithValue("@Device_Name", If(next_dev_name, ""))
        rdr = cmd.ExecuteReader()
        If rdr.HasRows Then
            rdr.Read()
            devind = rdr(0)

        End If
        rdr.Close()
        Return devind
    End Function

    ''' <summary>
    ''' The configuration-variable table holds one column per device. The value comes from the
    ''' column named dev_name in the first FastEthernet1_ip_address row, and is "" when no row or
    ''' column matches; the GoTo leaves both loops at the first hit.
    ''' </summary>
    Private Function fetch_ipaddressfor_devind2(ByVal dev_name As String) As String

        Dim daT2 As OleDbDataAdapter
        Dim dt20 As New DataTable
        Dim ipaddress_value1 As String = ""
        Dim rdrstring1 As String
        daT2 = New OleDbDataAdapter("SELECT * from " + rvblestble + " where Config_Variable = 'FastEthernet1_ip_address' ", con)
        daT2.Fill(dt20)

        For Each row As DataRow In dt20.Rows
            For Each col As DataColumn In dt20.Columns
                If col.ColumnName = dev_name Then
                    rdrstring1 = row.Item(col)
                    ipaddress_value1 = rdrstring1
                    GoTo label
                End If
            Next
        Next
label:
        fetch_ipaddressfor_devind2 = ipaddress_value1
    End Function

    ''' <summary>
    ''' Same column-per-device lookup as fetch_ipaddressfor_devind2, taken from the
    ''' FastEthernet1_dec_mask row.
    ''' </summary>
    Private Function fetch_subnetmaskfor_devind2(ByVal dev_name As String) As String

        Dim daT2 As OleDbDataAdapter
        Dim dt20 As New DataTable
        Dim subnetmask_value1 As String = ""
        Dim rdrstring1 As String
        daT2 = New OleDbDataAdapter("SELECT * from " + rvblestble + " where Config_Variable = 'FastEthernet1_dec_mask' or Config_Variable = 'FastEthernet1_dec_mask' ", con)
        daT2.Fill(dt20)

        For Each row As DataRow In dt20.Rows
            For Each col As DataColumn In dt20.Columns
                If col.ColumnName = dev_name Then
                    rdrstring1 = row.Item(col)
                    subnetmask_value1 = rdrstring1
                    GoTo label
                End If
            Next
        Next
label:
        fetch_subnetmaskfor_devind2 = subnetmask_value1
    End Function
    ''' <summary>
    ''' Returns True when ip_address is found in any of three places: the routing IP table under
    ''' another device or interface, the FastEthernet1 address row of the configuration-variable
    ''' table under a column other than deviceused, or the subint_ip column of the frame map table.
    ''' </summary>
    Public Function check_iprepeat(ByVal ip_address As String, ByVal dev As String, ByVal int_type As String) As Boolean

        Dim cmd As OleDbCommand
        Dim daT1 As OleDbDataAdapter
        Dim rdrstring1 As String
        Dim rdr2 As OleDbDataReader

        Dim dt9 As New DataTable
        Dim counter_ip1, counter_ip2 As Boolean
        Dim counter_ctr As Integer
        cmd = New OleDb.OleDbCommand("SELECT [" + rdevtble + "].[dev_name], [" + riptbl + "].[ip],[" + riptbl + "].[int_name] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where ip = ? ", con)
        cmd.Parameters.AddWithValue("@ip", If(ip_address, ""))
        rdr2 = cmd.ExecuteReader()

        '''Count the number of rows in the ip table to determine whether an ip address was previously allocated
        counter_ctr = 0
        Do While rdr2.Read()

            ' A row counts unless it belongs to dev on the interface named by interface_type,
            ' compared ignoring case, so an address's own entry does not flag itself; one row for
            ' dev on that interface gives 0, one row for another device gives 1.
            If rdr2(0) <> dev Or Not (StrComp(rdr2(2), interface_type, vbTextCompare) = 0) Then
                counter_ctr = counter_ctr + 1
            End If
        Loop

        rdr2.Close()


        daT1 = New OleDbDataAdapter("SELECT * from " + rvblestble + " where Config_Variable = 'FastEthernet1_ip_address' ", con)
        daT1.Fill(dt9)
        counter_ip1 = False
        For Each row As DataRow In dt9.Rows
            For Each col As DataColumn In dt9.Columns
                ' Every column is checked, including the variable-name column, and a match also
                ' needs the column name to differ from deviceused, ignoring case.
                rdrstring1 = row.Item(col)
                If rdrstring1 = ip_address And StrComp(col.ColumnName, deviceused, vbTextCompare) <> 0 Then
                    counter_ip1 = True
                    GoTo label
                End If
            Next
        Next
label:
        cmd = New OleDbCommand("SELECT subint_ip from " + frmaptble + " ", con)
        rdr2 = cmd.ExecuteReader()
        counter_ip2 = False

        Do While rdr2.Read()

            If rdr2(0) = ip_address Then
                counter_ip2 = True
                Exit Do
            End If
        Loop
        rdr2.Close()

        ' Any one of the three sources is enough; False is returned only when all three find
        ' nothing.
        If (counter_ctr >= 1 Or counter_ip1 = True) Or counter_ip2 = True Then
            check_iprepeat = True
        Else
            check_iprepeat = False
        End If

    End Function

    ''' <summary>
    ''' Writes the module-level routvalues into the frame map row keyed by ref = frame_ip_index and
    ''' the module-level subint_num, each value going to the column named in routvbles at the
    ''' current counter.
    ''' </summary>
    Private Sub update_frame_map_table(frame_ip_index As Integer, routvbles() As String, routlen As Integer)
        Dim cmd As OleDbCommand
        Dim routvblewithcounter As String
        Dim counter As Integer = 0
        Dim routvaluesctr As Integer = 0

        ' counter runs from 0 to routlen inclusive, so routvbles needs routlen + 1 entries.
        ' routvaluesctr advances only after a write, so once an empty value is reached it is seen
        ' on every later pass; with values a, "", b, only the first column is updated.
        For counter = 0 To routlen
            If routvalues(routvaluesctr) <> "" Then
                routvblewithcounter = routvbles(counter)
                ' The column name is spliced into the SQL text, while the value and both keys are
                ' bound as positional ? parameters in the order they are added.
                Dim strQuery As String = "UPDATE " & frmaptble & " SET " & routvblewithcounter & "  = ? where ref = ? and subint_num = ?"
                cmd = New OleDb.OleDbCommand(strQuery, con)
                cmd.Parameters.AddWithValue("@value", routvalues(routvaluesctr))
                cmd.Parameters.AddWithValue("@ref", frame_ip_index)
                cmd.Parameters.AddWithValue("@subint_num", If(subint_num, ""))
                cmd.ExecuteNonQuery()

                routvaluesctr = routvaluesctr + 1
            End If


        Next

    End Sub

End Module
