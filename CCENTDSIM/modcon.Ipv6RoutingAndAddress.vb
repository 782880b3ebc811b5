' Applies parsed IPv6 configuration commands for the current device to the OleDb database through
' the shared connection con. Each routine first resolves the device's ref key from the table named
' in rdevtble. It then splits the command text on single spaces and updates or inserts rows in
' IPV_Info and the EIGRP, OSPFv3 and RIP tables, keyed by that ref and, where relevant, by the
' current interface_type. ipv6addr_add stores an interface address and copies it into the linked
' peer interface's next-hop fields. It then refreshes link-local data and the ipv6_eth_iplist
' master/sub pairs, which use check_samesubnet_foripv6 to match prefixes. The routines read module
' state such as deviceused, interface_type, prflen and dev_used_ind, and report rejections through
' response.
Option Strict Off
Option Explicit On
Imports System.Management
Imports System.Data.OleDb
Partial Module modcon

    ''' <summary>
    ''' Dispatches on token positions rather than a full parse. "ipv6 eigrp 10" (second token eigrp)
    ''' binds the current interface to AS 10, "router-id X" sets the router ID, and "no shutdown"
    ''' sets shut_down. "ipv6 router eigrp 10" (four or more tokens) renumbers every EIGRP row of
    ''' the device. A single-token line matches nothing.
    ''' </summary>
    Private Sub update_ipv6_eigrpinfo(queryrec As String)
        Dim cmd As OleDbCommand
        Dim vrouter_ref As Integer
        Dim reader As OleDbDataReader
        Dim eigrp_num As Integer
        Dim route_rec() As String

        ' Column 0 of the device row is taken as the ref key used by every later query; if no row
        ' matches, vrouter_ref keeps its default 0 and the statements below target ref=0.
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        ' If(..., "") sends an empty string in place of Nothing, so the parameter always carries a
        ' string.
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        reader = cmd.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()
            vrouter_ref = reader(0)

        End If
        reader.Close()

        route_rec = Split(queryrec, " ")
        If UBound(route_rec) > 0 Then

            If route_rec(1) = "eigrp" Then
                ' With Option Strict Off the token converts implicitly, so a non-numeric AS number
                ' raises an InvalidCastException before any row is written.
                eigrp_num = route_rec(2)

                ' Marks the interface's routing protocol as 'e'; the RIP and OSPF handlers below
                ' write 'r' and 'o' to the same column.
                cmd = New OleDbCommand("update IPV_info set nw_protocol ='e' where ref=" & vrouter_ref & " and int_name=?", con)
                cmd.Parameters.AddWithValue("?", If(interface_type, ""))
                cmd.ExecuteNonQuery()

                cmd = New OleDbCommand("select eigrp_num from IPV6_eigrp_info where int_name=? and ref=" & vrouter_ref, con)
                cmd.Parameters.AddWithValue("?", If(interface_type, ""))
                reader = cmd.ExecuteReader

                ' Upsert: an existing row for this interface and device gets the new AS number,
                ' otherwise one row is inserted, so repeating the command keeps one row per
                ' interface.
                If reader.HasRows = True Then
                    cmd = New OleDbCommand("update IPV6_eigrp_info set eigrp_num=" & eigrp_num & " where int_name=? and ref=" & vrouter_ref, con)
                    cmd.Parameters.AddWithValue("?", If(interface_type, ""))
                    cmd.ExecuteNonQuery()
                Else

                    cmd = New OleDbCommand("insert into IPV6_eigrp_info(int_name,eigrp_num,ref) values(?," & eigrp_num & "," & vrouter_ref & ")", con)
                    cmd.Parameters.AddWithValue("?", If(interface_type, ""))
                    cmd.ExecuteNonQuery()

                End If
                reader.Close()

            ElseIf route_rec(0) = "router-id" Then
                ' The router ID is written to every EIGRP and OSPFv3 row of this device.
                cmd = New OleDbCommand("update IPV6_eigrp_info set router_id =? where ref=" & vrouter_ref, con)
                cmd.Parameters.AddWithValue("?", route_rec(1))
                cmd.ExecuteNonQuery()

                cmd = New OleDbCommand("update IPV6_OSPF_Info set router_id=? where ref=" & vrouter_ref, con)
                cmd.Parameters.AddWithValue("?", route_rec(1))
                cmd.ExecuteNonQuery()


            ElseIf route_rec(0) = "no" And route_rec(1) = "shutdown" Then
                ' Applies to every EIGRP row of the device, not only the current interface.
                cmd = New OleDbCommand("update IPV6_eigrp_info set shut_down =1 where ref=" & vrouter_ref, con)
                cmd.ExecuteNonQuery()


            ElseIf UBound(route_rec) > 2 Then

                ' Reached only when the earlier checks fail and there are at least four tokens;
                ' "ipv6 router eigrp 20" gives UBound 3 and eigrp_num 20, which overwrites the AS
                ' number on all of the device's rows.
                If route_rec(1) = "router" And route_rec(2) = "eigrp" Then
                    eigrp_num = route_rec(3)
                    cmd = New OleDbCommand("update IPV6_eigrp_info set eigrp_num=" & eigrp_num & " where ref=" & vrouter_ref, con)
                    cmd.ExecuteNonQuery()
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles RIP process sub-commands. The process name is read first from IPV6_riprouter_info
    ''' for this device, taking the first row returned. When none exists, ripname stays empty and
    ''' the updates match rip_name=''.
    ''' </summary>
    Private Sub update_ipv6_riprouterinfo(queryrec As String)
        Dim rip_rec() As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim vrouter_ref As Integer
        Dim garbage_collectiontimer, holddowntimer, timeouttimer, updatetimer, maxpathnum As Integer
        Dim ripname As String
        ripname = ""


        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        reader = cmd.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()
            vrouter_ref = reader(0)

        End If
        reader.Close()


        cmd = New OleDbCommand("select rip_name from IPV6_riprouter_info where ref=" & vrouter_ref, con)
        reader = cmd.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()
            ripname = reader(0)
        End If

        reader.Close()

        rip_rec = Split(queryrec, " ")
        If UBound(rip_rec) > 0 Then
            If rip_rec(0) = "maximum-paths" Then
                maxpathnum = rip_rec(1)
                ' Numeric values are concatenated into the SQL as integers, while the process name
                ' travels as the single positional parameter.
                cmd = New OleDbCommand("update IPV6_riprouter_info set maximum_path=" & maxpathnum & " where ref=" & vrouter_ref & " and rip_name=?", con)
                cmd.Parameters.AddWithValue("?", ripname)
                cmd.ExecuteNonQuery()
            ElseIf rip_rec(0) = "timers" Then
                ' Tokens are positional: "timers 30 180 0 120" sets update 30, timeout 180,
                ' hold-down 0 and garbage collection 120, so the line needs all four values after
                ' the keyword.
                updatetimer = rip_rec(1)
                timeouttimer = rip_rec(2)
                holddowntimer = rip_rec(3)
                garbage_collectiontimer = rip_rec(4)
                cmd = New OleDbCommand("update IPV6_riprouter_info set update_timer=" & updatetimer & ", time_outs=" & timeouttimer & ",hold_down=" & holddowntimer & ",garbage_collection=" & garbage_collectiontimer & " where ref=" & vrouter_ref & " and rip_name=?", con)
                cmd.Parameters.AddWithValue("?", ripname)
                cmd.ExecuteNonQuery()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Handles "ipv6 ospf &lt;process&gt; area &lt;area&gt;" on an interface and "ipv6 router ospf
    ''' &lt;process&gt;" globally. For "ipv6 ospf 1 area 0", proc_id 1 comes from index 2 and area 0
    ''' from index 4; the word at index 3 is not checked.
    ''' </summary>
    Private Sub update_ipv6_ospfinfo(queryrec As String)
        Dim ospf_rec() As String
        Dim cmd As OleDbCommand
        Dim vrouter_ref As Integer
        Dim reader As OleDbDataReader
        Dim proc_id As Integer

        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        reader = cmd.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()
            vrouter_ref = reader(0)

        End If
        reader.Close()

        ospf_rec = Split(queryrec, " ")
        If UBound(ospf_rec) > 0 Then

            If ospf_rec(1) = "ospf" Then
                proc_id = ospf_rec(2)

                Dim ospfarea As Integer
                ospfarea = ospf_rec(4)

                cmd = New OleDbCommand("update IPV_info set nw_protocol ='o' where ref=" & vrouter_ref & " and int_name=?", con)
                cmd.Parameters.AddWithValue("?", If(interface_type, ""))
                cmd.ExecuteNonQuery()

                ' A new row is inserted on each call with no existing-row check, unlike the EIGRP
                ' and RIP interface handlers, which update a row when one is present.
                cmd = New OleDbCommand("insert into IPV6_OSPF_Info(int_name,int_area_num,proc_id,ref) values(?," & ospfarea & "," & proc_id & "," & vrouter_ref & ")", con)
                cmd.Parameters.AddWithValue("?", If(interface_type, ""))
                cmd.ExecuteNonQuery()

            ElseIf ospf_rec(1) = "router" And ospf_rec(2) = "ospf" Then
                proc_id = ospf_rec(3)
                ' Renumbers every OSPFv3 row of the device to the new process ID.
                cmd = New OleDbCommand("update IPV6_OSPF_Info set proc_id=" & proc_id & " where ref=" & vrouter_ref & "", con)
                cmd.ExecuteNonQuery()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles "ipv6 rip &lt;name&gt; enable" on an interface (name at index 2) and "ipv6 router
    ''' rip &lt;name&gt;" globally (name at index 3). The router form inserts the process row that
    ''' update_ipv6_riprouterinfo later looks up.
    ''' </summary>
    Private Sub update_ipv6_ripinfo(queryrec As String)
        Dim cmd As OleDbCommand
        Dim vrouter_ref As Integer
        Dim reader As OleDbDataReader
        Dim rip_rec() As String
        Dim ripname As String

        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        reader = cmd.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()
            vrouter_ref = reader(0)

        End If
        reader.Close()

        rip_rec = Split(queryrec, " ")
        If UBound(rip_rec) > 0 Then
            If rip_rec(1) = "rip" Then

                cmd = New OleDbCommand("update IPV_info set nw_protocol ='r' where ref=" & vrouter_ref & " and int_name=?", con)
                cmd.Parameters.AddWithValue("?", If(interface_type, ""))
                cmd.ExecuteNonQuery()
                ripname = rip_rec(2)

                cmd = New OleDbCommand("select rip_name from IPV6_rip_info where ref=" & vrouter_ref & " and int_name=?", con)
                cmd.Parameters.AddWithValue("?", If(interface_type, ""))
                reader = cmd.ExecuteReader
                If reader.HasRows = True Then
                    ' OleDb binds ? placeholders by position, not name, so the AddWithValue calls
                    ' follow placeholder order: name then interface here, interface then name in
                    ' the insert below.
                    cmd = New OleDbCommand("update IPV6_rip_info set rip_name=? where int_name=? and ref=" & vrouter_ref, con)
                    cmd.Parameters.AddWithValue("?", ripname)
                    cmd.Parameters.AddWithValue("?", If(interface_type, ""))
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("insert into IPV6_rip_info(int_name,rip_name,ref) values(?,?," & vrouter_ref & ")", con)
                    cmd.Parameters.AddWithValue("?", If(interface_type, ""))
                    cmd.Parameters.AddWithValue("?", ripname)
                    cmd.ExecuteNonQuery()
                End If
                reader.Close()

            ElseIf rip_rec(1) = "router" And rip_rec(2) = "rip" Then

                ripname = rip_rec(3)
                ' Inserted on every call without checking for an existing process of the same
                ' name.
                cmd = New OleDbCommand("insert into IPV6_riprouter_info(rip_name,ref) values(?," & vrouter_ref & ")", con)
                cmd.Parameters.AddWithValue("?", ripname)
                cmd.ExecuteNonQuery()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Assigns an IPv6 address to the current interface. It rejects an interface that already holds
    ''' a DHCP address. It accepts either a four-group prefix, which gets a generated interface ID,
    ''' or a full eight-group address, which must not already exist in IPV_Info. Other group counts,
    ''' such as compressed :: forms, leave intid empty so no address is stored, yet the two refresh
    ''' calls at the end still run.
    ''' </summary>
    Private Sub ipv6addr_add(straddr As String)
        Dim cmd As OleDbCommand
        Dim vrouter_ref, int_ind As Integer
        Dim intid As String
        intid = ""
        Dim reader As OleDbDataReader
        Dim rlnk_dev, rlnk_int As String
        Dim intentrec As String = ""
        rlnk_dev = ""
        rlnk_int = ""
        int_ind = 0


        ' Loopbacks are stored per number, so "loopback" becomes for example "loopback0" using
        ' loopback_int_num.
        If interface_type = "loopback" Then
            interface_type = "loopback" & loopback_int_num
        End If

        ' When dev_used_ind is 3, an "ipv6 address" command always targets ethernet0, whatever
        ' interface_type held before.
        If dev_used_ind = 3 And scmds(0) = "ipv6" And scmds(1) = "address" Then
            interface_type = "ethernet0"
        End If

        Dim entityrec() As String
        cmd = New OleDbCommand("SELECT * from " + rdevtble + " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        reader = cmd.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()
            vrouter_ref = reader(0)

        End If
        reader.Close()


        ' Rows holding 'UA' count as unassigned, so only a real DHCP address blocks manual
        ' assignment; the early exit also skips the refresh calls at the end.
        cmd = New OleDbCommand("select ip_add from dhcp_info_tbl where ref=" & vrouter_ref & " and int_name=? and ip_add<>'UA'", con)
        cmd.Parameters.AddWithValue("?", If(interface_type, ""))
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()

            response = "Address is already assigned to this interface through DHCP server,first remove that address using no ip address dhcp command"
            reader.Close()
            Exit Sub
        End If
        reader.Close()

        entityrec = Split(straddr, ":")
        ' UBound 3 means four colon-separated groups, as in "2001:DB8:1:1".
        If UBound(entityrec) > 0 And UBound(entityrec) = 3 Then
            ' The index is 1 when no interface in any device holds an address, otherwise the
            ' table-wide largest int_index plus one. For example, max 5 gives 6 and the ID
            ' 0000:FEFF:FE00:0006, so "2001:DB8:1:1" is stored as
            ' "2001:DB8:1:1:0000:FEFF:FE00:0006".
            cmd = New OleDbCommand("select count(int_index) from IPV_Info where ip_fulladd<>'UA'", con)
            reader = cmd.ExecuteReader
            reader.Read()
            int_ind = reader(0)
            If int_ind <> 0 Then
                cmd = New OleDbCommand("select max(int_index) from IPV_Info", con)
                reader.Close()
                reader = cmd.ExecuteReader
                reader.Read()
                int_ind = reader(0)
                int_ind = int_ind + 1
            Else
                int_ind = int_ind + 1
            End If

            straddr = straddr & ":0000:FEFF:FE00:" & int_ind.ToString("D4")
            intid = "0000:FEFF:FE00:" & int_ind.ToString("D4")
            reader.Close()
        ElseIf UBound(entityrec) > 0 And UBound(entityrec) = 7 Then
            ' Full addresses keep interface_id 'UA' and int_index 0; the duplicate check spans
            ' every device's interfaces.
            intid = "UA"
            cmd = New OleDbCommand("select ip_fulladd from IPV_Info where ip_fulladd=?", con)
            cmd.Parameters.AddWithValue("?", straddr)
            reader = cmd.ExecuteReader
            If reader.HasRows = True Then
                response = "This address is already assigned.Please choose another address"
                reader.Close()
                Exit Sub
            End If
            reader.Close()
        End If


        ' Skipped when the address had neither four nor eight groups.
        If intid <> "" Then
            cmd = New OleDbCommand("update IPV_Info set ip_fulladd=?, subnet_mask=?, interface_id=?, int_index=" & int_ind & " where ref= " & vrouter_ref & " and int_name = ?", con)
            cmd.Parameters.AddWithValue("?", straddr)
            ' The prefix length comes from module state prflen and is stored as text in
            ' subnet_mask.
            cmd.Parameters.AddWithValue("?", CStr(prflen))
            cmd.Parameters.AddWithValue("?", intid)
            cmd.Parameters.AddWithValue("?", If(interface_type, ""))
            cmd.ExecuteNonQuery()

            cmd = New OleDbCommand("update IPV_Info set ip_entadd =? where ref= " & vrouter_ref & " and int_name = ?", con)
            cmd.Parameters.AddWithValue("?", If(strentaddr, ""))
            cmd.Parameters.AddWithValue("?", If(interface_type, ""))
            cmd.ExecuteNonQuery()

            ' If this interface is linked to a peer, the peer device's ref replaces vrouter_ref
            ' and the peer interface receives this address and prefix as its next hop; empty or
            ' 'UA' means no link.
            cmd = New OleDbCommand("SELECT next_hop_dev,next_hop_intname from IPV_Info  where int_name = ? and ref = " & vrouter_ref & "   ", con)
            cmd.Parameters.AddWithValue("?", If(interface_type, ""))
            reader = cmd.ExecuteReader
            If reader.HasRows Then
                reader.Read()
                rlnk_dev = reader(0)
                rlnk_int = reader(1)
            End If
            reader.Close()
            If rlnk_dev <> "" And rlnk_dev <> "UA" Then
                cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
                cmd.Parameters.AddWithValue("?", rlnk_dev)
                reader = cmd.ExecuteReader
                reader.Read()
                vrouter_ref = reader(0)
                If rlnk_int <> "" And rlnk_int <> "UA" Then
                    cmd = New OleDbCommand("update IPV_Info set next_hopip=?,next_hopmask=? where int_name =? and ref =" & vrouter_ref, con)
                    cmd.Parameters.AddWithValue("?", straddr)
                    cmd.Parameters.AddWithValue("?", CStr(prflen))
                    cmd.Parameters.AddWithValue("?", rlnk_int)
                    cmd.ExecuteNonQuery()
                End If
            End If
            reader.Close()
            
            ' Echoes the accepted command to the console transcript in prompt form.
            strconsoleres1 = strconsoleres1 & vbCrLf & deviceused & prompt & interface_type & "#" & query_rec
        End If
        ' Runs after both accepted formats and after the unmatched-format case, but not after the
        ' DHCP or duplicate rejections.
        updateipv6_linklocaladdr()
        update_ipv6address_forethiplist_table()

    End Sub

   
    ''' <summary>
    ''' Records master/sub address pairs in ipv6_eth_iplist when two linked interfaces share a
    ''' prefix. IPV_Info columns are read by ordinal into the variables below, so reordering that
    ''' table's columns changes what is compared and stored.
    ''' </summary>
    Private Sub update_ipv6address_forethiplist_table()
        Dim cmd As OleDbCommand
        Dim device_ref As Integer = functoret_devnumfrom_routdevtable(deviceused)
        Dim reader, reader1 As OleDbDataReader
        Dim mast_dev, mast_int, mast_ip, mast_ipmask, slave_int, sub_ip, sub_ipmask As String

        ' With dev_used_ind 3 only the first IPV_Info row of the device is examined; the linked
        ' side is stored as master and this device as sub.
        If dev_used_ind = 3 Then

            cmd = New OleDbCommand("select * from IPV_Info where ref=" & device_ref, con)
            reader = cmd.ExecuteReader

            If reader.HasRows = True Then
                reader.Read()

                mast_dev = reader(3)
                mast_int = reader(4)
                mast_ip = reader(5)
                sub_ip = reader(1)
                sub_ipmask = reader(2)
                mast_ipmask = reader(6)
                'code for adding eth master-sub entry in database table
                If (mast_ip <> "" Or mast_ipmask <> "") And (mast_ip <> "UA" Or mast_ipmask <> "UA") Then
                    ' The outer test passes unless the master address and prefix are both empty or
                    ' both 'UA'; the prefixes must then match.
                    If check_samesubnet_foripv6(mast_ip, mast_ipmask, sub_ip, sub_ipmask) = True Then
                        cmd = New OleDbCommand("select * from ipv6_eth_iplist where master_ip=? and master_int=? and master_dev=?", con)
                        cmd.Parameters.AddWithValue("?", mast_ip)
                        cmd.Parameters.AddWithValue("?", mast_int)
                        cmd.Parameters.AddWithValue("?", mast_dev)
                        reader1 = cmd.ExecuteReader

                        ' A pair is inserted only once per master address, interface and device.
                        If reader1.HasRows = False Then
                            cmd = New OleDbCommand("insert into ipv6_eth_iplist(master_ip,master_int,master_dev,sub_ip,sub_dev) values(?,?,?,?,?)", con)
                            cmd.Parameters.AddWithValue("?", mast_ip)
                            cmd.Parameters.AddWithValue("?", mast_int)
                            cmd.Parameters.AddWithValue("?", mast_dev)
                            cmd.Parameters.AddWithValue("?", sub_ip)
                            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
                            cmd.ExecuteNonQuery()
                        End If
                        reader1.Close()

                    End If

                End If

            End If
            reader.Close()

        ElseIf dev_used_ind = 1 Then
            'code for adding eth master-sub entry in database table for subinterface
            cmd = New OleDbCommand("select * from IPV_Info where ref=" & device_ref, con)
            ' With dev_used_ind 1 the roles reverse: when fetch_deviceid returns 3 for the linked
            ' device, this device's interface and address are stored as master and the linked side
            ' as sub.
            reader = cmd.ExecuteReader
            Do While reader.Read

                mast_dev = reader(3)
                mast_int = reader(4)
                mast_ip = reader(5)
                slave_int = reader(0)
                sub_ip = reader(1)
                sub_ipmask = reader(2)
                mast_ipmask = reader(6)
                Dim functoret_ret As Integer = 0

                functoret_ret = fetch_deviceid(mast_dev)

                If functoret_ret = 3 Then
                    If (mast_ip <> "" Or mast_ipmask <> "") And (mast_ip <> "UA" Or mast_ipmask <> "UA") Then
                        If check_samesubnet_foripv6(mast_ip, mast_ipmask, sub_ip, sub_ipmask) = True Then
                            cmd = New OleDbCommand("select * from ipv6_eth_iplist where master_ip=? and master_int=? and master_dev=?", con)
                            cmd.Parameters.AddWithValue("?", sub_ip)
                            cmd.Parameters.AddWithValue("?", slave_int)
                            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
                            reader1 = cmd.ExecuteReader

                            If reader1.HasRows = False Then
                                cmd = New OleDbCommand("insert into ipv6_eth_iplist(master_ip,master_int,master_dev,sub_ip,sub_dev) values(?,?,?,?,?)", con)
                                cmd.Parameters.AddWithValue("?", sub_ip)
                                cmd.Parameters.AddWithValue("?", slave_int)
                                cmd.Parameters.AddWithValue("?", If(deviceused, ""))
                                cmd.Parameters.AddWithValue("?", mast_ip)
                                cmd.Parameters.AddWithValue("?", mast_dev)
                                cmd.ExecuteNonQuery()
                            End If
                            reader1.Close()
                        End If
                        ' The loop ends at the first row whose linked device returns 3, whether or
                        ' not a pair was inserted; rows linked to anything else are skipped.
                        Exit Do
                    Else
                        Exit Do
                    End If
                End If
            Loop
            reader.Close()

        End If
    End Sub

   ''' <summary>
   ''' Compares the leading characters of the two converttobinary strings, as many as each prefix
   ''' length gives. StrComp yields 0 on a match, which becomes False, and False = 0 holds, so equal
   ''' prefixes return True. A result of -1 or 1 becomes True, which converts to -1, so unequal
   ''' prefixes return False.
   ''' </summary>
   Private Function check_samesubnet_foripv6(mastip As String, mastipmask As String, subip As String, subipmask As String) As Boolean


        ' When subip is empty or 'UA', nothing is assigned and the function returns its default
        ' False.
        If subip <> "" And subip <> "UA" Then
            Dim temp1, temp2 As String

            temp1 = converttobinary(mastip)
            temp2 = converttobinary(subip)
            Dim neam_add1, neam_add2 As String
            ' With Option Strict Off the mask strings convert implicitly to the Integer length
            ' Left takes; with both masks "64", the first 64 characters of each string are
            ' compared.
            neam_add1 = Left(temp1, mastipmask)
            neam_add2 = Left(temp2, subipmask)

            Dim bool_comp As Boolean
            bool_comp = StrComp(neam_add1, neam_add2, CompareMethod.Text)
            If bool_comp = 0 Then

                check_samesubnet_foripv6 = True

            Else
                check_samesubnet_foripv6 = False


            End If

        End If

    End Function

End Module
