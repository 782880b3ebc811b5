' Works out which outside-interface addresses a NAT device would translate the current device's
' traffic to. It queries an OLE DB database through the shared module connection con, using table
' names held in module-level variables. get_natmapped_ip first tries static inside-local to
' inside-global mappings through fetch_interface_iponnatdev and master_ipcheckfor_natdevice. Only
' when that finds nothing does it fall back to matching the device's addresses against NAT pool
' and access-list rows through mv_nxt_cnd and in_local_check. Results are gathered in a string
' array that keeps one empty slot at its end, so its upper bound equals the number of addresses
' found. The remaining functions read NAT status, the source device's interface addresses and a
' next-hop routing protocol from the same database.
Imports System.Data.OleDb
Partial Module modcon

    ''' <summary>
    ''' Returns the outside-interface addresses of nat_device that the current device's addresses
    ''' map to, in the trailing-empty-slot array form. An upper bound of 0 means none were found.
    ''' </summary>
    Private Function get_natmapped_ip(ByVal nat_device As String) As String()
        Dim cmd As OleDbCommand
        Dim dev_id As Integer
        Dim rdr As OleDbDataReader
        Dim rdr1 As OleDbDataReader
        Dim inside_natrange_ip, nat_outside_int_ip, nat_acces_list_port_no As String
        Dim str_ip As String

        Dim ips_of_loc_dev() As String
        Dim sourcheck_subnet As String
        Dim inside_is_active As Boolean = False
        Dim inside_nwprotocol As String
        Dim src_prot As String
        Dim src_prot_iplist() As String
        Dim src_prot_iplist_arr() As String
        Dim s1 As String
        Dim inside_ispool_protocol As String

        ' Starts with a single empty slot. Each append writes into the last slot and then grows
        ' the array by one.
        ReDim ips_of_loc_dev(0)
        ips_of_loc_dev = fetch_interface_iponnatdev(nat_device, ips_of_loc_dev)
        ' The pool and access-list search below runs only when static mappings produced nothing
        ' (upper bound still 0). Otherwise the static result is returned as is.
        If UBound(ips_of_loc_dev) = 0 Then

            dev_id = functoret_devidfrom_routerdevtable(nat_device)
            ' Lists every assigned address (not 'UA') of the device named by the module-level
            ' deviceused, not nat_device. The dev_id found above is still that of nat_device.
            cmd = New OleDbCommand("SELECT [" & riptbl & "].[ip] " & " FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[ip] <> 'UA' ", con)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            rdr = cmd.ExecuteReader
            Do While rdr.Read = True
                str_ip = rdr.Item(0)
                ' Only addresses that are secondary addresses of a NAT inside interface on
                ' nat_device go on to the pool check.
                If mv_nxt_cnd(str_ip, nat_device) = True Then
                    Dim retstr As String = in_local_check(dev_id, str_ip)
                    ' in_local_check returns five '#'-separated fields from one nat_pool row:
                    ' columns 1, 2 and 5, then the match flag as "True" or "False", then column 3.
                    ' The local names below are assigned by position, so changing the field order
                    ' there breaks these lines.
                    Dim eprtarr() As String = Split(retstr, "#")
                    inside_nwprotocol = eprtarr(0)
                    inside_natrange_ip = eprtarr(1)
                    inside_ispool_protocol = eprtarr(2)
                    ' The text "True" or "False" is converted back to a Boolean here.
                    inside_is_active = eprtarr(3)
                    nat_acces_list_port_no = eprtarr(4)
                    If inside_is_active = True Then
                        ' For each NAT outside interface on nat_device, the loop below walks a
                        ' range of addresses looking for one whose masked value falls in that
                        ' interface's subnet.
                        cmd = New OleDbCommand("SELECT [" & riptbl & "].[ip]," & "[" & riptbl & "].[mask],[" & riptbl & "].[nw_protocol]" & " FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]" & " where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[ip] <> 'UA' and [" & riptbl & "].[nat_outside_int] = yes", con)
                        cmd.Parameters.AddWithValue("?", If(nat_device, ""))
                        rdr1 = cmd.ExecuteReader
                        Do While rdr1.Read = True
                            nat_outside_int_ip = rdr1.Item(0)
                            Dim ips_of_nat_outs() As String
                            Dim masks_of_nat_outs() As String
                            ips_of_nat_outs = Split(nat_outside_int_ip, ".")
                            masks_of_nat_outs = Split(rdr1.Item(1), ".")
                            Dim subnet_nat_vtep As String

                            subnet_nat_vtep = ips_of_nat_outs(0) And masks_of_nat_outs(0)
                            Dim ieval_int As Integer
                            For ieval_int = 1 To 3
                                subnet_nat_vtep = subnet_nat_vtep & "." & (ips_of_nat_outs(ieval_int) And masks_of_nat_outs(ieval_int))
                            Next

                            ' The walk starts at field 0 of the pool result and must not pass
                            ' field 1, which is the upper bound.
                            src_prot = inside_nwprotocol
                            Dim ipsline As String()
                            Dim mask_acc_list_port As String
                            Dim iparrclnipstr_int As Integer
                            ipsline = Split(inside_natrange_ip, ".")
                            mask_acc_list_port = CInt(ipsline(0)).ToString("000")

                            For iparrclnipstr_int = 1 To 3
                                mask_acc_list_port = mask_acc_list_port & CInt(ipsline(iparrclnipstr_int)).ToString("000")
                            Next
                            ' The first pass tests the starting address itself. Later passes
                            ' advance it by one before testing.
                            Dim chk_subnet As Boolean = True
                            Do While True
                                If chk_subnet = False Then

                                    Dim ipsline_1 As String()
                                    ipsline_1 = Split(src_prot, ".")
                                    ' Each step raises the lowest octet that can still be raised
                                    ' without going over 255 and resets the octets below it to 0.
                                    If ipsline_1(3) + 1 > 255 Then
                                        ipsline_1(3) = 0
                                        If ipsline_1(2) + 1 > 255 Then
                                            ipsline_1(2) = 0
                                            If ipsline_1(1) + 1 > 255 Then
                                                ipsline_1(1) = 0
                                                ipsline_1(0) = ipsline_1(0) + 1
                                            Else
                                                ipsline_1(1) = ipsline_1(1) + 1
                                            End If
                                        Else
                                            ipsline_1(2) = ipsline_1(2) + 1
                                        End If
                                    Else
                                        ipsline_1(3) = ipsline_1(3) + 1
                                    End If

                                    s1 = CInt(ipsline_1(0)).ToString("000")
                                    Dim iparrclnipstr_int1 As Integer
                                    For iparrclnipstr_int1 = 1 To 3
                                        s1 = s1 & CInt(ipsline_1(iparrclnipstr_int1)).ToString("000")
                                    Next
                                    ' Both strings are fixed-width digit strings, so this text
                                    ' comparison stops the walk once the candidate passes the
                                    ' upper bound. In that case nothing is added for this outside
                                    ' interface.
                                    If (s1) > (mask_acc_list_port) Then
                                        Exit Do
                                    Else
                                        ' Stores the advanced address back in dotted form for the
                                        ' subnet test below.
                                        src_prot = ipsline_1(0)
                                        Dim iparrclnipstr_int2 As Integer
                                        For iparrclnipstr_int2 = 1 To 3
                                            src_prot = src_prot & "." & ipsline_1(iparrclnipstr_int2)
                                        Next
                                    End If
                                End If

                                chk_subnet = False

                                src_prot_iplist = Split(src_prot, ".")
                                src_prot_iplist_arr = Split(nat_acces_list_port_no, ".")
                                ' The candidate is masked with field 4 of the pool result, octet
                                ' by octet, in the same way as the outside subnet above.
                                sourcheck_subnet = src_prot_iplist(0) And src_prot_iplist_arr(0)
                                Dim isubnet As Integer
                                For isubnet = 1 To 3
                                    sourcheck_subnet = sourcheck_subnet & "." & (src_prot_iplist(isubnet) And src_prot_iplist_arr(isubnet))
                                Next

                                ' Two cases append the outside address and end the walk: a subnet
                                ' match, or an outside interface whose protocol column equals
                                ' field 2 of the pool result when that field is not "d". The
                                ' protocol test does not depend on the candidate, so if it
                                ' succeeds at all it does so on the first pass.
                                If StrComp(subnet_nat_vtep, sourcheck_subnet, CompareMethod.Text) = 0 Then
                                    ips_of_loc_dev(UBound(ips_of_loc_dev)) = nat_outside_int_ip
                                    ' Restores the empty trailing slot for the next append.
                                    ReDim Preserve ips_of_loc_dev(UBound(ips_of_loc_dev) + 1)
                                    Exit Do
                                ElseIf rdr1.Item(2) = inside_ispool_protocol And Not inside_ispool_protocol = "d" Then
                                    ips_of_loc_dev(UBound(ips_of_loc_dev)) = nat_outside_int_ip
                                    ReDim Preserve ips_of_loc_dev(UBound(ips_of_loc_dev) + 1)
                                    Exit Do
                                End If
                            Loop
                        Loop
                        rdr1.Close()
                    End If
                End If
            Loop
            rdr.Close()
            Return ips_of_loc_dev
        Else
            Return ips_of_loc_dev
        End If
    End Function

    ''' <summary>
    ''' Searches the nat_pool rows of device dev_id for one whose access list permits inside_local,
    ''' and packs that row's columns and the match flag into one '#'-joined string. With no rows the
    ''' fields are empty and the flag is False. When no row matches, the fields hold the last row
    ''' read.
    ''' </summary>
    Private Function in_local_check(ByVal dev_id As Integer, ByVal inside_local As String) As String
        Dim nwprotocol As String
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim rdr1 As OleDbDataReader
        Dim accesslistnum As Integer
        Dim ip, wildcard_mask As String
        Dim ipmaster_arr() As String
        Dim wm_arr() As String
        Dim ipwm_bl_int As Integer
        Dim wms_0, wmm0 As Boolean
        Dim acclist_ip_eval, pool_ip, poolprotocol As String
        Dim source_pool_ip() As String
        Dim wmo_0 As Boolean
        Dim wmm_0 As Boolean

        acclist_ip_eval = ""
        pool_ip = ""
        nwprotocol = ""
        poolprotocol = ""
        Dim ivol As Boolean = False
        Dim ipool_match_card As Boolean
        Dim int2 As String

        source_pool_ip = Split(inside_local, ".")

        ' Rows with 'UA' in beg_in_global are skipped; dev_id goes into the SQL text as a number.
        cmd = New OleDbCommand("SELECT * FROM nat_pool where dev_ref = " & dev_id & " and beg_in_global <> 'UA' ", con)
        rdr = cmd.ExecuteReader
        Do While rdr.Read = True
            accesslistnum = rdr(4)
            acclist_ip_eval = rdr(1)
            nwprotocol = rdr(5)
            pool_ip = rdr(2)
            poolprotocol = rdr(3)
            ' Only permit entries (deny = 0) of this row's access list whose ip equals
            ' inside_local are read.
            cmd = New OleDbCommand("SELECT ip,wildcard_mask FROM access_list where ref_devce = " & dev_id & " and deny = 0 and accesslist_num = " & accesslistnum & " and ip = ? ", con)
            cmd.Parameters.AddWithValue("?", If(inside_local, ""))
            rdr1 = cmd.ExecuteReader
            Do While rdr1.Read = True
                ip = rdr1.Item(0)
                wildcard_mask = rdr1.Item(1)

                ipmaster_arr = Split(ip, ".")
                wm_arr = Split(wildcard_mask, ".")

                ' An octet whose wildcard is 0 must match exactly, and other octets are ignored.
                ' Once set, these flags stay set for later rows in the same call.
                If wm_arr(0) = 0 Then
                    wms_0 = True
                End If

                If wm_arr(1) = 0 Then
                    wmm0 = True
                End If
                If wm_arr(2) = 0 Then
                    wmo_0 = True
                End If
                If wm_arr(3) = 0 Then
                    wmm_0 = True
                End If
                ipool_match_card = True
                For ipwm_bl_int = 0 To 3
                    If wms_0 = True Then
                        If Not source_pool_ip(0) = ipmaster_arr(0) Then
                            ipool_match_card = False
                        End If
                    End If
                    If wmm0 = True Then
                        If Not source_pool_ip(1) = ipmaster_arr(1) Then
                            ipool_match_card = False
                        End If
                    End If
                    If wmo_0 = True Then
                        If Not source_pool_ip(2) = ipmaster_arr(2) Then
                            ipool_match_card = False
                        End If
                    End If
                    If wmm_0 = True Then
                        If Not source_pool_ip(3) = ipmaster_arr(3) Then
                            ipool_match_card = False
                        End If
                    End If
                Next
                ' The first matching entry stops both loops, so the returned fields come from the
                ' nat_pool row that matched.
                If ipool_match_card = True Then
                    ivol = True
                    Exit Do
                End If
            Loop
            rdr1.Close()
            If ivol = True Then
                Exit Do
            End If
        Loop
        rdr.Close()
        ' The field order here is what get_natmapped_ip relies on when it splits on '#'.
        int2 = acclist_ip_eval & "#" & pool_ip & "#" & nwprotocol & "#" & ivol & "#" & poolprotocol

        Return int2
    End Function

    ''' <summary>
    ''' Returns True when inside_local appears as a sub_ip in eth_iplist and that row's first column
    ''' is an address of a NAT inside interface on nat_device. The first such row ends the search.
    ''' </summary>
    Private Function mv_nxt_cnd(ByVal inside_local As String, ByVal nat_device As String) As Boolean
        Dim cmd As OleDbCommand
        Dim rdr, rdr1 As OleDbDataReader
        Dim sub_ip As String
        Dim bool As Boolean = False

        cmd = New OleDbCommand("SELECT * FROM eth_iplist where eth_iplist.sub_ip = ? ", con)
        cmd.Parameters.AddWithValue("?", If(inside_local, ""))
        rdr = cmd.ExecuteReader
        bool = False
        Do While rdr.Read = True
            sub_ip = rdr.Item(0)
            cmd = New OleDbCommand("SELECT [" & riptbl & "].[ip] " & " FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[ip] = ? and [" & riptbl & "].[nat_inside_int] =yes ", con)
            cmd.Parameters.AddWithValue("?", If(nat_device, ""))
            cmd.Parameters.AddWithValue("?", If(sub_ip, ""))
            rdr1 = cmd.ExecuteReader
            ' Any row is enough, and the inner reader is closed before leaving the loop.
            If rdr1.HasRows = True Then
                rdr1.Read()
                bool = True
                rdr1.Close()
                Exit Do
            End If
            rdr1.Close()
        Loop
        rdr.Close()
        mv_nxt_cnd = bool
    End Function

    ''' <summary>
    ''' Looks up the dev_no of the first device row named nat_device. Returns 0 when no such row
    ''' exists.
    ''' </summary>
    Private Function functoret_devidfrom_routerdevtable(ByVal nat_device As String) As Integer
        Dim dev_id As Integer
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader

        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no] " & " FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("?", If(nat_device, ""))
        rdr = cmd.ExecuteReader
        If rdr.HasRows = True Then
            rdr.Read()
            dev_id = rdr.Item(0)
        End If
        rdr.Close()

        Return dev_id
    End Function

    ''' <summary>
    ''' For each address of the device named by deviceused, looks for a static NAT entry on
    ''' nat_device with that inside_local. When one exists, its inside_global and protocol are
    ''' passed to master_ipcheckfor_natdevice along with the address's parent interface. The array
    ''' passed in is extended and returned.
    ''' </summary>
    Private Function fetch_interface_iponnatdev(ByVal nat_device As String, ByVal source_dev_int1() As String) As String()
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim rdr1, rdr2 As OleDbDataReader
        Dim inside_local, inside_global, in_gl_rprot As String
        Dim master_ip As String


        cmd = New OleDbCommand("SELECT [" & riptbl & "].[ip] " & " FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        rdr = cmd.ExecuteReader
        Do While rdr.Read = True
            inside_local = rdr.Item(0)

            cmd = New OleDbCommand("SELECT [" & tbl_nat_inout & "].[inside_global]," & "[" & tbl_nat_inout & "].[in_gl_rprot]" & " FROM " & tbl_nat_dev & " INNER JOIN " & tbl_nat_inout & " ON [" & tbl_nat_dev & "].[dev_no]=[" & tbl_nat_inout & "].[ref] where [" & tbl_nat_dev & "].[dev_name] = ? and [" & tbl_nat_inout & "].[inside_local] = ?  ", con)
            cmd.Parameters.AddWithValue("?", If(nat_device, ""))
            cmd.Parameters.AddWithValue("?", If(inside_local, ""))
            rdr1 = cmd.ExecuteReader
            ' Only the first NAT entry for this inside_local is used.
            If rdr1.HasRows = True Then
                rdr1.Read()
                inside_global = rdr1.Item(0)
                in_gl_rprot = rdr1.Item(1)

                cmd = New OleDbCommand("SELECT * FROM eth_iplist where eth_iplist.sub_ip = ? ", con)
                cmd.Parameters.AddWithValue("?", If(inside_local, ""))
                rdr2 = cmd.ExecuteReader
                ' Only the first eth_iplist row is used, and its first column is taken as the
                ' parent interface address.
                Do While rdr2.Read = True
                    master_ip = rdr2.Item(0)
                    source_dev_int1 = master_ipcheckfor_natdevice(master_ip, nat_device, inside_global, in_gl_rprot, source_dev_int1)
                    Exit Do
                Loop
                rdr2.Close()

            End If
            rdr1.Close()
        Loop
        rdr.Close()
        Return source_dev_int1
    End Function

    ''' <summary>
    ''' Appends nat_device's outside interface addresses for a static mapping, but only if master_ip
    ''' is a NAT inside interface on that device. Unlike the pool path, every matching outside
    ''' interface is appended, not just the first.
    ''' </summary>
    Private Function master_ipcheckfor_natdevice(ByVal master_ip As String, ByVal nat_device As String, ByVal inside_global As String, ByVal in_gl_prot As String, ByVal source_dev_int1() As String) As String()
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim ip_sub_ina() As String
        Dim sub_ina As String
        Dim ip As String
        Dim mask_nat_outsubnet_compareto As String
        Dim subnet_nat_outsubnet_compareto As String
        Dim ipsline_1, masksline As String()
        Dim subnet As Integer
        Dim ipnum As Integer

        cmd = New OleDbCommand("SELECT [" & riptbl & "].[ip] " & " FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[ip] = ? and [" & riptbl & "].[nat_inside_int] = yes ", con)
        cmd.Parameters.AddWithValue("?", If(nat_device, ""))
        cmd.Parameters.AddWithValue("?", If(master_ip, ""))
        rdr = cmd.ExecuteReader
        If rdr.HasRows = True Then
            ' The existence check's reader is closed before the same variable is reused for the
            ' outside-interface query.
            rdr.Close()
            cmd = New OleDbCommand("SELECT [" & riptbl & "].[ip]," & "[" & riptbl & "].[mask],[" & riptbl & "].[nw_protocol]" & " FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]" & " where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[nat_outside_int] = yes ", con)
            cmd.Parameters.AddWithValue("?", If(nat_device, ""))
            rdr = cmd.ExecuteReader
            Do While rdr.Read = True
                ' Unassigned ('UA') or blank outside addresses are skipped.
                If rdr.Item(0) <> "UA" And rdr.Item(0) <> "" Then
                    ip = rdr.Item(0)
                    sub_ina = rdr.Item(1)
                    ip_sub_ina = Split(ip, ".")
                    masksline = Split(sub_ina, ".")
                    subnet_nat_outsubnet_compareto = ip_sub_ina(0) And masksline(0)
                    For subnet = 1 To 3
                        subnet_nat_outsubnet_compareto = subnet_nat_outsubnet_compareto & "." & (ip_sub_ina(subnet) And masksline(subnet))
                    Next
                    ipsline_1 = Split(inside_global, ".")
                    mask_nat_outsubnet_compareto = ipsline_1(0) And masksline(0)
                    For ipnum = 1 To 3
                        mask_nat_outsubnet_compareto = mask_nat_outsubnet_compareto & "." & (ipsline_1(ipnum) And masksline(ipnum))
                    Next
                    If StrComp(mask_nat_outsubnet_compareto, subnet_nat_outsubnet_compareto, CompareMethod.Text) = 0 Then
                        source_dev_int1(UBound(source_dev_int1)) = ip
                        ReDim Preserve source_dev_int1(UBound(source_dev_int1) + 1)
                    ElseIf rdr.Item(2) = in_gl_prot And Not in_gl_prot = "d" Then
                        source_dev_int1(UBound(source_dev_int1)) = ip
                        ReDim Preserve source_dev_int1(UBound(source_dev_int1) + 1)
                    End If
                End If
            Loop
            rdr.Close()
        Else
            rdr.Close()
        End If
        Return source_dev_int1
    End Function

    ''' <summary>
    ''' Returns the nat_status column of the first row for nat_device. Returns False when there is
    ''' no row or when the module-level dev_used_ind is 1.
    ''' </summary>
    Public Function nat_status_check(ByVal nat_device As String) As Boolean
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        nat_status_check = False
        cmd = New OleDbCommand("SELECT [" & tbl_nat_dev & "].[nat_status]" & " FROM " & tbl_nat_dev & " where [" & tbl_nat_dev & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("?", If(nat_device, ""))
        rdr = cmd.ExecuteReader
        If rdr.HasRows = True And Not dev_used_ind = 1 Then
            rdr.Read()
            nat_status_check = rdr.Item(0)
        End If
        rdr.Close()

    End Function

    ''' <summary>
    ''' Collects the assigned addresses (non-blank and not 'UA') of the device named by the
    ''' module-level src_dev. A first pass counts them to size the array and a second pass fills it,
    ''' so both passes must see the same rows. With no addresses, the result is a one-element array
    ''' holding Nothing.
    ''' </summary>
    Private Function functoret_curdevinterfacedet() As String()
        Dim cmd As OleDbCommand
        Dim sourcecheck_intlist(0) As String
        Dim rdr As OleDbDataReader
        Dim c As Integer

        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        rdr = cmd.ExecuteReader
        Do While rdr.Read = True
            If rdr.Item(0) = src_dev And (rdr.Item(1) <> "" And rdr.Item(1) <> "UA") Then

                c = c + 1
            End If
        Loop
        rdr.Close()

        If c > 0 Then
            ReDim sourcecheck_intlist(0 To c - 1)
        End If
        c = 0

        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        rdr = cmd.ExecuteReader
        Do While rdr.Read = True
            ' Uses the same filter as the counting pass, so c stays within the array bounds.
            If rdr.Item(0) = src_dev And (rdr.Item(1) <> "" And rdr.Item(1) <> "UA") Then
                sourcecheck_intlist(c) = rdr.Item(1)

                c = c + 1
            End If
        Loop
        rdr.Close()

        Return sourcecheck_intlist
    End Function

    ''' <summary>
    ''' Returns the nw_protocol of the rout_tabl row whose ip is the module-level nexthop_ip. The
    ''' lookup runs only when ip_prev is non-empty and the module-level src_prot is "r", "o" or "e";
    ''' otherwise the result is an empty string.
    ''' </summary>
    Private Function funct_toret_sourceprot() As String
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim nw_prot As String

        nw_prot = ""
        If Not ip_prev = "" Then

            nw_prot = ""
            If src_prot = "r" Or src_prot = "o" Or src_prot = "e" Then
                cmd = New OleDbCommand("SELECT nw_protocol from " & rout_tabl & " where ip = ? ", con)
                cmd.Parameters.AddWithValue("?", If(nexthop_ip, ""))
                rdr = cmd.ExecuteReader
                If rdr.HasRows = True Then
                    rdr.Read()
                    nw_prot = rdr.Item(0)
                End If
                rdr.Close()
            End If
        End If
        funct_toret_sourceprot = nw_prot
    End Function

    ''' <summary>
    ''' Does the same lookup as funct_toret_sourceprot but without the ip_prev condition.
    ''' </summary>
    Private Function funct_toret_sourceprot1() As String
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim nw_prot As String

        nw_prot = ""
        If src_prot = "r" Or src_prot = "o" Or src_prot = "e" Then
            cmd = New OleDbCommand("SELECT nw_protocol from " & rout_tabl & " where ip = ? ", con)
            cmd.Parameters.AddWithValue("?", If(nexthop_ip, ""))
            rdr = cmd.ExecuteReader
            If rdr.HasRows = True Then
                rdr.Read()
                nw_prot = rdr.Item(0)
            End If
            rdr.Close()
        End If
        funct_toret_sourceprot1 = nw_prot
    End Function

End Module
