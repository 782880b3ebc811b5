' Carries out the BGP neighbor and DHCP pool commands of a simulated router by reading and writing
' an OleDb database through the shared connection con. Most routines first turn the current device
' name (deviceused) into a numeric id from the first column of a device table, then read or change
' rows of bgp_negtbl or dhcp_info_tbl that belong to that id. Errors are not thrown: a routine
' sets the shared response string and returns. The DHCP routines keep the module array ipaddarr in
' step with the table. A handed-out or reserved address is written into the array's last slot, and
' the array then grows by one. A released address is blanked to "" where it stands.
Imports System.Data.OleDb

Partial Module modcon

    Private Sub proc_toset_neighborconn(qrec As String)
        ' bgpdevtbl id of this router, or 0 when the name is not found; every row written below is
        ' tagged with it in ref.
        Dim devnum As Integer = findbgpnegdevid(deviceused)
        Dim strip As String
        Dim negdevnum As Integer
        Dim arr() As String = Split(qrec)
        If UBound(arr) > 0 Then
            Dim pos As Integer = InStr(arr(1), ".")
            If pos > 0 Then
                ' Returns the neighbor's device name when this router has a bgpiptbl route with
                ' that next hop and a matching AS; otherwise it returns the fixed message tested
                ' here.
                strip = checkbgpnegipexists(arr(1), devnum)
                If strip <> "" And strip <> "UA" And strip <> "Please check the AS number of this router" Then
                    ' The neighbor router's own id, which is used only by the remote-as check.
                    negdevnum = findbgpnegdevid(strip)
                    If arr(2) = "password" Then
                        ' Each password command inserts a fresh row and never updates an existing
                        ' one; devnum is an Integer, so concatenating it into the SQL is the only
                        ' non-parameter part.
                        Dim com As OleDbCommand = New OleDbCommand("insert into bgp_negtbl(neg_ip,neg_pass,ref) values(?,?," & devnum & ")", con)
                        com.Parameters.AddWithValue("?", arr(1))
                        com.Parameters.AddWithValue("?", arr(3))
                        com.ExecuteNonQuery()
                    ElseIf arr(2) = "remote-as" Then
                        Dim remoteas As Integer = arr(3)
                        ' The remote-as value is accepted only when it equals the AS number stored
                        ' for the neighbor device, for example 200 against 200; neg_conn is then
                        ' set True on the new row.
                        If condtocheckremoteas(negdevnum, remoteas) Then
                            Dim com As OleDbCommand = New OleDbCommand("insert into bgp_negtbl(neg_ip,neg_asnum,ref,neg_conn) values(?,?," & devnum & "," & True & ")", con)
                            com.Parameters.AddWithValue("?", arr(1))
                            com.Parameters.AddWithValue("?", remoteas)
                            com.ExecuteNonQuery()
                        Else
                            response = "This autonomous system number doesn't exist"
                            Return
                        End If
                    ElseIf arr(2) = "peer-group" Then
                        ' The name must already exist as a row made by the no-dot branch below;
                        ' that row then gets its neg_ip filled in.
                        If check_for_peergroupname(arr(3)) Then
                            Dim com As OleDbCommand = New OleDbCommand("update bgp_negtbl set neg_ip=? where ref=" & devnum & " and peer_grpname=?", con)
                            com.Parameters.AddWithValue("?", arr(1))
                            com.Parameters.AddWithValue("?", arr(3))
                            com.ExecuteNonQuery()
                        Else
                            response = "Peer group name doesn't exist,first configure the peer"
                            Return
                        End If
                    ElseIf arr(2) = "weight" Then
                        ' Weight updates the row for this neighbor when one exists; otherwise it
                        ' creates a row holding only the address and the weight.
                        If check_for_negip(arr(1), devnum) Then
                            Dim com As OleDbCommand = New OleDbCommand("update bgp_negtbl set weight=? where neg_ip=? and ref=" & devnum, con)
                            com.Parameters.AddWithValue("?", arr(3))
                            com.Parameters.AddWithValue("?", arr(1))
                            com.ExecuteNonQuery()
                        Else
                            Dim com As OleDbCommand = New OleDbCommand("insert into bgp_negtbl(neg_ip,weight,ref) values(?,?," & devnum & ")", con)
                            com.Parameters.AddWithValue("?", arr(1))
                            com.Parameters.AddWithValue("?", arr(3))
                            com.ExecuteNonQuery()
                        End If
                    End If
                Else
                    ' Overwrites the more specific message that checkbgpnegipexists put in
                    ' response. It also covers a neighbor device name stored as "" or "UA".
                    response = "Neighbor ip doesn't match or check the AS number of this router"
                    Return
                End If
            Else
                ' A second word with no dot defines a peer group: a row with only peer_grpname and
                ' ref, which a later peer-group command fills with an address.
                Dim com As OleDbCommand = New OleDbCommand("insert into bgp_negtbl(peer_grpname,ref) values(?," & devnum & ")", con)
                com.Parameters.AddWithValue("?", arr(1))
                com.ExecuteNonQuery()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads the first BGP ('b') row in bgpiptbl for dev_num. It returns True only when that AS is
    ''' non-zero and equals as_num, so a device with no row or with AS 0 never matches.
    ''' </summary>
    Private Function condtocheckremoteas(dev_num As Integer, as_num As Integer) As Boolean
        Dim com As OleDbCommand = New OleDbCommand("select as_number from " & bgpiptbl & " where nw_protocol='b' and ref=" & dev_num, con)
        Dim reader As OleDbDataReader = com.ExecuteReader
        Dim intdevasnum As Integer
        If reader.HasRows Then
            reader.Read()
            intdevasnum = reader(0)
            reader.Close()
            ' An AS of 0 counts as not configured and is rejected even if as_num is also 0.
            If intdevasnum <> 0 Then
                If (intdevasnum = as_num) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End If
        reader.Close()
        Return False
    End Function

    ''' <summary>
    ''' True when the current device already has a row with this peer group name; names on other
    ''' devices do not count.
    ''' </summary>
    Private Function check_for_peergroupname(strpeer As String) As Boolean
        Dim devnum As Integer = findbgpnegdevid(deviceused)
        Dim bln As Boolean
        Dim com As OleDbCommand = New OleDbCommand("select peer_grpname from bgp_negtbl where peer_grpname=? and ref=" & devnum, con)
        com.Parameters.AddWithValue("?", strpeer)
        Dim reader As OleDbDataReader = com.ExecuteReader
        If reader.HasRows Then
            bln = True
        Else
            bln = False
        End If
        reader.Close()
        Return bln
    End Function

    ''' <summary>
    ''' True when this device already has a bgp_negtbl row for the address, which decides between
    ''' update and insert for weight.
    ''' </summary>
    Private Function check_for_negip(ipadd As String, devnum As Integer) As Boolean
        Dim bln As Boolean
        Dim com As OleDbCommand = New OleDbCommand("select * from bgp_negtbl where neg_ip=? and ref=" & devnum, con)
        com.Parameters.AddWithValue("?", ipadd)
        Dim reader As OleDbDataReader = com.ExecuteReader
        If reader.HasRows Then
            bln = True
        Else
            bln = False
        End If
        reader.Close()
        Return bln
    End Function

    ''' <summary>
    ''' Looks a device up by name in bgpdevtbl and returns its first column; Integer's default 0 is
    ''' returned when no row matches. It is used both for this router and for the neighbor name.
    ''' </summary>
    Private Function findbgpnegdevid(devname As String) As Integer
        Dim com As OleDbCommand
        Dim reader As OleDbDataReader
        Dim dev_num As Integer
        com = New OleDbCommand("SELECT * from " & bgpdevtbl & " where dev_name = ?", con)
        com.Parameters.AddWithValue("?", devname)
        reader = com.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            dev_num = reader(0)
        End If
        reader.Close()
        Return dev_num
    End Function

    ''' <summary>
    ''' Finds the route of dev_num whose next hop is ipadd and returns that next hop's device name
    ''' when the route's AS equals aut_sysnum.
    ''' </summary>
    Private Function checkbgpnegipexists(ipadd As String, dev_num As Integer) As String
        Dim com As OleDbCommand = New OleDbCommand("select next_hop_devname,as_number from " & bgpiptbl & " where next_hopip=? and ref=" & dev_num, con)
        com.Parameters.AddWithValue("?", ipadd)
        Dim reader As OleDbDataReader = com.ExecuteReader()
        Dim asnum As Long

        If reader.HasRows Then
            reader.Read()
            asnum = reader(1)
            Dim negdevname As Object = reader(0)
            reader.Close()
            ' aut_sysnum is module state compared with the AS stored on this router's route row.
            If asnum = aut_sysnum Then
                Return negdevname
            Else
                response = "Please check the AS number of this router"
                Return "Please check the AS number of this router"
            End If
        Else
            ' Both failure paths return the same text so the caller needs one comparison; only
            ' response tells them apart.
            reader.Close()
            response = "Neighbor ip doesn't match"
            Return "Please check the AS number of this router"
        End If
    End Function

    ''' <summary>
    ''' Releases DHCP bindings when the current device acts as a server. The fifth word is either
    ''' one address or "*" for all addresses leased through this device.
    ''' </summary>
    Private Sub procto_clear_clientadd(strquery As String)
        Dim intdevnum As Integer
        Dim dhcp_type As String = ""
        Dim comm As OleDbCommand
        Dim reader As OleDbDataReader
        Dim strfind As String
        Dim arr() As String
        comm = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ?", con)
        comm.Parameters.AddWithValue("?", deviceused)
        reader = comm.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            intdevnum = reader(0)
        End If
        reader.Close()
        ' dhcp_type ends as the last non-"UA" value among the device's rows, so a later row
        ' overrides an earlier "server".
        comm = New OleDbCommand("select dhcp_type from dhcp_info_tbl where ref=" & intdevnum, con)
        reader = comm.ExecuteReader
        Do While reader.Read()
            If reader(0) <> "UA" Then
                dhcp_type = reader(0)
            ElseIf reader(0) = "server" Then
                dhcp_type = reader(0)
                Exit Do
            End If
        Loop
        reader.Close()

        If dhcp_type = "server" Then
            arr = Split(strquery, " ")
            If UBound(arr) > 0 Then
                ' A single address is released only if a dhcp_info_tbl row holds it with this
                ' device as next_hop_dev.
                If UBound(arr) = 4 AndAlso arr(4) <> "*" Then
                    strfind = arr(4)
                    comm = New OleDbCommand("select ip_add from dhcp_info_tbl where ip_add=? and next_hop_dev=?", con)
                    comm.Parameters.AddWithValue("?", strfind)
                    comm.Parameters.AddWithValue("?", deviceused)
                    reader = comm.ExecuteReader()
                    Dim a As Integer
                    If reader.HasRows Then
                        reader.Read()
                        strfind = reader(0)

                        ' The first matching slot is blanked rather than removed, so the array
                        ' length and the trailing free slot are unchanged.
                        For a = 0 To UBound(ipaddarr)
                            If ipaddarr(a) = strfind Then
                                ipaddarr(a) = ""
                                Exit For
                            End If
                        Next
                        comm = New OleDbCommand("update dhcp_info_tbl set ip_add='UA' ,mac_addr='UA' where ip_add=?", con)
                        comm.Parameters.AddWithValue("?", arr(4))
                        comm.ExecuteNonQuery()
                    End If
                    reader.Close()
                ElseIf UBound(arr) = 4 AndAlso arr(4) = "*" Then
                    comm = New OleDbCommand("select ip_add from dhcp_info_tbl where ip_add<>'UA'and next_hop_dev=?", con)
                    comm.Parameters.AddWithValue("?", deviceused)
                    reader = comm.ExecuteReader
                    If reader.HasRows Then
                        Do While reader.Read
                            strfind = reader(0)
                            Dim b As Integer
                            For b = 0 To UBound(ipaddarr)
                                If ipaddarr(b) = strfind Then
                                    ipaddarr(b) = ""
                                    Exit For
                                End If
                            Next
                            comm = New OleDbCommand("update dhcp_info_tbl set ip_add='UA',mac_addr='UA' where ip_add=?", con)
                            comm.Parameters.AddWithValue("?", strfind)
                            comm.ExecuteNonQuery()
                        Loop
                    End If
                    reader.Close()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Frees the address leased to the current device's interface inttype, both in ipaddarr and in
    ''' dhcp_info_tbl.
    ''' </summary>
    Private Sub proctodeletedhcp_clientadd(inttype As String)
        Dim strip As String
        Dim Com As OleDbCommand
        Dim reader As OleDbDataReader
        Dim intdevnum As Integer
        Dim b As Integer
        Com = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ?", con)
        Com.Parameters.AddWithValue("?", deviceused)
        reader = Com.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            intdevnum = reader(0)
        End If
        reader.Close()
        Com = New OleDbCommand("select ip_add from dhcp_info_tbl where ref=" & intdevnum & " and int_name=?", con)
        Com.Parameters.AddWithValue("?", inttype)
        reader = Com.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            ' Only the first matching row's address is blanked in ipaddarr, while the update below
            ' resets every row for this device and interface.
            strip = reader(0)
            For b = 0 To UBound(ipaddarr)
                If ipaddarr(b) = strip Then
                    ipaddarr(b) = ""
                    Exit For
                End If
            Next
        End If
        reader.Close()
        Com = New OleDbCommand("update dhcp_info_tbl set ip_add='UA',mac_addr='UA' where ref=" & intdevnum & " and int_name=?", con)
        Com.Parameters.AddWithValue("?", inttype)
        Com.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Leases an address from a DHCP server pool to interface_type on the current device. The
    ''' interface must have no static address in riptbl and must be Ethernet, and a configured
    ''' server row must point at this device and interface.
    ''' </summary>
    Private Sub procto_genipaddfordhcpclient()
        Dim intdevnum As Integer
        Dim strthirdip As String
        Dim intfirstip, intlastip As Integer
        Dim comm As OleDbCommand
        Dim reader As OleDbDataReader
        Dim indexipaddarr As Integer
        Dim iparr() As String
        Dim gatewayarr() As String
        Dim address As String = ""
        Dim figure As Integer
        Dim strgateway, strserveradd As String
        Dim macadd As String
        Dim neigbourdevname As String

        comm = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ?", con)
        comm.Parameters.AddWithValue("?", deviceused)
        reader = comm.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            intdevnum = reader(0)
        End If
        reader.Close()

        indexipaddarr = 1
        ' MAC address with a fixed prefix, completed by the suffix from CreateMacAddr.
        macadd = "00A0.c914."
        macadd = macadd & CreateMacAddr()
        ' A non-UA address already in riptbl for this interface blocks the lease.
        comm = New OleDbCommand("select ip from " & riptbl & " where ref=" & intdevnum & " and int_name=? and ip<>'UA'", con)
        comm.Parameters.AddWithValue("?", interface_type)
        reader = comm.ExecuteReader
        If reader.HasRows Then
            reader.Close()
            response = "Address is already assigned to this interface,remove that address using no ip address command"
            Return
        Else
            reader.Close()
            ' Any name containing "ETHERNET" in any letter case passes, for example
            ' "FastEthernet0/0".
            If InStr(UCase(interface_type), "ETHERNET") = 0 And InStr(UCase(interface_type), "FASTETHERNET") = 0 Then
                response = "Only Ethernet interface is allowed to assign the IP address"
                Return
            End If
        End If

        ' The server side records which client device and interface it serves in next_hop_dev and
        ' next_hop_intname. If no such row exists, the final else branch reports an empty pool.
        comm = New OleDbCommand("select * from dhcp_info_tbl where dhcp_type='server' and ip_add_range<>'UA' and next_hop_intname=? and next_hop_dev=?", con)
        comm.Parameters.AddWithValue("?", interface_type)
        comm.Parameters.AddWithValue("?", deviceused)
        reader = comm.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            ' Fields are read by position 1 to 5, so a change in the column order of dhcp_info_tbl
            ' changes what each variable holds.
            address = reader(1)
            strgateway = reader(2)
            strserveradd = reader(3)
            strthirdip = reader(4)
            neigbourdevname = reader(5)
            reader.Close()
            ' Each of columns 3, 4 and 5 must be set, and each missing one has its own message.
            If strserveradd = "UA" Then
                response = "IP address of a DNS server that is available to a DHCP client is not specified"
                Return
            ElseIf strthirdip = "UA" Then
                response = "IP address of the default router for a DHCP client is not specified"
                Return
            ElseIf neigbourdevname = "UA" Then
                response = "Domain-Name for the DHCP client is not specified"
                Return
            End If

            iparr = Split(address, ".")
            If UBound(iparr) = 3 Then
                If (iparr(3) = 0) Then
                    intfirstip = 1
                Else
                    intfirstip = iparr(3)
                End If
            End If
            gatewayarr = Split(strgateway, ".")
            If UBound(gatewayarr) = 3 Then
                If gatewayarr(3) = 0 Then
                    intlastip = 255
                Else
                    intlastip = gatewayarr(3)
                End If
            End If

            ' Takes the first candidate not in ipaddarr. If .1 and .2 are already held, .3 is
            ' chosen; if every candidate is held, the pool-exhausted message is returned.
            For figure = intfirstip To intlastip
                address = iparr(0) & "." & iparr(1) & "." & iparr(2) & "." & figure
                If Not (checkiprepeatfun_fordhcp(address)) Then
                    GoTo stepahead
                End If
            Next
            response = "There is no free address left in the pool"
            Return
' Reached only by the GoTo at the first free address.
stepahead:  If Not (checkiparr(address)) Then
                ' Writes the address into the last slot, then grows the array by one so the next
                ' addition again finds an empty slot at the end.
                indexipaddarr = UBound(ipaddarr)
                ipaddarr(indexipaddarr) = address
                ReDim Preserve ipaddarr(UBound(ipaddarr) + 1)
            End If
            ' Stores the leased address and MAC on the client's own row, matched by device id and
            ' interface name.
            comm = New OleDbCommand("update dhcp_info_tbl set ip_add=?,mac_addr=? where ref=" & intdevnum & " and int_name=?", con)
            comm.Parameters.AddWithValue("?", address)
            comm.Parameters.AddWithValue("?", macadd)
            comm.Parameters.AddWithValue("?", interface_type)
            comm.ExecuteNonQuery()
        Else
            reader.Close()
            response = "There is no address in the pool,first configure dhcp pool or there is no proper connection between client and server to assign the address"
            Return
        End If
    End Sub

    ''' <summary>
    ''' Linear membership test of ipaddarr, the same test as checkiprepeatfun_fordhcp.
    ''' </summary>
    Private Function checkiparr(ipadd As String) As Boolean
        Dim p As Integer
        Dim bln As Boolean = False
        For p = 0 To UBound(ipaddarr)
            If ipadd = ipaddarr(p) Then
                bln = True : Exit For
            End If
        Next
        Return bln
    End Function

    ''' <summary>
    ''' Applies one DHCP pool command, space-split and chosen by its first word. Each update touches
    ''' every row of this device that has a next hop (next_hop_dev not 'UA').
    ''' </summary>
    Private Sub update_dhcp_tbl(queryrec As String)
        Dim intdevnum As Integer
        Dim strip As String
        Dim Com As OleDbCommand
        Dim reader As OleDbDataReader
        Dim intarrnum As Integer
        Dim arr() As String
        Com = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ?", con)
        Com.Parameters.AddWithValue("?", deviceused)
        reader = Com.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            intdevnum = reader(0)
        End If
        reader.Close()
        arr = Split(queryrec)
        ' Branch order matters: "service dhcp" and "lease" are tested first, any query of three or
        ' more words then goes to the UBound > 1 branch, and so domain-name, dns-server and
        ' default-router only take effect with exactly two words.
        If UBound(arr) > 0 Then
            If arr(0) = "service" And arr(1) = "dhcp" Then
                ' Marks the device as a DHCP server, which procto_clear_clientadd and the pool
                ' lookup require.
                Com = New OleDbCommand("update dhcp_info_tbl set dhcp_type= 'server' where ref=" & intdevnum & " and next_hop_dev<>'UA'", con)
                Com.ExecuteNonQuery()
            ElseIf arr(0) = "lease" Then
                Com = New OleDbCommand("update dhcp_info_tbl set lease=? where ref=" & intdevnum & " and next_hop_dev<>'UA'", con)
                Com.Parameters.AddWithValue("?", arr(1))
                Com.ExecuteNonQuery()
            ElseIf UBound(arr) > 1 Then
                If arr(0) = "ip" And arr(1) = "dhcp" And arr(2) = "pool" Then
                    Com = New OleDbCommand("update dhcp_info_tbl set pool_name=? where ref=" & intdevnum & " and next_hop_dev<>'UA'", con)
                    Com.Parameters.AddWithValue("?", arr(3))
                    Com.ExecuteNonQuery()
                ElseIf arr(0) = "network" Then
                    Com = New OleDbCommand("update dhcp_info_tbl set ip_add_range=?, mask_add=? where ref=" & intdevnum & " and next_hop_dev<>'UA'", con)
                    Com.Parameters.AddWithValue("?", arr(1))
                    Com.Parameters.AddWithValue("?", arr(2))
                    Com.ExecuteNonQuery()
                End If
            ElseIf arr(0) = "domain-name" Then
                Com = New OleDbCommand("update dhcp_info_tbl set domain_name=? where ref=" & intdevnum & " and next_hop_dev<>'UA'", con)
                Com.Parameters.AddWithValue("?", arr(1))
                Com.ExecuteNonQuery()
            ElseIf arr(0) = "dns-server" Then
                strip = arr(1)
                ' An address already in ipaddarr is rejected, so the DNS server address cannot be
                ' leased or reused.
                If (checkiprepeatfun_fordhcp(strip)) Then
                    response = "This address already assigned to some other device or interface,choose another address"
                    Return
                Else
                    Com = New OleDbCommand("update dhcp_info_tbl set dns_serv_addr=? where ref=" & intdevnum & " and next_hop_dev<>'UA'", con)
                    Com.Parameters.AddWithValue("?", arr(1))
                    Com.ExecuteNonQuery()
                    ' Reserves the address in the last slot and grows the array, as the lease
                    ' routine does.
                    intarrnum = UBound(ipaddarr)
                    ipaddarr(intarrnum) = arr(1)
                    ReDim Preserve ipaddarr(UBound(ipaddarr) + 1)
                End If
            ElseIf arr(0) = "default-router" Then
                strip = arr(1)
                If (checkiprepeatfun_fordhcp(strip)) Then
                    response = "This address already assigned to some other device or interface,choose another address"
                    Return
                Else
                    Com = New OleDbCommand("update dhcp_info_tbl set default_gate_addr=? where ref=" & intdevnum & " and next_hop_dev<>'UA'", con)
                    Com.Parameters.AddWithValue("?", arr(1))
                    Com.ExecuteNonQuery()
                    intarrnum = UBound(ipaddarr)
                    ipaddarr(intarrnum) = arr(1)
                    ReDim Preserve ipaddarr(UBound(ipaddarr) + 1)
                End If

            End If
        End If


    End Sub

    ''' <summary>
    ''' True when ipadd is in ipaddarr; blanked slots hold "" and so never match a real address.
    ''' </summary>
    Private Function checkiprepeatfun_fordhcp(ipadd As String) As Boolean
        Dim n As Integer
        Dim bln As Boolean = False
        For n = 0 To UBound(ipaddarr)
            If ipadd = ipaddarr(n) Then
                bln = True : Exit For
            End If
        Next
        Return bln
    End Function

End Module
