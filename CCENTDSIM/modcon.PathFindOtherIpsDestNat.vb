' Path-finding helpers that run queries over the shared OleDb connection con against device and
' interface tables whose names are held in module-level variables. fetch_otherips scans the other
' interfaces or next hops of a device and, when one reaches des_ip under the routing, area, AS and
' NAT rules, calls calculatepath and returns True. To do this it relies on check_dest_nat to
' refresh the shared dest_nat, src_nat and out_glob_des flags, and on functoret_destipintname for
' a loopback shortcut. same_subnet_check and route_subnetcal compare dotted IPv4 networks by
' ANDing each octet with a mask. Module state such as next_hop_devid and src_prot is both read and
' changed here, so the order of calls matters.
Imports System.Data.OleDb ' Import Oledb namespace.
Partial Module modcon

    ''' <summary>
    ''' Returns True as soon as one candidate row passes and calculatepath has run, otherwise False;
    ''' in_check, in_check1 and incheckforname are caller-computed conditions that must all be True
    ''' for the main match.
    ''' </summary>
    Private Function fetch_otherips(ByVal nexthop_dev As String, ByVal int_area_num As Integer, ByVal int_area_type As String, ByVal con_to_backbone As Boolean, ByVal nxtdevasnum As Integer, ByVal in_check As Boolean, ByVal in_check1 As Boolean, ByVal incheckforname As Boolean, ByVal protocol As String) As Boolean
        Dim asnum As Integer
        Dim found As Boolean
        Dim devno As Integer
        Dim routing_ok, int_up As Boolean
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim area_ok, nat_ok, nb_con_to_backbone As Boolean
        Dim nb_area_num As Integer
        Dim nb_area_type, nb_ip, intname As String
        Dim strsql As String = ""
        Dim virtual_link As Boolean

        ' The query is chosen by src_prot: 'r' and 'e' use their device and interface table pairs,
        ' and anything else uses the os tables, which add area, backbone and virtual-link columns.
        ' Each query leaves out the interface whose ip is nexthop_ip, so only the device's other
        ' interfaces are candidates.
        If next_hop_devid <> 2 Then
            If src_prot = "r" Then
                ' The same SQL is kept in strsql and run again for the main loop; the reader
                ' opened here is only read in the 'e' branch.
                strsql = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[mask] FROM " & rdevtble & _
                         " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = '" & Replace(nexthop_dev, "'", "''") & "' and [" & riptbl & "].[ip] <> '" & Replace(nexthop_ip, "'", "''") & "' "
                cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip],[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status],[" & riptbl & "].[mask] FROM " & rdevtble & _
                         " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = '" & Replace(nexthop_dev, "'", "''") & "' and [" & riptbl & "].[ip] <> '" & Replace(nexthop_ip, "'", "''") & "' ", con)
                dr = cmd.ExecuteReader()
            ElseIf src_prot = "e" Then
                strsql = "SELECT [" & eidevtble & "].[dev_name], [" & eiiptbl & "].[ip], [" & eiiptbl & "].[next_hopip],[" & eiiptbl & "].[next_hop_devname],[" & eiiptbl & "].[next_hop_intname],[" & eiiptbl & "].[int_status],[" & eiiptbl & "].[mask] FROM " & eidevtble & _
                         " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name] = '" & Replace(nexthop_dev, "'", "''") & "' and [" & eiiptbl & "].[ip] <> '" & Replace(nexthop_ip, "'", "''") & "' "
                cmd = New OleDbCommand("SELECT [" & eidevtble & "].[dev_name], [" & eiiptbl & "].[ip], [" & eiiptbl & "].[next_hopip],[" & eiiptbl & "].[next_hop_devname],[" & eiiptbl & "].[next_hop_intname],[" & eiiptbl & "].[int_status],[" & eiiptbl & "].[mask] FROM " & eidevtble & _
                         " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name] = '" & Replace(nexthop_dev, "'", "''") & "' and [" & eiiptbl & "].[ip] <> '" & Replace(nexthop_ip, "'", "''") & "' ", con)
                dr = cmd.ExecuteReader()
                ' Only this branch sets asnum, from the first row's device name; elsewhere asnum
                ' stays 0, so the final match then needs nxtdevasnum to be 0.
                If dr.HasRows Then
                    dr.Read()
                    asnum = fetchasnum(dr(0))
                End If
            Else
                strsql = "SELECT [" & osdevtble & "].[dev_name], [" & osiptbl & "].[ip], [" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[mask],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & _
                         " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = '" & Replace(nexthop_dev, "'", "''") & "' and [" & osiptbl & "].[ip] <> '" & Replace(nexthop_ip, "'", "''") & "' "
                cmd = New OleDbCommand("SELECT [" & osdevtble & "].[dev_name], [" & osiptbl & "].[ip], [" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[mask],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & _
                         " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = '" & Replace(nexthop_dev, "'", "''") & "' and [" & osiptbl & "].[ip] <> '" & Replace(nexthop_ip, "'", "''") & "' ", con)
                dr = cmd.ExecuteReader()
                dr.Read()
            End If
            ' The probe reader is closed before cmd and dr are reused for the main query.
            dr.Close()
        ElseIf next_hop_devid = 2 Then
            ' The device number is taken from the first column of the device's rdevtble row; if
            ' the name is absent, devno stays 0 and the next query filters on ref=0.
            cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = '" & Replace(nexthop_dev, "'", "''") & "' ", con)
            dr = cmd.ExecuteReader()
            If dr.HasRows Then
                dr.Read()
                devno = dr(0)
            End If
            dr.Close()
            ' Here each row is a next hop of the device other than deviceused, so in the loop
            ' dr(0) is a next-hop device name and dr(1) a next-hop IP. Setting the module-level
            ' src_prot to 'sr' makes routing_ok True and skips the area check, and the change
            ' persists after return.
            strsql = "select next_hop_devname,next_hopip,next_hopmask from " & riptbl & " where ref=" & devno & " and next_hop_devname<>'" & Replace(deviceused, "'", "''") & "'"
            int_area_num = 0
            src_prot = "sr"
        End If

        cmd = New OleDbCommand(strsql, con)
        dr = cmd.ExecuteReader()
        While dr.Read()
            routing_ok = False
            int_up = False
            ' A row with an empty, 'UA' or 'NA' address keeps routing_ok and int_up False, so it
            ' cannot pass the main test below.
            If dr(1) <> "" And dr(1) <> "UA" And dr(1) <> "NA" Then
                nb_ip = dr(1)
                ' next_hop_devid is overwritten for every usable row, so after the call it holds
                ' the id of the last such row examined.
                next_hop_devid = fetch_deviceid(dr(0))
                routing_ok = False
                int_up = interfaceup_check(nb_ip)
                ' check_routing is consulted only when the requested protocol equals src_prot and
                ' src_prot is a real protocol; 'dr' and 'sr' count as routed, and a protocol
                ' mismatch leaves routing_ok False.
                If protocol = src_prot And Not src_prot = "" And Not src_prot = "dr" And Not src_prot = "sr" Then
                    routing_ok = check_routing(protocol, nb_ip)
                ElseIf Not src_prot = "" And src_prot = "dr" Then
                    routing_ok = True
                ElseIf Not src_prot = "" And src_prot = "sr" Then
                    routing_ok = True
                End If
            End If

            area_ok = True
            ' Columns 6 to 10 exist only in the os query. When the areas differ, the link is still
            ' allowed if both ends are N/S areas connected to the backbone, if the local N/S area
            ' meets a T neighbour with both ends connected, or if either end lacks a backbone link
            ' but virtual_link is set. Example: local area 1 type N, neighbour area 0 type T, both
            ' connected, passes; differing areas with neither end connected and no virtual link
            ' fail.
            If src_prot = "o" Then
                nb_area_num = dr(6)
                nb_area_type = dr(7)
                nb_con_to_backbone = dr(8)
                virtual_link = dr(10)
                If int_area_num <> nb_area_num Then
                    area_ok = False
                    If (nb_area_type = "N" Or nb_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nb_con_to_backbone And con_to_backbone Then
                        area_ok = True
                    ElseIf (int_area_type = "N" Or int_area_type = "S") And nb_area_type = "T" And nb_con_to_backbone And con_to_backbone Then
                        area_ok = True
                    ElseIf (Not con_to_backbone Or Not nb_con_to_backbone) And virtual_link Then
                        area_ok = True
                    End If
                End If
            End If

            nat_ok = True
            ' check_dest_nat is called for its side effects: it resets dest_nat, src_nat and
            ' out_glob_des for this row's device before the main test reads them.
            If check_dest_nat(dr(0)) Then
                nat_ok = True
            End If

            ' When the candidate address is des_ip and the interface name holding des_ip contains
            ' LOOPBACK in any case, the path is completed at once, without the routing, area, AS
            ' or in_check tests.
            If dr(1) = des_ip Then
                intname = functoret_destipintname(des_ip)
                If InStr(UCase(intname), "LOOPBACK") > 0 Then
                    dr.Close()
                    calculatepath()
                    found = True
                    Return found
                End If
            End If

            ' There are three ways to reach the destination: plain delivery to des_ip with no NAT
            ' at either end, any row when the device does destination NAT, or des_ip reached while
            ' out_glob_des is set. The result is accepted only if routing, interface state, area,
            ' all caller flags and the AS number also agree.
            If ((dr(1) = des_ip And Not dest_nat And Not src_nat) Or (dest_nat And nat_ok) Or (dr(1) = des_ip And out_glob_des)) And routing_ok And int_up And area_ok And in_check And in_check1 And incheckforname And asnum = nxtdevasnum Then
                ' The reader is closed before calculatepath runs, so the function never returns
                ' with dr still open.
                dr.Close()
                calculatepath()
                found = True
                Return found
            End If
        End While
        dr.Close()
        Return found
    End Function

    ''' <summary>
    ''' Returns the int_name of the first riptbl row whose ip equals tmpdesip, or an empty string
    ''' when there is no such row.
    ''' </summary>
    Private Function functoret_destipintname(ByVal tmpdesip As String) As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim intname As String = ""
        cmd = New OleDbCommand("select int_name from " & riptbl & " where ip='" & Replace(tmpdesip, "'", "''") & "'", con)
        dr = cmd.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            intname = dr(0)
        End If
        dr.Close()
        Return intname
    End Function

    ''' <summary>
    ''' Returns the next-hop device's nat_status, which is also copied into dest_nat, and refreshes
    ''' src_nat and out_glob_des as shared state.
    ''' </summary>
    Private Function check_dest_nat(ByVal nexthop_dev As String) As Boolean
        Dim nat_status As Boolean = False
        ' dest_nat is cleared first, so a device with no NAT row reads as no NAT. src_nat is not
        ' cleared, so it keeps its previous value when src_dev has no row.
        dest_nat = False
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        cmd = New OleDbCommand("SELECT [" & tbl_nat_dev & "].[nat_status]  FROM " & tbl_nat_dev & " where [" & tbl_nat_dev & "].[dev_name] = '" & Replace(nexthop_dev, "'", "''") & "' ", con)
        dr = cmd.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            dest_nat = dr(0)
            nat_status = dr(0)
        End If
        dr.Close()

        cmd = New OleDbCommand("SELECT [" & tbl_nat_dev & "].[nat_status]  FROM " & tbl_nat_dev & " where [" & tbl_nat_dev & "].[dev_name] = '" & Replace(src_dev, "'", "''") & "' ", con)
        dr = cmd.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            src_nat = dr(0)
        End If
        dr.Close()

        ' out_glob_des is set True only when the next-hop device has no NAT entry whose
        ' outside_local differs from des_ip, which includes having no entries at all. Nothing here
        ' sets it back to False.
        cmd = New OleDbCommand("SELECT * FROM " & tbl_nat_dev & " INNER JOIN " & tbl_nat_inout & " ON [" & tbl_nat_dev & "].[dev_no]=[" & tbl_nat_inout & "].[ref] where [" & tbl_nat_dev & "].[dev_name] = '" & Replace(nexthop_dev, "'", "''") & "' and [" & tbl_nat_inout & "].[outside_local] <> '" & Replace(des_ip, "'", "''") & "'  ", con)
        dr = cmd.ExecuteReader()
        If Not dr.HasRows Then
            dr.Read()
            out_glob_des = True
        End If
        dr.Close()
        Return nat_status
    End Function

    ''' <summary>
    ''' The parameters nexthop_ip and des_ip shadow the module-level names used by fetch_otherips.
    ''' True means des_ip is confirmed reachable on dest_dev either through a NAT mapping inside the
    ''' next hop's subnet or through an interface flagged nat_outside_int.
    ''' </summary>
    Public Function same_subnet_check(ByVal nexthop_ip As String, ByVal nexthop_mask As String, ByVal des_ip As String, ByVal dest_dev As String) As Boolean
        Dim cmd As OleDbCommand
        Dim desparts() As String
        Dim dessubnet As String
        Dim dr, dr2, dr3 As OleDbDataReader
        Dim master_ip As String
        Dim ipparts(), maskparts() As String
        Dim nhsubnet, outside_local As String
        Dim same As Boolean = False

        ipparts = Split(nexthop_ip, ".")
        maskparts = Split(nexthop_mask, ".")
        nhsubnet = CStr(CLng(ipparts(0)) And CLng(maskparts(0)))
        For m As Integer = 1 To 3
            nhsubnet = nhsubnet & "." & CStr(CLng(ipparts(m)) And CLng(maskparts(m)))
        Next

        desparts = Split(des_ip, ".")
        maskparts = Split(nexthop_mask, ".")
        dessubnet = CStr(CLng(desparts(0)) And CLng(maskparts(0)))
        For n As Integer = 1 To 3
            dessubnet = dessubnet & "." & CStr(CLng(desparts(n)) And CLng(maskparts(n)))
        Next

        If StrComp(nhsubnet, dessubnet, CompareMethod.Text) = 0 Then
            same = True
        End If

        ' A subnet match alone is not enough. dest_dev must map outside_global des_ip to an
        ' outside_local, that outside_local must be a sub_ip in eth_iplist, and its master_ip must
        ' be an interface address of dest_dev.
        If same Then
            same = False
            cmd = New OleDbCommand("SELECT [" & tbl_nat_inout & "].[outside_local] FROM " & tbl_nat_dev & " INNER JOIN " & tbl_nat_inout & " ON [" & tbl_nat_dev & "].[dev_no]=[" & tbl_nat_inout & "].[ref] where [" & tbl_nat_dev & "].[dev_name] = '" & Replace(dest_dev, "'", "''") & "' and [" & tbl_nat_inout & "].[outside_global] = '" & Replace(des_ip, "'", "''") & "' ", con)
            dr = cmd.ExecuteReader()
            While dr.Read()
                outside_local = dr(0)
                cmd = New OleDbCommand("SELECT master_ip FROM eth_iplist where sub_ip = '" & Replace(outside_local, "'", "''") & "' and sub_ip <> 'UA'  ", con)
                dr2 = cmd.ExecuteReader()
                While dr2.Read()
                    master_ip = dr2(0)
                    cmd = New OleDbCommand("SELECT * FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = '" & Replace(dest_dev, "'", "''") & "' and  [" & riptbl & "].[ip] = '" & Replace(master_ip, "'", "''") & "' ", con)
                    dr3 = cmd.ExecuteReader()
                    If dr3.HasRows Then
                        dr3.Read()
                        dr3.Close()
                        same = True
                        ' Exit While leaves only the dr2 loop; the same check after dr2 closes
                        ' then leaves the outer loop.
                        Exit While
                    End If
                    dr3.Close()
                End While
                dr2.Close()
                If same Then
                    Exit While
                End If
            End While
            dr.Close()
        End If

        ' This fallback applies when the subnets differ or the NAT chain failed. The result
        ' becomes the nat_outside_int value of dest_dev's interface whose ip is des_ip, and stays
        ' False if there is none.
        If Not same Then
            cmd = New OleDbCommand("SELECT [" & riptbl & "].[nat_outside_int] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = '" & Replace(dest_dev, "'", "''") & "' and  [" & riptbl & "].[ip] = '" & Replace(des_ip, "'", "''") & "' ", con)
            dr = cmd.ExecuteReader()
            If dr.HasRows Then
                dr.Read()
                same = dr(0)
            End If
            dr.Close()
        End If
        Return same
    End Function

    ''' <summary>
    ''' Returns True when ipadd's riptbl row lists a next hop whose network, computed with the
    ''' next-hop mask, equals ipadd's network under its own mask. It returns False when there is no
    ''' row or the next-hop fields are unusable.
    ''' </summary>
    Public Function route_subnetcal(ByVal ipadd As String) As Boolean
        Dim cmd As OleDbCommand
        Dim mask As String
        Dim maskparts() As String
        Dim ipsubnet As String
        Dim dr As OleDbDataReader
        Dim ipparts() As String
        Dim nh_ip As String
        Dim nhparts() As String
        Dim nh_mask As String
        Dim nhmaskparts() As String
        Dim nhsubnet As String
        Dim result As Boolean
        Dim cmp, n, o As Integer

        cmd = New OleDbCommand("SELECT mask,next_hopip, next_hopmask  from " & riptbl & " where ip = '" & Replace(ipadd, "'", "''") & "'", con)
        dr = cmd.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            mask = dr(0)
            ipparts = Split(ipadd, ".")
            maskparts = Split(mask, ".")
            ipsubnet = CStr(CLng(ipparts(0)) And CLng(maskparts(0)))
            For n = 1 To 3
                ipsubnet = ipsubnet & "." & CStr(CLng(ipparts(n)) And CLng(maskparts(n)))
            Next

            ' Empty, 'UA' or 'NA' next-hop values give False without any subnet arithmetic, which
            ' avoids converting non-numeric octets with CLng.
            If dr(1) <> "" And dr(2) <> "" And dr(1) <> "UA" And dr(2) <> "UA" And dr(1) <> "NA" And dr(2) <> "NA" Then
                nh_ip = dr(1)
                nh_mask = dr(2)
                nhparts = Split(nh_ip, ".")
                nhmaskparts = Split(nh_mask, ".")
                nhsubnet = CStr(CLng(nhparts(0)) And CLng(nhmaskparts(0)))
                For o = 1 To 3
                    nhsubnet = nhsubnet & "." & CStr(CLng(nhparts(o)) And CLng(nhmaskparts(o)))
                Next
                cmp = StrComp(ipsubnet, nhsubnet, CompareMethod.Text)
                If cmp = 0 Then
                    result = True
                Else
                    result = False
                End If
            Else
                result = False
            End If
        End If
        dr.Close()
        Return result
    End Function

End Module
