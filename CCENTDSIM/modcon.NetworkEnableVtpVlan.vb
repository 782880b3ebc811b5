' Turns parsed router and switch configuration commands into reads and writes on an OLE DB
' database. The methods share module-level state: deviceused names the current device, query_rec
' and scmds hold the command line and its tokens, and prot_used holds a one-letter protocol code.
' procto_store_protcolused must set prot_used before condto_endisprotocols or
' proctoupdate_ospf_redistribution run. condto_endisprotocols passes a network number to
' protocol_enable, which marks each matching interface, and OSPF matches also update areas and
' backbone flags through update_ospfnetworknum. The VLAN methods store the VTP mode, add, name and
' remove vlan_info rows, and move ports of a removed VLAN back to 1.
Imports System.Data.OleDb


Partial Module modcon

    ''' <summary>
    ''' Inserts one redist_tbl row tagged with the current prot_used letter and the device number as
    ''' ref. The token after "redistribute" picks which flag column is set true. For example,
    ''' "redistribute rip metric 1 subnets" has five tokens (UBound 4) and sets riptoospf. Shorter
    ''' lines and unrecognised sources insert nothing.
    ''' </summary>
    Private Sub proctoupdate_ospf_redistribution(ByVal qrec As String)
        Dim com As OleDbCommand
        Dim devno As Integer
        Dim reader As OleDbDataReader

        Dim arr_segs() As String

        ' The first column of the matching device row is taken as the device number; if no row
        ' matches, devno stays 0.
        com = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        com.Parameters.AddWithValue("?", deviceused)
        reader = com.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            devno = reader(0)
        End If
        reader.Close()

        arr_segs = Split(qrec, " ")

        If (UBound(arr_segs) > 0) Then
            ' At least five tokens are required, so the UBound > 0 test above is always met when
            ' this one is.
            If arr_segs(0) = "redistribute" And (UBound(arr_segs) >= 4) Then
                If arr_segs(1) = "static" Then
                    ' The Boolean True is concatenated into the SQL as the text True.
                    com = New OleDbCommand("insert into redist_tbl(nw_protocol,statictoospf,ref) values('" & prot_used & "'," & True & "," & devno & ")", con)
                    com.ExecuteNonQuery()
                ElseIf arr_segs(1) = "rip" Then
                    com = New OleDbCommand("insert into redist_tbl(nw_protocol,riptoospf,ref) values('" & prot_used & "'," & True & "," & devno & ")", con)
                    com.ExecuteNonQuery()
                ElseIf arr_segs(1) = "eigrp" Then
                    com = New OleDbCommand("insert into redist_tbl(nw_protocol,eigrptoospf,ref) values('" & prot_used & "'," & True & "," & devno & ")", con)
                    com.ExecuteNonQuery()
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Maps the routing protocol token to a single-letter code kept in prot_used for the later
    ''' network and redistribution commands. An unrecognised token leaves the previous code in
    ''' place.
    ''' </summary>
    Private Sub procto_store_protcolused()

        If scmds(1) = "rip" Then       'THIS value can be either rip/ospf /eigrp/bgp

            prot_used = "r"

        ElseIf scmds(1) = "ospf" Then


            prot_used = "o"


        ElseIf scmds(1) = "eigrp" Then


            prot_used = "e"
            ' For a line like "router eigrp 100", token 2 ("100") is stored as the AS number.
            update_eigrpasnum(query_rec)


        ElseIf scmds(1) = "bgp" Then
            prot_used = "b"
        End If
    End Sub


    ''' <summary>
    ''' Looks up the current device number, then adds a new eigrp_asnum row pairing it with token 2
    ''' of the line. The line must have at least three tokens. Each call inserts another row, even
    ''' for a repeated AS number.
    ''' </summary>
    Private Sub update_eigrpasnum(ByVal qrec As String)
        Dim com As OleDbCommand
        Dim reader As OleDbDataReader
        Dim arr_segs() As String
        Dim devno As Integer
        arr_segs = Split(qrec, " ")

        com = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        com.Parameters.AddWithValue("?", deviceused)
        reader = com.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            devno = reader(0)

        End If
        reader.Close()

        com = New OleDbCommand("insert into eigrp_asnum(dev_no,As_Num) values (" & devno & ",?)", con)
        com.Parameters.AddWithValue("?", arr_segs(2))
        com.ExecuteNonQuery()


    End Sub


    ''' <summary>
    ''' Parses a network statement and hands the network number to protocol_enable. It sets cmdfnd
    ''' to False and returns, rejecting the command, when the token count does not fit the protocol.
    ''' </summary>
    Private Sub condto_endisprotocols()
        Dim ips() As String

        ips = Split(query_rec, " ")
        ' Token 1 is kept in the module-level network_num, so the line needs at least two tokens.
        network_num = ips(1) ' for full qualified ip address eg:  10.10.10.0 0.0.0.255 area 0, ip(1)=10.10.10.0
        'This is for rip, EIGRP and BGP
        If prot_used = "r" Or prot_used = "e" Or prot_used = "b" Then
            If UBound(ips) > 1 Then
                cmdfnd = False
                Exit Sub

            End If

            protocol_enable(network_num, "0", 0)

            'This is for OSPF

        ElseIf prot_used = "o" Then

            If UBound(ips) < 4 Then
                cmdfnd = False
                Exit Sub


            End If
            wild_mask = ips(2)
            area_id = ips(4)
            protocol_enable(network_num, wild_mask, area_id)


        End If
    End Sub


    ''' <summary>
    ''' Finds which interfaces of the current device lie in given_net_num and enables the current
    ''' protocol on them. The interface list always comes from the join of rdevtble and riptbl for
    ''' this device, whatever the protocol. For each row it derives the network number by ANDing
    ''' each IP octet with the mask octet. Matching rows are updated by IP in the protocol's own
    ''' table. For OSPF, update_ospfnetworknum does that work and also receives the area.
    ''' </summary>
    Private Sub protocol_enable(ByVal given_net_num As String, Optional ByVal wild_mask As String = "", Optional ByVal area_id As Integer = 0)
        Dim com As OleDbCommand
        Dim ipadd As String
        Dim netadd As String
        Dim netaddarr_segs() As String
        Dim ipaddarr_segs() As String
        Dim resultarr_segs() As String
        Dim netarr_segs() As String
        Dim i As Integer
        Dim reader As OleDbDataReader
        Dim deviceused1 As String
        Dim final_net_num As String

        resultarr_segs = New String(3) {}
        netarr_segs = New String(3) {}

        deviceused1 = deviceused
        com = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[mask] " & _
                        "FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where " & _
                        "[" & rdevtble & "].[dev_name] = ? ", con)
        com.Parameters.AddWithValue("?", deviceused)
        reader = com.ExecuteReader()

        While reader.Read()
            ipadd = reader(1)
            netadd = reader(2)
            ' Despite the names, netaddarr_segs holds the interface IP octets and ipaddarr_segs
            ' holds the mask octets.
            netaddarr_segs = Split(ipadd, ".")            '10.10.10.2
            ipaddarr_segs = Split(netadd, ".")             ' 255.255.255.0
            ' Rows whose IP does not split into exactly four parts are skipped.
            If UBound(netaddarr_segs) = 3 Then
                For i = 0 To UBound(netaddarr_segs)
                    ' Each octet string is converted to a number for the bitwise And, and the
                    ' result is stored back as text.
                    resultarr_segs(i) = netaddarr_segs(i) And ipaddarr_segs(i)
                    ' 10 and 255=10
                    ' 10 and 255=10
                    ' 10 and 255=10
                    '2 and 0=0
                Next
                final_net_num = resultarr_segs(0) & "." & resultarr_segs(1) & "." & resultarr_segs(2) & "." & resultarr_segs(3)
                '10.10.10.0
                'Given Network no case is here
                If prot_used = "o" Then
                    If given_net_num = final_net_num Then

                        update_ospfnetworknum(ipadd, area_id)

                    End If
                ElseIf prot_used = "r" Then
                    If given_net_num = final_net_num Then
                        com = New OleDbCommand("UPDATE " & riptbl & " SET  nw_protocol  = 'r' where ip = ? ", con)
                        com.Parameters.AddWithValue("?", ipadd)
                        com.ExecuteNonQuery()
                    End If
                ElseIf prot_used = "e" Then
                    If given_net_num = final_net_num Then
                        com = New OleDbCommand("UPDATE " & eiiptbl & " SET  nw_protocol  = 'e' where ip = ? ", con)
                        com.Parameters.AddWithValue("?", ipadd)
                        com.ExecuteNonQuery()
                    End If
                ElseIf prot_used = "b" Then
                    If given_net_num = final_net_num Then
                        ' The BGP update also writes the module-level aut_sysnum as the
                        ' interface's AS number.
                        com = New OleDbCommand("update " & bgpiptbl & " set nw_protocol = 'b' ,as_number=" & aut_sysnum & " where ip_add=?", con)
                        com.Parameters.AddWithValue("?", ipadd)
                        com.ExecuteNonQuery()
                    End If
                End If
            End If
        End While
        reader.Close()

    End Sub


    ''' <summary>
    ''' Marks an interface as OSPF in area arid and records that area on the neighbouring
    ''' interface's row. It then spreads con_to_backbone and nxt_con_to_backbone flags across every
    ''' osiptbl row of the affected areas. The flags are set and never cleared here.
    ''' </summary>
    Private Sub update_ospfnetworknum(ByVal ospfipadd As String, ByVal arid As Integer)

        Dim com As OleDbCommand
        Dim value As Integer
        Dim reader As OleDbDataReader

        Dim adjacent_dev_name As String = ""
        Dim adjacent_intname As String = ""
        Dim device_no As Integer


        com = New OleDbCommand("UPDATE " & osiptbl & " SET  nw_protocol  = 'o'," & _
                 "int_area_num = '" & arid & "'  where ip = ? ", con)
        com.Parameters.AddWithValue("?", ospfipadd)
        com.ExecuteNonQuery()

        com = New OleDbCommand("SELECT * from " & osiptbl & " where ip = ? ", con)
        com.Parameters.AddWithValue("?", ospfipadd)
        reader = com.ExecuteReader()
        If reader.HasRows Then
            reader.Read()
            ' Columns 5 and 6 of the interface row hold the neighbouring device name and interface
            ' name. Only the first row with this IP is read.
            adjacent_dev_name = reader(5)
            adjacent_intname = reader(6)   'this variable stores the fa0/0 etc...
        End If
        reader.Close()

        ' An empty value or "UA" means there is no neighbour to update.
        If (adjacent_dev_name <> "" And adjacent_dev_name <> "UA") Then

            com = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
            com.Parameters.AddWithValue("?", adjacent_dev_name)
            reader = com.ExecuteReader()
            If reader.HasRows Then
                reader.Read()
                ' If the neighbour device is not found, device_no stays 0 and the update below
                ' targets ref = 0.
                device_no = reader(0)
            End If
            reader.Close()

            If (adjacent_intname <> "" And adjacent_intname <> "UA") Then

                ' On the neighbour's own row, nxt_int_area_num records the area of the far end of
                ' its link.
                com = New OleDbCommand("UPDATE " & osiptbl & " SET  nxt_int_area_num  = '" & arid & "' where int_name = ? and ref = " & device_no, con)
                com.Parameters.AddWithValue("?", adjacent_intname)
                com.ExecuteNonQuery()

            End If
        End If

        ' When the interface joins area 0, every area this device has an interface in (except -1)
        ' is flagged as backbone-connected on all devices. For example, a router with interfaces
        ' in areas 0 and 1 flags every row in area 0 and area 1.
        If (arid = 0) Then
            com = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & osiptbl & "].[int_area_num] " & _
         "FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where " & _
          "[" & rdevtble & "].[dev_name] = ? ", con)
            com.Parameters.AddWithValue("?", deviceused)
            reader = com.ExecuteReader()


            While reader.Read()
                value = reader(1)
                If value <> (-1) Then
                    com = New OleDbCommand("UPDATE " & osiptbl & " SET  con_to_backbone  = true where int_area_num = " & value, con)
                    com.ExecuteNonQuery()

                    com = New OleDbCommand("UPDATE " & osiptbl & " SET  nxt_con_to_backbone  = true where nxt_int_area_num = " & value, con)
                    com.ExecuteNonQuery()

                End If

            End While
            reader.Close()
        Else
            ' For a non-zero area, the area is flagged once for each area-0 interface this device
            ' has; repeating the same update makes no difference.
            com = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & osiptbl & "].[int_area_num] " & _
             "FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where " & _
              "[" & rdevtble & "].[dev_name] = ? ", con)
            com.Parameters.AddWithValue("?", deviceused)
            reader = com.ExecuteReader()


            While reader.Read()
                If reader(1) = 0 Then
                    com = New OleDbCommand("UPDATE " & osiptbl & " SET  con_to_backbone  = true where int_area_num = " & arid, con)
                    com.ExecuteNonQuery()

                    com = New OleDbCommand("UPDATE " & osiptbl & " SET  nxt_con_to_backbone  = true where nxt_int_area_num = " & arid, con)
                    com.ExecuteNonQuery()

                End If


            End While
            reader.Close()


            ' This query is not limited to the current device. If any interface anywhere in area
            ' arid is already flagged, the whole area is flagged. So a router with no area-0 link
            ' of its own still picks up backbone reachability from another router in that area.
            com = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & osiptbl & "].[int_area_num], [" & osiptbl & "].[con_to_backbone] " & _
                        "FROM " & rdevtble & " INNER JOIN " & osiptbl & " ON [" & rdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where " & _
                         "[" & osiptbl & "].[int_area_num] = " & arid & " ", con)
            reader = com.ExecuteReader()

            While reader.Read()
                If reader(2) = True Then
                    com = New OleDbCommand("UPDATE " & osiptbl & " SET  con_to_backbone  = true where int_area_num = " & arid, con)
                    com.ExecuteNonQuery()
                    com = New OleDbCommand("UPDATE " & osiptbl & " SET  nxt_con_to_backbone  = true where nxt_int_area_num = " & arid, con)
                    com.ExecuteNonQuery()
                End If
            End While
            reader.Close()

        End If

    End Sub


    ''' <summary>
    ''' rvblestble has one column per device name and one row per setting, keyed by Config_Variable.
    ''' This method finds the current device's column, ignoring case, and writes mode into the
    ''' vtp_mode row.
    ''' </summary>
    Private Sub vtpmode_insert(ByVal mode As String)
        Dim com As OleDbCommand
        Dim d_adp As OleDbDataAdapter
        Dim tabl As New DataTable
        Dim dev As String


        dev = ""

        d_adp = New OleDbDataAdapter("SELECT * from " & rvblestble, con)

        d_adp.Fill(tabl)

        Dim col As DataColumn


        For Each col In tabl.Columns
            dev = col.ColumnName
            If StrComp(dev, deviceused, CompareMethod.Text) = 0 Then
                Exit For
            End If
        Next

        com = New OleDbCommand("UPDATE " & rvblestble & " SET " & dev & " = ? where Config_Variable = 'vtp_mode' ", con)
        com.Parameters.AddWithValue("?", mode)
        com.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Only when vtpmode_check returns True is the full line with its first two tokens passed to
    ''' vlan_add; otherwise only response is set.
    ''' </summary>
    Private Sub condfor_switchvlancommand()
        If vtpmode_check() Then
            vlan_add(query_rec, scmds(0), scmds(1))
        Else
            response = "switch should be either in server or transparent mode to configure vlan"
        End If

    End Sub


    ''' <summary>
    ''' Same guard as above, but it calls vlan_add1 and also resets prompt to "(config)#" when
    ''' refused.
    ''' </summary>
    Private Sub condfor_switchvlancommand1()
        If vtpmode_check() Then
            vlan_add1(query_rec, scmds(0), scmds(1))
        Else
            response = "switch should be either in server or transparent mode to configure vlan"
            prompt = "(config)#"
        End If

    End Sub

    ''' <summary>
    ''' Handles "vlan N", "vlan A-B", "name X" and "no vlan N", choosing the form from the first two
    ''' tokens. A single "vlan N" stores N in the module-level intvlan_num, and a later "name"
    ''' command relies on that value, so the order of commands matters.
    ''' </summary>
    Private Sub vlan_add1(ByVal vlancmd As String, ByVal vlancmd1 As String, ByVal vlancmd2 As String)
        Dim com As OleDbCommand
        Dim d_adp As OleDbDataAdapter
        Dim tabl As DataTable
        Dim dev_name As String
        Dim dev_no As Integer
        Dim reader As OleDbDataReader
        Dim intvlan_num1 As Integer
        Dim int_cnt As Integer
        Dim counter_orig As Integer
        Dim counter_final As Integer
        Dim found_vlan As Boolean
        Dim intvalnum As Integer
        Dim selcols_arr() As String
        Dim arr_segs() As String
        Dim vlanname As String = ""

        dev_name = ""


        dev_no = functoret_finddeviceid()
        arr_segs = Split(vlancmd, " ")
        intvalnum = 0

        If vlancmd1 = "vlan" Then
            ' Only two-token vlan lines are acted on; others change nothing.
            If UBound(arr_segs) = 1 Then
                ' InStr is 1-based and returns 0 when absent, so "10-15" gives 3 and selects the
                ' range branch.
                int_cnt = InStr(arr_segs(1), "-")   'Check for the - between two vlan numbers and if presents copy that to another variable and split later
                If int_cnt = 0 Then
                    ' CInt raises an exception on non-numeric text.
                    intvalnum = CInt(arr_segs(1))

                    com = New OleDbCommand("SELECT * from vlan_info" & "", con)
                    reader = com.ExecuteReader()
                    found_vlan = False
                    While reader.Read()
                        ' Column 0 is the VLAN number and column 2 the owning device. The
                        ' duplicate check here is per device.
                        If intvalnum = reader(0) And dev_no = reader(2) Then
                            found_vlan = True
                            Exit While

                        End If

                    End While
                    reader.Close()

                    ' VLAN 1 is never inserted.
                    If Not (found_vlan) And (intvalnum <> 1) Then

                        intvlan_num = intvalnum
                        com = New OleDbCommand("INSERT INTO vlan_info (vlan_num,ref_dev) " & _
                                                    "VALUES ( " & intvalnum & "," & dev_no & ")", con)
                        com.ExecuteNonQuery()

                    ElseIf Not (found_vlan) And (intvalnum = 1) Then
                        ' Resetting intvlan_num to 0 means a following name command only updates a
                        ' row with vlan_num 0.
                        intvlan_num = 0
                        response = "VLAN " & intvalnum & "is the default vlan give a different number"
                        Exit Sub
                    ElseIf (found_vlan = True) Then
                        intvlan_num = 0
                        response = "This Vlan number already exists,give a different number"
                        prompt = "(config)#"
                        Exit Sub
                    End If

                ElseIf int_cnt > 0 Then

                    ' The range needs a number after the dash; "vlan 10-12" inserts 10, 11 and 12
                    ' where absent. A reversed range runs the loop zero times.
                    selcols_arr = Split(arr_segs(1), "-")
                    counter_orig = CInt(selcols_arr(0))
                    counter_final = CInt(selcols_arr(1))


                    For intvlan_num1 = counter_orig To counter_final
                        ' Unlike the single form, existence is checked against every device's
                        ' rows, VLAN 1 is not rejected, and intvlan_num is not set.
                        If (check_vlan_numberexists(intvlan_num1) = False) Then
                            com = New OleDbCommand("INSERT INTO vlan_info (vlan_num,ref_dev) " & _
                              "VALUES ( " & intvlan_num1 & "," & dev_no & ")", con)
                            com.ExecuteNonQuery()
                        End If

                    Next

                End If


            End If
            'Code for vlan_name goes here
        ElseIf vlancmd1 = "name" Then


            vlanname = arr_segs(1)

            ' The row is chosen by the number from the last accepted single "vlan N" command on
            ' this device.
            com = New OleDbCommand("update " & "vlan_info" & " set vlan_name=? where ref_dev=" & dev_no & " and vlan_num=" & intvlan_num & "", con)
            com.Parameters.AddWithValue("?", vlanname)
            com.ExecuteNonQuery()

            'Code for disabling individual vlan by running no vlan 1 at pc1 gets executed here
        ElseIf vlancmd1 = "no" And vlancmd2 = "vlan" Then
            ' For "no vlan 20", token 2 is the VLAN number.
            intvalnum = arr_segs(2)


            com = New OleDbCommand("SELECT * from vlan_info  ", con)
            reader = com.ExecuteReader()
            found_vlan = False
            While reader.Read()
                ' This search matches the number on any device, but the delete below only removes
                ' this device's row.
                If intvalnum = reader(0) Then
                    found_vlan = True
                    Exit While

                End If

            End While
            reader.Close()

            If (found_vlan = True) Then
                com = New OleDbCommand("DELETE * from vlan_info where vlan_num = " & intvalnum & " and ref_dev = " & dev_no, con)
                com.ExecuteNonQuery()
            End If

            Dim vl_no As Integer

            ' The table is reused for each port; clearing its rows after each pass leaves only the
            ' current port's row when it is filled again.
            tabl = New DataTable


            Dim driver As DataRow
            Dim pf As Integer
            Dim dc As DataColumn
            ' The port reset runs whether or not a VLAN row was found or deleted, covering ports
            ' FastEthernet0/1 to 0/12. int_port is not declared here, so each pass overwrites a
            ' value shared by the module.
            For vl_no = 1 To 12 Step 1
                int_port = "FastEthernet0/" & vl_no & "_vlan"
                d_adp = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = '" & int_port & "' ", con)
                d_adp.Fill(tabl)
                For Each driver In tabl.Rows
                    For Each dc In tabl.Columns
                        If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            dev_name = dc.ColumnName
                            ' Only the current device's column is read, and the Exit For
                            ' statements stop after the first matching column and first row.
                            pf = driver(dc)
                            If (pf = intvalnum) Then
                                ' A port that was in the removed VLAN, e.g. FastEthernet0/3 set to
                                ' 20 after "no vlan 20", is put back to 1.
                                com = New OleDbCommand("UPDATE " & rvblestble & " SET " & dev_name & " = 1 where Config_Variable = '" & int_port & "' ", con)
                                com.ExecuteNonQuery()
                            End If
                            Exit For
                        End If
                    Next
                    Exit For
                Next
                tabl.Rows.Clear()
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns True on the first vlan_info row whose vlan_num matches, whatever device it belongs
    ''' to. An empty table gives False.
    ''' </summary>
    Private Function check_vlan_numberexists(ByVal intvalnum As Integer) As Boolean
        Dim com As OleDbCommand
        Dim reader As OleDbDataReader


        com = New OleDbCommand("SELECT * from vlan_info  ", con)
        reader = com.ExecuteReader()
        check_vlan_numberexists = False
        While reader.Read()
            If intvalnum = reader(0) Then
                check_vlan_numberexists = True
                Exit While

            End If

        End While
        reader.Close()

    End Function

    ''' <summary>
    ''' Returns the current device's dev_no from rdevtble. Failing that, it returns the first column
    ''' of the matching row in the device table, looked up by Device_Name. It returns 0 when neither
    ''' table has the name.
    ''' </summary>
    Private Function functoret_finddeviceid() As Integer

        Dim com As OleDbCommand
        Dim device_no As Integer = 0
        Dim reader As OleDbDataReader

        com = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no] " & _
                           " FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        com.Parameters.AddWithValue("?", deviceused)
        reader = com.ExecuteReader()

        If reader.HasRows Then
            reader.Read()
            device_no = reader(0)
        Else
            ' The first reader is closed before the fallback query runs. The Close below then
            ' covers whichever reader is current.
            reader.Close()
            com = New OleDbCommand("select * from device where Device_Name = ?", con)
            com.Parameters.AddWithValue("?", deviceused)
            reader = com.ExecuteReader
            If reader.HasRows Then
                reader.Read()
                device_no = reader(0)
            End If
        End If
        reader.Close()

        Return device_no

    End Function


End Module
