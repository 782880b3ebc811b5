' Turns parsed router commands into OleDb database changes: clearing an interface address,
' deleting access lists, storing static routes, and adding or removing NAT pools, static mappings
' and inside/outside interface roles. Nearly every method first resolves the current device name
' to its numeric dev_no and then concatenates that number into later statements as the ref/dev_ref
' filter. The two condfor_ methods read the module-level scmds and query_rec and dispatch to a
' pool or a map method depending on where the word "pool" sits. Interface changes are written to
' riptbl, osiptbl and eiiptbl alike, and NAT changes end by setting nat_status on the device's
' tbl_nat_dev row. All methods share the module's open connection con and state such as
' deviceused, prompt, interface_type, ipaddarr and dev_used_ind.
Imports System.Data.OleDb
Imports System.Management


Partial Module modcon

    ''' <summary>
    ''' Unassigns the address of interface int_type on device rout_dev. It looks up the device
    ''' number, reads the interface's current IP, frees that IP in ipaddarr, marks ip/mask 'UA' in
    ''' four interface tables, clears the next-hop fields on the linked neighbour's interface, and
    ''' deletes the matching eth_iplist rows.
    ''' </summary>
    Private Sub rout_ipremove(ByVal rout_dev As String, ByVal int_type As String)

        Dim bc_my_cmd As OleDbCommand
        Dim dev_ref As Integer
        Dim bc_reader As OleDbDataReader
        Dim strout As String
        Dim ar_count As Integer
        Dim next_hop_ip_int As String
        Dim next_hop_int As String

        ' If no interface row is found, strout stays "", so the ipaddarr loop can only match a
        ' slot that is already blank, and the eth_iplist deletes compare against "".
        strout = ""
        next_hop_ip_int = ""
        next_hop_int = ""

        bc_my_cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        bc_my_cmd.Parameters.AddWithValue("@dev_name", If(rout_dev, ""))
        bc_reader = bc_my_cmd.ExecuteReader

        ' The first column of the device row is taken as its number; if the name is not found,
        ' dev_ref keeps its default 0 and every later statement filters on ref = 0.
        If bc_reader.HasRows = True Then
            bc_reader.Read()
            dev_ref = bc_reader(0)
        End If
        bc_reader.Close()


        ' The address has to be read here, before the UPDATEs below overwrite it with 'UA';
        ' reading it afterwards would free 'UA' instead of the real address.
        bc_my_cmd = New OleDbCommand("SELECT * from " & riptbl & " where int_name = ? and ref = " & dev_ref & "   ", con)
        bc_my_cmd.Parameters.AddWithValue("@int_name", If(int_type, ""))
        bc_reader = bc_my_cmd.ExecuteReader

        If bc_reader.HasRows = True Then
            bc_reader.Read()
            strout = bc_reader(3) 'ip address
        End If
        bc_reader.Close()

        ' Blanks only the first slot holding this address (Exit For), so the address becomes
        ' available again in the shared pool while any duplicate entries stay.
        For ar_count = 0 To UBound(ipaddarr)
            If ipaddarr(ar_count) = strout Then
                ipaddarr(ar_count) = ""
                Exit For

            End If
        Next

        ' 'UA' is the marker this code uses for an unassigned value; the next-hop check below
        ' tests for the same string.
        bc_my_cmd = New OleDbCommand("UPDATE " & riptbl & " SET  ip  = 'UA' ,mask  = 'UA' where int_name = ? and ref = " & dev_ref, con)
        bc_my_cmd.Parameters.AddWithValue("@int_name", If(int_type, ""))
        bc_my_cmd.ExecuteNonQuery()
        bc_my_cmd = New OleDbCommand("UPDATE " & osiptbl & " SET  ip  = 'UA' ,mask  = 'UA' where int_name = ? and ref = " & dev_ref, con)
        bc_my_cmd.Parameters.AddWithValue("@int_name", If(int_type, ""))
        bc_my_cmd.ExecuteNonQuery()
        bc_my_cmd = New OleDbCommand("UPDATE " & eiiptbl & " SET  ip  = 'UA' ,mask  = 'UA' where int_name = ? and ref = " & dev_ref, con)
        bc_my_cmd.Parameters.AddWithValue("@int_name", If(int_type, ""))
        bc_my_cmd.ExecuteNonQuery()


        ' int_det is a fixed table name with its own column names (ip_address/mask_address),
        ' unlike the three table-name variables above.
        bc_my_cmd = New OleDbCommand("UPDATE int_det SET  ip_address  = 'UA' ,mask_address  = 'UA' where int_name = ? and ref = " & dev_ref, con)
        bc_my_cmd.Parameters.AddWithValue("@int_name", If(int_type, ""))
        bc_my_cmd.ExecuteNonQuery()

        ' The row is read again after the updates, which leave columns 5 and 6 alone; column 5 is
        ' then used as a device name and column 6 as that device's interface name.
        bc_my_cmd = New OleDbCommand("SELECT * from " & riptbl & " where int_name = ? and ref = " & dev_ref, con)
        bc_my_cmd.Parameters.AddWithValue("@int_name", If(int_type, ""))
        bc_reader = bc_my_cmd.ExecuteReader

        If bc_reader.HasRows = True Then
            bc_reader.Read()
            next_hop_ip_int = bc_reader(5)
            next_hop_int = bc_reader(6)
        End If
        bc_reader.Close()

        ' Only a real link is followed: an empty or 'UA' neighbour name skips the neighbour
        ' clean-up completely.
        If next_hop_ip_int <> "" And next_hop_ip_int <> "UA" Then
            bc_my_cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
            bc_my_cmd.Parameters.AddWithValue("@dev_name", next_hop_ip_int)
            bc_reader = bc_my_cmd.ExecuteReader
            bc_reader.Read()

            ' dev_ref now holds the neighbour's number, so the updates below act on the far end of
            ' the link, not on rout_dev.
            dev_ref = bc_reader(0)

            If next_hop_int <> "" And next_hop_int <> "UA" Then

                ' The neighbour's interface keeps its own address; only next_hopip/next_hopmask,
                ' which pointed at the removed address, become 'UA', in all three interface
                ' tables.
                bc_my_cmd = New OleDbCommand("UPDATE " & riptbl & " SET  next_hopip  = 'UA' ,next_hopmask  = 'UA' where int_name = ? and ref = " & dev_ref, con)
                bc_my_cmd.Parameters.AddWithValue("@int_name", next_hop_int)
                bc_my_cmd.ExecuteNonQuery()
                bc_my_cmd = New OleDbCommand("UPDATE " & osiptbl & " SET  next_hopip  = 'UA' ,next_hopmask  = 'UA' where int_name = ? and ref = " & dev_ref, con)
                bc_my_cmd.Parameters.AddWithValue("@int_name", next_hop_int)
                bc_my_cmd.ExecuteNonQuery()
                bc_my_cmd = New OleDbCommand("UPDATE " & eiiptbl & " SET  next_hopip  = 'UA' ,next_hopmask  = 'UA' where int_name = ? and ref = " & dev_ref, con)
                bc_my_cmd.Parameters.AddWithValue("@int_name", next_hop_int)
                bc_my_cmd.ExecuteNonQuery()

            End If

            bc_reader.Close()

        End If

        ' Exactly one of the two deletes runs: with dev_used_ind = 1 the freed address is removed
        ' where it is master_ip, otherwise where it is sub_ip.
        If dev_used_ind = 1 Then
            bc_my_cmd = New OleDbCommand("DELETE * from eth_iplist where master_ip = ?", con)
            bc_my_cmd.Parameters.AddWithValue("@master_ip", strout)
            bc_my_cmd.ExecuteNonQuery()
        End If

        If dev_used_ind <> 1 Then
            bc_my_cmd = New OleDbCommand("DELETE * from eth_iplist where sub_ip = ?", con)
            bc_my_cmd.Parameters.AddWithValue("@sub_ip", strout)
            bc_my_cmd.ExecuteNonQuery()
        End If
    End Sub



    ''' <summary>
    ''' Deletes a numbered access list of the current device (deviceused). Word 2 of the command is
    ''' the list number, e.g. "no access-list 150" splits to ("no","access-list","150"), giving 150.
    ''' </summary>
    Private Sub del_acc_list(ByVal query_rec As String)

        Dim bcl_my_cmd1 As OleDbCommand
        Dim dev_ref As Integer
        Dim bcl_reader1 As OleDbDataReader

        ' Local array that hides the module-level scmds; it is filled from query_rec below.
        Dim scmds() As String
        Dim acc_list_num As Integer

        bcl_my_cmd1 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        bcl_my_cmd1.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        bcl_reader1 = bcl_my_cmd1.ExecuteReader

        If bcl_reader1.HasRows = True Then
            bcl_reader1.Read()
            dev_ref = bcl_reader1(0)
        End If
        bcl_reader1.Close()


        scmds = Split(query_rec, " ", -1, vbBinaryCompare)
        ' The string word is converted implicitly to Integer, so a non-numeric word 2 raises a
        ' conversion error.
        acc_list_num = scmds(2)
        ' 1–99 deletes from access_list and 100–199 from Ext_Aclist; a number outside both ranges
        ' deletes nothing. For 150 the second branch runs.
        If acc_list_num >= 1 And acc_list_num <= 99 Then
            bcl_my_cmd1 = New OleDbCommand("DELETE * from access_list where accesslist_num = " & acc_list_num & " and ref_devce = " & dev_ref, con)
            bcl_my_cmd1.ExecuteNonQuery()

        ElseIf acc_list_num >= 100 And acc_list_num <= 199 Then
            bcl_my_cmd1 = New OleDbCommand("DELETE * from Ext_Aclist where acl_num = " & acc_list_num & " and ref_device = " & dev_ref, con)
            bcl_my_cmd1.ExecuteNonQuery()
        End If

    End Sub


    Private Sub staticrouteinsert(ByVal sta_query As String)

        Dim rt_my_cmd1 As OleDbCommand
        Dim dev_ref As Integer
        Dim rt_reader1 As OleDbDataReader
        Dim scmds() As String

        rt_my_cmd1 = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        rt_my_cmd1.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        rt_reader1 = rt_my_cmd1.ExecuteReader

        If rt_reader1.HasRows = True Then
            rt_reader1.Read()
            dev_ref = rt_reader1(0)
        End If
        rt_reader1.Close()

        scmds = Split(sta_query, " ", -1, vbBinaryCompare)
        If scmds(2) <> "0.0.0.0" And scmds(3) <> "0.0.0.0" Then

            rt_my_cmd1 = New OleDbCommand("insert into staticroutedet(dest_ipadd,dest_mask,nexthop_ipadd,refdev) values (?,?,?," & dev_ref & ")", con)
            rt_my_cmd1.Parameters.AddWithValue("@dest_ipadd", scmds(2))
            rt_my_cmd1.Parameters.AddWithValue("@dest_mask", scmds(3))
            rt_my_cmd1.Parameters.AddWithValue("@nexthop_ipadd", scmds(4))
            rt_my_cmd1.ExecuteNonQuery()

        End If

    End Sub

    Private Sub condfor_ipnatcommand()

        ' This reads the module-level scmds. "ip nat pool P ..." has "pool" at index 2, and
        ' "ip nat inside source list 1 pool P" has it at index 6. Both indexes are read; scmds
        ' always has 11 slots, blank past the typed words, so a short command does not throw.
        If scmds(2) = "pool" Or scmds(6) = "pool" Then
            ' Both words go through so that nat_pool_insert can tell the two pool forms apart by
            ' which one equals "pool".
            nat_pool_insert(query_rec, scmds(2), scmds(6))
        Else
            ' Here scmds(2) is "inside" or "outside", e.g. "ip nat inside source static ..." or an
            ' interface-level "ip nat outside"; interface_type names the interface for the second
            ' case.
            nat_map_insert(query_rec, scmds(2), interface_type)
        End If

    End Sub

    ''' <summary>
    ''' Same dispatch as condfor_ipnatcommand for the "no" form: the leading "no" moves every word
    ''' one place right, so "pool" is checked at 3 and 7.
    ''' </summary>
    Private Sub condfor_noipnatcommand()

        If scmds(3) = "pool" Or scmds(7) = "pool" Then
            nat_pool_remove(query_rec, scmds(3), scmds(7))
        Else
            nat_map_remove(query_rec, scmds(3), interface_type)
        End If

    End Sub

    ''' <summary>
    ''' Deletes a NAT pool row of the current device and then clears the device's NAT status. The
    ''' device number comes from tbl_nat_dev, not from rdevtble.
    ''' </summary>
    Public Sub nat_pool_remove(ByVal nat_query As String, ByVal cmd_2ndlevel As String, ByVal cmd_6thlevel As String)

        Dim bcn_my_cmd As OleDbCommand
        Dim dev_ref As Integer
        Dim bcn_reader As OleDbDataReader

        Dim scmds() As String
        Dim pool_name As String

        ' Local split of nat_query that hides the module-level scmds.
        scmds = Split(nat_query, " ", -1, vbBinaryCompare)

        bcn_my_cmd = New OleDbCommand("SELECT [" & tbl_nat_dev & "].[dev_no]  FROM " & tbl_nat_dev & " where [" & tbl_nat_dev & "].[dev_name] = ? ", con)
        bcn_my_cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        bcn_reader = bcn_my_cmd.ExecuteReader

        If bcn_reader.HasRows = True Then
            bcn_reader.Read()
            dev_ref = bcn_reader(0)
        End If
        bcn_reader.Close()

        ' The 6th-level form is tested first: "no ip nat inside source list 1 pool P" has P at
        ' index 8, while "no ip nat pool P ..." has it at index 4. Either way every nat_pool row
        ' with that name on the device is deleted.
        If cmd_6thlevel = "pool" Then
            pool_name = scmds(8)
            bcn_my_cmd = New OleDbCommand("delete * FROM nat_pool where pool_name = ? and dev_ref = " & dev_ref, con)
            bcn_my_cmd.Parameters.AddWithValue("@pool_name", pool_name)
            bcn_my_cmd.ExecuteNonQuery()
        ElseIf cmd_2ndlevel = "pool" Then
            pool_name = scmds(4)
            bcn_my_cmd = New OleDbCommand("delete * FROM nat_pool where pool_name = ? and dev_ref = " & dev_ref, con)
            bcn_my_cmd.Parameters.AddWithValue("@pool_name", pool_name)
            bcn_my_cmd.ExecuteNonQuery()
        End If
        ' Runs whichever branch matched, including when neither did, so nat_status becomes 0 after
        ' any call.
        bcn_my_cmd = New OleDbCommand("UPDATE " & tbl_nat_dev & " SET  nat_status  = 0 where dev_no = " & dev_ref, con)
        bcn_my_cmd.ExecuteNonQuery()
    End Sub


    Public Sub nat_map_remove(ByVal nat_query As String, ByVal cmd_type As String, ByVal int_type As String)

        Dim bcn_my_cmd As OleDbCommand
        Dim dev_ref As Integer
        Dim bcn_reader As OleDbDataReader

        Dim access_list_num As String

        Dim scmds() As String
        Dim inside_local As String
        Dim accesslist_temp As Integer
        Dim str_accesslist As String

        If prompt = "(config)#" Then
            scmds = Split(nat_query, " ", -1, vbBinaryCompare)
            inside_local = scmds(6)
            access_list_num = scmds(7)

            accesslist_temp = Val(access_list_num)
            str_accesslist = CStr(accesslist_temp)

            bcn_my_cmd = New OleDbCommand("SELECT [" & tbl_nat_dev & "].[dev_no]  FROM " & tbl_nat_dev & " where [" & tbl_nat_dev & "].[dev_name] = ? ", con)
            bcn_my_cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            bcn_reader = bcn_my_cmd.ExecuteReader

            If bcn_reader.HasRows = True Then
                bcn_reader.Read()
                dev_ref = bcn_reader(0)
            End If
            bcn_reader.Close()
            ' "inside" deletes by inside_local; "outside" matches the same word-6 value against
            ' outside_local. Any other cmd_type deletes nothing.
            If cmd_type = "inside" Then
                bcn_my_cmd = New OleDbCommand("delete from " & tbl_nat_inout & " where inside_local = ? and ref = " & dev_ref, con)
                bcn_my_cmd.Parameters.AddWithValue("@inside_local", inside_local)
                bcn_my_cmd.ExecuteNonQuery()
            ElseIf cmd_type = "outside" Then
                bcn_my_cmd = New OleDbCommand("delete from " & tbl_nat_inout & " where outside_local = ? and ref = " & dev_ref, con)
                bcn_my_cmd.Parameters.AddWithValue("@outside_local", inside_local)
                bcn_my_cmd.ExecuteNonQuery()
            End If

        End If

        ' Runs regardless of prompt; when the prompt is not "(config)#", dev_ref was never looked
        ' up and is 0.
        bcn_my_cmd = New OleDbCommand("UPDATE " & tbl_nat_dev & " SET  nat_status  = 0 where dev_no = " & dev_ref, con)
        bcn_my_cmd.ExecuteNonQuery()
    End Sub


    ''' <summary>
    ''' At the "(config)#" prompt, adds a NAT mapping row from a global command and sets nat_status
    ''' to 1. At any other prompt, marks interface int_type as a NAT inside or outside interface and
    ''' echoes the command into strconsoleres1.
    ''' </summary>
    Public Sub nat_map_insert(ByVal nat_query As String, ByVal cmd_type As String, Optional ByVal int_type As String = "UA")

        Dim bc_my_cmd As OleDbCommand
        Dim dev_ref As Integer
        Dim bc_reader As OleDbDataReader

        Dim access_list_num As Integer

        Dim scmds() As String
        Dim inside_local As String
        Dim inside_global As String

        Dim int_num As String

        If prompt = "(config)#" Then

            ' This device number comes from tbl_nat_dev and is used for the NAT and access_list
            ' tables below.
            bc_my_cmd = New OleDbCommand("SELECT [" & tbl_nat_dev & "].[dev_no]  FROM " & tbl_nat_dev & " where [" & tbl_nat_dev & "].[dev_name] = ? ", con)
            bc_my_cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            bc_reader = bc_my_cmd.ExecuteReader

            If bc_reader.HasRows = True Then
                bc_reader.Read()
                dev_ref = bc_reader(0)
            End If
            bc_reader.Close()

            scmds = Split(nat_query, " ", -1, vbBinaryCompare)

            If scmds(4) = "static" Then

                inside_global = scmds(6)
                inside_local = scmds(5)

                If cmd_type = "inside" Then

                    bc_my_cmd = New OleDbCommand("INSERT INTO " & tbl_nat_inout & " (inside_local,inside_global,ref) VALUES (?,?," & dev_ref & ")", con)
                    bc_my_cmd.Parameters.AddWithValue("@inside_local", inside_local)
                    bc_my_cmd.Parameters.AddWithValue("@inside_global", inside_global)
                    bc_my_cmd.ExecuteNonQuery()

                ElseIf cmd_type = "outside" Then

                    ' An outside mapping stores the same two words in the
                    ' outside_local/outside_global columns.
                    bc_my_cmd = New OleDbCommand("INSERT INTO " & tbl_nat_inout & " (outside_local,outside_global,ref) VALUES (?,?," & dev_ref & ")", con)
                    bc_my_cmd.Parameters.AddWithValue("@outside_local", inside_local)
                    bc_my_cmd.Parameters.AddWithValue("@outside_global", inside_global)
                    bc_my_cmd.ExecuteNonQuery()

                End If

            ElseIf scmds(4) = "list" And scmds(9) = "overload" Then

                access_list_num = scmds(5)
                ' int_type is the interface's int_name as the syntax check matched it, e.g.
                ' "WAN Slot 0/Serial0" for "Serial 0/0".
                int_num = int_type

                ' The list number is concatenated into the SQL. The local address becomes column 1
                ' of the first matching access_list row, or 'UA' if the list has no rows.
                bc_my_cmd = New OleDbCommand("select * from access_list where accesslist_num = " & access_list_num & " and ref_devce = " & dev_ref, con)
                bc_reader = bc_my_cmd.ExecuteReader
                If bc_reader.HasRows = True Then
                    bc_reader.Read()
                    inside_local = bc_reader(1)
                Else
                    inside_local = "UA"
                End If
                bc_reader.Close()

                'to retrieve the ip_address of the interface selected
                bc_my_cmd = New OleDbCommand("SELECT [" & riptbl & "].[ip]  FROM " & rdevtble & " INNER JOIN " & riptbl & " ON " & "[" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] " & "where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[int_name] = ?", con)
                ' The join matches the device by name through rdevtble, so the global address is
                ' the interface's current ip, or 'UA' if the join finds no row.
                bc_my_cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
                bc_my_cmd.Parameters.AddWithValue("@int_name", int_num)
                bc_reader = bc_my_cmd.ExecuteReader

                If bc_reader.HasRows = True Then
                    bc_reader.Read()
                    inside_global = bc_reader(0)
                Else
                    inside_global = "UA"
                End If

                If cmd_type = "inside" Then

                    bc_my_cmd = New OleDbCommand("INSERT INTO " & tbl_nat_inout & " (inside_local,inside_global,ref) VALUES (?,?," & dev_ref & ")", con)
                    bc_my_cmd.Parameters.AddWithValue("@inside_local", inside_local)
                    bc_my_cmd.Parameters.AddWithValue("@inside_global", inside_global)
                    bc_my_cmd.ExecuteNonQuery()

                ElseIf cmd_type = "outside" Then

                    bc_my_cmd = New OleDbCommand("INSERT INTO " & tbl_nat_inout & " (outside_local,outside_global,ref) VALUES (?,?," & dev_ref & ")", con)
                    bc_my_cmd.Parameters.AddWithValue("@outside_local", inside_local)
                    bc_my_cmd.Parameters.AddWithValue("@outside_global", inside_global)
                    bc_my_cmd.ExecuteNonQuery()

                End If

                bc_reader.Close()

            End If
            ' Set after either branch, and also when word 4 matches neither form.
            bc_my_cmd = New OleDbCommand("UPDATE " & tbl_nat_dev & " SET  nat_status  = 1 where dev_no = " & dev_ref, con)
            bc_my_cmd.ExecuteNonQuery()
        Else
            ' For the interface form the number comes from rdevtble, because the three interface
            ' tables are keyed by that device number.
            bc_my_cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
            bc_my_cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            bc_reader = bc_my_cmd.ExecuteReader

            If bc_reader.HasRows = True Then
                bc_reader.Read()
                dev_ref = bc_reader(0)
            End If
            bc_reader.Close()

            If cmd_type = "outside" Then

                ' The inside and outside flags are written as a pair, so each interface is marked
                ' as one role only, in all three tables.
                bc_my_cmd = New OleDbCommand("UPDATE " & riptbl & " SET  nat_outside_int  = 1,nat_inside_int  = 0 where ref = " & dev_ref & " and int_name = ? ", con)
                bc_my_cmd.Parameters.AddWithValue("@int_name", If(int_type, ""))
                bc_my_cmd.ExecuteNonQuery()
                bc_my_cmd = New OleDbCommand("UPDATE " & osiptbl & " SET  nat_outside_int  = 1,nat_inside_int  = 0 where ref = " & dev_ref & " and int_name = ? ", con)
                bc_my_cmd.Parameters.AddWithValue("@int_name", If(int_type, ""))
                bc_my_cmd.ExecuteNonQuery()
                bc_my_cmd = New OleDbCommand("UPDATE " & eiiptbl & " SET  nat_outside_int  = 1,nat_inside_int  = 0 where ref = " & dev_ref & " and int_name = ? ", con)
                bc_my_cmd.Parameters.AddWithValue("@int_name", If(int_type, ""))
                bc_my_cmd.ExecuteNonQuery()
                ' Echoes the command as device name, prompt, interface and "#ip nat outside" on a
                ' new line of the console text.
                strconsoleres1 = strconsoleres1 + vbCrLf + deviceused + prompt + interface_type + "#ip nat outside"
            ElseIf cmd_type = "inside" Then
                bc_my_cmd = New OleDbCommand("UPDATE " & riptbl & " SET  nat_inside_int  = 1,nat_outside_int  = 0 where ref = " & dev_ref & " and int_name = ? ", con)
                bc_my_cmd.Parameters.AddWithValue("@int_name", If(int_type, ""))
                bc_my_cmd.ExecuteNonQuery()
                bc_my_cmd = New OleDbCommand("UPDATE " & osiptbl & " SET  nat_inside_int  = 1,nat_outside_int  = 0 where ref = " & dev_ref & " and int_name = ? ", con)
                bc_my_cmd.Parameters.AddWithValue("@int_name", If(int_type, ""))
                bc_my_cmd.ExecuteNonQuery()
                bc_my_cmd = New OleDbCommand("UPDATE " & eiiptbl & " SET  nat_inside_int  = 1,nat_outside_int  = 0 where ref = " & dev_ref & " and int_name = ? ", con)
                bc_my_cmd.Parameters.AddWithValue("@int_name", If(int_type, ""))
                bc_my_cmd.ExecuteNonQuery()
                strconsoleres1 = strconsoleres1 + vbCrLf + deviceused + prompt + interface_type + "#ip nat inside"
            End If

        End If

    End Sub


    ''' <summary>
    ''' Creates or updates a NAT pool row for the current device and then sets nat_status to 1. An
    ''' existing row with the same pool name and device is updated in place, so repeating the
    ''' command does not add a second row.
    ''' </summary>
    Public Sub nat_pool_insert(ByVal nat_query As String, ByVal cmd_2ndlevel As String, ByVal cmd_6thlevel As String)

        Dim bc_my_cmd As OleDbCommand
        Dim dev_ref As Integer
        Dim bc_reader As OleDbDataReader

        Dim scmds() As String
        Dim pool_name As String

        scmds = Split(nat_query, " ", -1, vbBinaryCompare)
        bc_my_cmd = New OleDbCommand("SELECT [" & tbl_nat_dev & "].[dev_no]  FROM " & tbl_nat_dev & " where [" & tbl_nat_dev & "].[dev_name] = ? ", con)
        bc_my_cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        bc_reader = bc_my_cmd.ExecuteReader

        If bc_reader.HasRows = True Then
            bc_reader.Read()
            dev_ref = bc_reader(0)
        End If
        bc_reader.Close()

        ' "ip nat inside source list 1 pool P" gives list number 1 at index 5 and pool name P at
        ' index 7; only accesslist_num is stored for this form.
        If cmd_6thlevel = "pool" Then

            pool_name = scmds(7)
            bc_my_cmd = New OleDbCommand("SELECT * FROM nat_pool where pool_name = ? and dev_ref = " & dev_ref & " ", con)
            bc_my_cmd.Parameters.AddWithValue("@pool_name", pool_name)
            bc_reader = bc_my_cmd.ExecuteReader

            If bc_reader.HasRows = False Then
                ' The reader has no rows here, so this Read returns False and changes nothing.
                bc_reader.Read()
                bc_my_cmd = New OleDbCommand("INSERT INTO nat_pool(pool_name,accesslist_num,dev_ref) VALUES (?,?," & dev_ref & ")", con)
                bc_my_cmd.Parameters.AddWithValue("@pool_name", pool_name)
                bc_my_cmd.Parameters.AddWithValue("@accesslist_num", scmds(5))
                bc_my_cmd.ExecuteNonQuery()
            Else
                ' OleDb binds ? markers by position, not by name, so the parameters must be added
                ' in SQL order: accesslist_num first, then pool_name.
                bc_my_cmd = New OleDbCommand("UPDATE nat_pool SET accesslist_num  = ? where pool_name = ? and dev_ref = " & dev_ref, con)
                bc_my_cmd.Parameters.AddWithValue("@accesslist_num", scmds(5))
                bc_my_cmd.Parameters.AddWithValue("@pool_name", pool_name)
                bc_my_cmd.ExecuteNonQuery()
            End If


            bc_reader.Close()

        ElseIf cmd_2ndlevel = "pool" Then

            pool_name = scmds(3)
            bc_my_cmd = New OleDbCommand("SELECT * FROM nat_pool where pool_name = ? and dev_ref = " & dev_ref & " ", con)
            bc_my_cmd.Parameters.AddWithValue("@pool_name", pool_name)
            bc_reader = bc_my_cmd.ExecuteReader

            If bc_reader.HasRows = False Then
                bc_reader.Read()
                bc_my_cmd = New OleDbCommand("INSERT INTO nat_pool(pool_name,beg_in_global,end_in_global,subnet_mask,dev_ref) VALUES (?,?,?,?," & dev_ref & ")", con)
                bc_my_cmd.Parameters.AddWithValue("@pool_name", pool_name)
                bc_my_cmd.Parameters.AddWithValue("@beg_in_global", scmds(4))
                bc_my_cmd.Parameters.AddWithValue("@end_in_global", scmds(5))
                bc_my_cmd.Parameters.AddWithValue("@subnet_mask", scmds(7))
                bc_my_cmd.ExecuteNonQuery()
            Else
                ' Same positional binding as above: the three values in SET order, then pool_name
                ' for the WHERE clause.
                bc_my_cmd = New OleDbCommand("UPDATE nat_pool SET beg_in_global = ?, end_in_global = ? ,subnet_mask = ? where pool_name = ? and dev_ref = " & dev_ref, con)
                bc_my_cmd.Parameters.AddWithValue("@beg_in_global", scmds(4))
                bc_my_cmd.Parameters.AddWithValue("@end_in_global", scmds(5))
                bc_my_cmd.Parameters.AddWithValue("@subnet_mask", scmds(7))
                bc_my_cmd.Parameters.AddWithValue("@pool_name", pool_name)
                bc_my_cmd.ExecuteNonQuery()
            End If
        End If

        ' Set whichever pool branch ran, including when neither matched.
        bc_my_cmd = New OleDbCommand("UPDATE " & tbl_nat_dev & " SET  nat_status  = 1 where dev_no = " & dev_ref, con)
        bc_my_cmd.ExecuteNonQuery()

    End Sub


End Module
