' Decides whether a next-hop device can pass traffic onward by a static route or a default
' gateway, and counts the usable onward interfaces of a next-hop device for a routing protocol.
' Every function queries the shared OleDb connection con through the module's table-name
' variables. They read and write module-level state such as stnxthopip, sta_dev, defgateip_add,
' def_dev, des_ip, source_dev_int and the OSPF area fields. A candidate next hop is rejected when
' it is unassigned, already in used_ip, owned by the current device, listed as a current or source
' interface, down, or refused by route_subnetcal. same_subnet_check1 supplies the masked-address
' comparison that static routes need.
Imports System.Data.OleDb

Partial Module modcon

#Region "Connection For Milestone 1"
    ''' <summary>
    ''' Walks the static routes stored for nexthop_dev and returns True at the first route whose
    ''' next hop passes every check. On True, stnxthopip and sta_dev hold that route's next hop and
    ''' its owning device. On False they hold values from the last row examined.
    ''' </summary>
    Private Function condtocheck_staticrouting(ByVal nexthop_dev As String, ByVal current_dev_int() As String, ByVal current_dev As String, ByVal used_ip() As String) As Boolean
        Dim con_staticrouting As Boolean
        Dim ci_status As Boolean
        Dim st_devno As Integer
        Dim nexthop_dev_intip As String
        Dim nexthop_dev_intmask As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim dr1 As OleDbDataReader
        Dim samesubnet_check As Boolean
        Dim routeinthelist As Boolean
        Dim routeing_subnet_check As Boolean
        Dim in_currentdev_check As Boolean
        Dim in_sourcedev_check As Boolean

        ' Resolves the device name to its dev_no. If no device matches, st_devno stays 0 and the
        ' route query below looks up refdev = 0.
        cmd = New OleDbCommand("SELECT [" + rdevtble + "].[dev_no]  FROM " + rdevtble + " where [" + rdevtble + "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("?", If(nexthop_dev, ""))
        dr = cmd.ExecuteReader()
        If dr.HasRows() Then
            dr.Read()
            st_devno = CInt(dr.Item(0))
        End If
        dr.Close()

        con_staticrouting = False
        routeinthelist = False
        ' Columns are read by position: 0 is the network compared with the destination, 1 is its
        ' mask, 2 is the next-hop address. The column order of staticroutedet therefore matters.
        cmd = New OleDbCommand("select * from staticroutedet where refdev = " & st_devno, con)
        dr = cmd.ExecuteReader() 'command for variable
        If dr.HasRows() Then
            Do While dr.Read
                nexthop_dev_intip = dr.Item(0)
                nexthop_dev_intmask = dr.Item(1)
                stnxthopip = dr.Item(2)
                ' Reset for each route so that one row's loop result does not carry over to the
                ' next.
                routeinthelist = False
                'Responsible code to cover the loop senario'
                For i = 0 To UBound(used_ip)
                    If stnxthopip = used_ip(i) Then
                        routeinthelist = True
                        Exit For
                    End If
                Next
                ' A next hop that is one of the current device's or the source device's own
                ' addresses would send traffic back, so it is flagged here and rejected at the
                ' final test.
                in_currentdev_check = False
                For i = 0 To UBound(current_dev_int)
                    If stnxthopip = current_dev_int(i) Then
                        in_currentdev_check = True
                        Exit For
                    End If
                Next
                in_sourcedev_check = False
                For i = 0 To UBound(source_dev_int)
                    If stnxthopip = source_dev_int(i) Then
                        in_sourcedev_check = True
                        Exit For
                    End If
                Next
                ' "UA" marks an unassigned next hop, and the interface check is skipped for it.
                ' ci_status may then still hold an earlier row's value, but the final test rejects
                ' "UA" on its own.
                If StrComp(stnxthopip, "UA", CompareMethod.Text) <> 0 Then
                    ci_status = interfaceup_check(stnxthopip)
                End If

                ' Finds the device that owns the next-hop address. That owner must differ from
                ' current_dev for the route to be accepted.
                cmd = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], [" + riptbl + "].[ip] FROM " + rdevtble + " INNER JOIN " + riptbl + " ON [" + rdevtble + "].[dev_no]=[" + riptbl + "].[ref] where [" + riptbl + "].[ip] = ? ", con)
                cmd.Parameters.AddWithValue("?", If(stnxthopip, ""))
                dr1 = cmd.ExecuteReader()
                If dr1.HasRows() Then
                    dr1.Read()
                    sta_dev = dr1.Item(0)
                End If
                dr1.Close()
                samesubnet_check = False
                samesubnet_check = same_subnet_check1(des_ip, nexthop_dev_intip, nexthop_dev_intmask)
                If samesubnet_check = False Then
                    Dim otherip As String

                    ' Fallback when des_ip does not match: another address of the next hop's
                    ' device is tested against the route network instead. VB string comparison
                    ' treats Nothing as "", so a device with no other address is skipped.
                    otherip = fetch_otheripaddress_of_destinationdevice(sta_dev)
                    If otherip <> "" And otherip <> "UA" Then
                        samesubnet_check = same_subnet_check1(otherip, nexthop_dev_intip, nexthop_dev_intmask)
                    End If
                End If
                routeing_subnet_check = False
                ' route_subnetcal is consulted only if some interface of nexthop_dev lists this
                ' route's next hop as its own next_hopip. If none does, routeing_subnet_check
                ' stays False and the route is refused.
                cmd = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], [" + riptbl + "].[ip],[" + riptbl + "].[next_hopip] FROM " + rdevtble + " INNER JOIN " + riptbl + " ON [" + rdevtble + "].[dev_no]=[" + riptbl + "].[ref] where [" + rdevtble + "].[dev_name] = ? ", con)
                cmd.Parameters.AddWithValue("?", If(nexthop_dev, ""))
                dr1 = cmd.ExecuteReader()
                While dr1.Read
                    If dr1.Item(2) = stnxthopip And dr1.Item(2) <> "UA" And StrComp(stnxthopip, "UA", CompareMethod.Text) <> 0 Then
                        routeing_subnet_check = route_subnetcal(stnxthopip)
                        Exit While
                    End If
                End While
                dr1.Close()
                ' All eight conditions must hold together. Failing any one moves on to the next
                ' stored route.
                If StrComp(stnxthopip, "UA", CompareMethod.Text) <> 0 And routeinthelist = False And sta_dev <> current_dev And in_currentdev_check = False And in_sourcedev_check = False And ci_status = True And routeing_subnet_check = True And samesubnet_check = True Then
                    con_staticrouting = True
                    ' The outer reader is closed before Exit Do leaves the loop.
                    dr.Close()
                    Exit Do
                End If
            Loop
            dr.Close()
        End If
        Return con_staticrouting
    End Function

    ''' <summary>
    ''' Returns the ip of the first interface of strtmpdev whose address differs from des_ip. It
    ''' returns Nothing when the device has no such interface. The row chosen depends on the order
    ''' the provider returns.
    ''' </summary>
    Private Function fetch_otheripaddress_of_destinationdevice(ByVal strtmpdev As String) As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim strtmpdip As String = Nothing

        cmd = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], [" + riptbl + "].[ip], [" + riptbl + "].[next_hopip],[" + riptbl + "].[next_hop_devname],[" + riptbl + "].[next_hop_intname],[" + riptbl + "].[int_status],[" + riptbl + "].[mask] FROM " + rdevtble + " INNER JOIN " + riptbl + " ON [" + rdevtble + "].[dev_no]=[" + riptbl + "].[ref] where [" + rdevtble + "].[dev_name] = ? and [" + riptbl + "].[ip] <> ? ", con)
        cmd.Parameters.AddWithValue("?", If(strtmpdev, ""))
        cmd.Parameters.AddWithValue("?", If(des_ip, ""))
        dr = cmd.ExecuteReader()
        If dr.HasRows() Then
            dr.Read()
            strtmpdip = dr.Item(1)
        End If
        dr.Close()
        Return strtmpdip
    End Function

    ''' <summary>
    ''' Masks both addresses octet by octet with stdmask and compares the resulting dotted strings.
    ''' Each argument must contain at least four dot-separated numbers, otherwise Split indexing or
    ''' CLng raises an error.
    ''' </summary>
    Public Function same_subnet_check1(ByVal dip As String, ByVal stdip As String, ByVal stdmask As String) As Boolean
        Dim same_subnet As Boolean
        Dim firstsubnet As String
        Dim destination_ip_dc_field() As String
        Dim nexthopip_ic_field() As String
        Dim nexthopmask_ic_field() As String
        Dim firstsubnet2 As String
        same_subnet = False
        nexthopip_ic_field = Split(stdip, ".")
        nexthopmask_ic_field = Split(stdmask, ".")
        firstsubnet2 = CLng(nexthopip_ic_field(0)) And CLng(nexthopmask_ic_field(0))
        For j = 1 To 3
            firstsubnet2 = firstsubnet2 & "." & (CLng(nexthopip_ic_field(j)) And CLng(nexthopmask_ic_field(j)))
        Next
        destination_ip_dc_field = Split(dip, ".")
        ' The destination side is masked with the same mask stdmask as the route network.
        nexthopmask_ic_field = Split(stdmask, ".")
        firstsubnet = CLng(destination_ip_dc_field(0)) And CLng(nexthopmask_ic_field(0))
        For j = 1 To 3
            firstsubnet = firstsubnet & "." & (CLng(destination_ip_dc_field(j)) And CLng(nexthopmask_ic_field(j)))
        Next

        ' Equal masked strings mean both addresses lie in the same network. A text comparison is
        ' enough because both strings are built in the same decimal format.
        If StrComp(firstsubnet2, firstsubnet, CompareMethod.Text) = 0 Then
            same_subnet = True
        End If
        Return same_subnet

    End Function
    ''' <summary>
    ''' Checks whether the default gateway configured for nexthop_dev is a usable next hop. On True,
    ''' defgateip_add and def_dev hold the gateway address and its owning device.
    ''' </summary>
    Private Function condtocheck_defaultgateway(ByVal used_ip() As String, ByVal nexthop_dev As String, ByVal current_dev1 As String) As Boolean
        Dim con_defaultgateway As Boolean
        Dim ci_status As Boolean
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim routeing_subnet_check As Boolean
        Dim in_currentdev_check As Boolean
        Dim in_usedip_check As Boolean
        Dim in_sourcedev_check As Boolean

        Dim dt10 As DataTable = New DataTable()
        ' Each column of the default_gateway row is named after a device, and its value is that
        ' device's gateway address.
        Dim adp10 As OleDbDataAdapter = New OleDbDataAdapter(" SELECT * from " + rvblestble + " where Config_Variable = 'default_gateway' ", con)
        adp10.Fill(dt10)

        For Each drrow1 As DataRow In dt10.Rows
            For Each dc1 As DataColumn In dt10.Columns
                ' The gateway address is taken only from the column named after nexthop_dev, and
                ' the checks below run only for that column.
                If dc1.ColumnName = nexthop_dev Then
                    defgateip_add = CStr(drrow1.Item(dc1))
                    ' Flags are reset only when the matching column is reached, because every
                    ' other column is skipped by the Continue For below.
                    con_defaultgateway = False
                    in_usedip_check = False
                End If
                If dc1.ColumnName <> nexthop_dev Then
                    Continue For
                End If
                'Responsible code to cover the loop senario'
                For i = 0 To UBound(used_ip)
                    If defgateip_add = used_ip(i) Then
                        in_usedip_check = True
                        Exit For
                    End If
                Next
                in_currentdev_check = False
                For i = 0 To UBound(current_dev_int)
                    If defgateip_add = current_dev_int(i) Then
                        in_currentdev_check = True
                        Exit For
                    End If
                Next
                in_sourcedev_check = False
                For i = 0 To UBound(source_dev_int)
                    If defgateip_add = source_dev_int(i) Then
                        in_sourcedev_check = True
                        Exit For
                    End If
                Next
                ' This path uses "Unassigned" as its sentinel for no gateway, while static routes
                ' use "UA".
                If StrComp(defgateip_add, "Unassigned", CompareMethod.Text) <> 0 Then
                    ci_status = interfaceup_check(defgateip_add)
                End If

                ' Finds the device owning the gateway address. It must not be current_dev1.
                cmd = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], [" + riptbl + "].[ip] FROM " + rdevtble + " INNER JOIN " + riptbl + " ON [" + rdevtble + "].[dev_no]=[" + riptbl + "].[ref] where [" + riptbl + "].[ip] = ? ", con)
                cmd.Parameters.AddWithValue("?", If(defgateip_add, ""))
                dr = cmd.ExecuteReader()
                If dr.HasRows() Then
                    dr.Read()
                    def_dev = dr.Item(0)
                End If
                dr.Close()

                routeing_subnet_check = False
                ' As for static routes, route_subnetcal runs only if some interface of nexthop_dev
                ' lists the gateway as its next_hopip.
                cmd = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], [" + riptbl + "].[ip],[" + riptbl + "].[next_hopip] FROM " + rdevtble + " INNER JOIN " + riptbl + " ON [" + rdevtble + "].[dev_no]=[" + riptbl + "].[ref] where [" + rdevtble + "].[dev_name] = ? ", con)
                cmd.Parameters.AddWithValue("?", If(nexthop_dev, ""))
                dr = cmd.ExecuteReader()
                While dr.Read
                    If dr.Item(2) = defgateip_add And dr.Item(2) <> "UA" And StrComp(defgateip_add, "Unassigned", CompareMethod.Text) <> 0 Then
                        routeing_subnet_check = route_subnetcal(defgateip_add)
                        Exit While
                    End If
                End While
                dr.Close()
                ' Unlike the static-route test, this one does not compare against des_ip. A
                ' gateway is accepted from reachability and loop checks alone.
                If StrComp(defgateip_add, "Unassigned", CompareMethod.Text) <> 0 And in_usedip_check = False And def_dev <> current_dev1 And in_currentdev_check = False And in_sourcedev_check = False And ci_status = True And routeing_subnet_check = True Then
                    con_defaultgateway = True
                    Exit For
                End If
            Next dc1
            ' Only the first row of the result is examined.
            Exit For
        Next drrow1
        ' Stays False when the table has no row or no column named nexthop_dev, since a Boolean
        ' starts as False.
        Return con_defaultgateway
    End Function

    ''' <summary>
    ''' Counts the interfaces of nexthop_dev, other than nexthop_ip, that qualify as onward hops for
    ''' the active protocol src_prot. The "r" and "e" queries return seven columns, and any other
    ''' value uses the OSPF query with area columns.
    ''' </summary>
    Private Function function_toreturn_levels(ByVal protocol As String, ByVal nxtdevasnum As Integer, ByVal nexthop_dev As String) As Integer
        Dim avg_nextdev_number As Integer
        Dim counter As Integer
        Dim fillvalue As Boolean
        Dim ahop_ip As String
        Dim condition1 As Boolean
        Dim condition2 As Boolean
        Dim sel_command As String
        Dim ospf_virtual_switch_Link As Boolean
        Dim r1 As OleDbCommand
        Dim r11 As OleDbDataReader

        If src_prot = "r" Then
            sel_command = "SELECT [" + rdevtble + "].[dev_name], [" + riptbl + "].[ip], [" + riptbl + "].[next_hopip],[" + riptbl + "].[next_hop_devname],[" + riptbl + "].[next_hop_intname],[" + riptbl + "].[int_status],[" + riptbl + "].[mask] FROM " + rdevtble + " INNER JOIN " + riptbl + " ON [" + rdevtble + "].[dev_no]=[" + riptbl + "].[ref] where [" + rdevtble + "].[dev_name] = ? and [" + riptbl + "].[ip] <> ? "
            r1 = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], [" + riptbl + "].[ip], [" + riptbl + "].[next_hopip],[" + riptbl + "].[next_hop_devname],[" + riptbl + "].[next_hop_intname],[" + riptbl + "].[int_status],[" + riptbl + "].[mask] FROM " + rdevtble + " INNER JOIN " + riptbl + " ON [" + rdevtble + "].[dev_no]=[" + riptbl + "].[ref] where [" + rdevtble + "].[dev_name] = ? and [" + riptbl + "].[ip] <> ? ", con)
            r1.Parameters.AddWithValue("?", If(nexthop_dev, ""))
            r1.Parameters.AddWithValue("?", If(nexthop_ip, ""))
            r11 = r1.ExecuteReader()
        ElseIf src_prot = "e" Then
            sel_command = "SELECT [" + eidevtble + "].[dev_name], [" + eiiptbl + "].[ip], [" + eiiptbl + "].[next_hopip],[" + eiiptbl + "].[next_hop_devname],[" + eiiptbl + "].[next_hop_intname],[" + eiiptbl + "].[int_status],[" + eiiptbl + "].[mask] FROM " + eidevtble + " INNER JOIN " + eiiptbl + " ON [" + eidevtble + "].[dev_no]=[" + eiiptbl + "].[ref] where [" + eidevtble + "].[dev_name] = ? and [" + eiiptbl + "].[ip] <> ? "
            r1 = New OleDbCommand("SELECT [" + eidevtble + "].[dev_name], [" + eiiptbl + "].[ip], [" + eiiptbl + "].[next_hopip],[" + eiiptbl + "].[next_hop_devname],[" + eiiptbl + "].[next_hop_intname],[" + eiiptbl + "].[int_status],[" + eiiptbl + "].[mask] FROM " + eidevtble + " INNER JOIN " + eiiptbl + " ON [" + eidevtble + "].[dev_no]=[" + eiiptbl + "].[ref] where [" + eidevtble + "].[dev_name] = ? and [" + eiiptbl + "].[ip] <> ? ", con)
            r1.Parameters.AddWithValue("?", If(nexthop_dev, ""))
            r1.Parameters.AddWithValue("?", If(nexthop_ip, ""))
            r11 = r1.ExecuteReader()
            ' In the "e" branch, the AS number comes from the device named on the first row. In
            ' the other branches avg_nextdev_number stays 0.
            If r11.HasRows() Then
                r11.Read()
                avg_nextdev_number = fetchasnum(r11.Item(0))
            End If
        Else
            sel_command = "SELECT [" + osdevtble + "].[dev_name], [" + osiptbl + "].[ip], [" + osiptbl + "].[next_hopip],[" + osiptbl + "].[next_hop_devname],[" + osiptbl + "].[next_hop_intname],[" + osiptbl + "].[int_status],[" + osiptbl + "].[int_area_num],[" + osiptbl + "].[int_area_type],[" + osiptbl + "].[con_to_backbone],[" + osiptbl + "].[mask],[" + osdevtble + "].[virtual_link] FROM " + osdevtble + " INNER JOIN " + osiptbl + " ON [" + osdevtble + "].[dev_no]=[" + osiptbl + "].[ref] where [" + osdevtble + "].[dev_name] = ? and [" + osiptbl + "].[ip] <> ? "
            r1 = New OleDbCommand("SELECT [" + osdevtble + "].[dev_name], [" + osiptbl + "].[ip], [" + osiptbl + "].[next_hopip],[" + osiptbl + "].[next_hop_devname],[" + osiptbl + "].[next_hop_intname],[" + osiptbl + "].[int_status],[" + osiptbl + "].[int_area_num],[" + osiptbl + "].[int_area_type],[" + osiptbl + "].[con_to_backbone],[" + osiptbl + "].[mask],[" + osdevtble + "].[virtual_link] FROM " + osdevtble + " INNER JOIN " + osiptbl + " ON [" + osdevtble + "].[dev_no]=[" + osiptbl + "].[ref] where [" + osdevtble + "].[dev_name] = ? and [" + osiptbl + "].[ip] <> ? ", con)
            r1.Parameters.AddWithValue("?", If(nexthop_dev, ""))
            r1.Parameters.AddWithValue("?", If(nexthop_ip, ""))
            r11 = r1.ExecuteReader()
        End If
        ' The first reader is closed before the same query runs again through sel_command to walk
        ' all rows.
        r11.Close()

        r1 = New OleDbCommand(sel_command, con)
        r1.Parameters.AddWithValue("?", If(nexthop_dev, ""))
        r1.Parameters.AddWithValue("?", If(nexthop_ip, ""))
        r11 = r1.ExecuteReader()

        counter = 0
        Do While r11.Read()
            condition1 = False
            condition2 = False
            ' An interface with an empty or "UA" address keeps both conditions False, so it can
            ' never be counted.
            If r11.Item(1) <> "" And r11.Item(1) <> "UA" Then
                ahop_ip = r11.Item(1)
                ' condition1 is evaluated only when the requested protocol equals src_prot.
                ' Otherwise it stays False, and no interface qualifies.
                If protocol = src_prot And src_prot <> "" Then
                    condition1 = check_routing(protocol, ahop_ip)
                End If
                condition2 = interfaceup_check(ahop_ip)
            End If
            ' Columns 6, 7, 8 and 10 exist only in the OSPF query, so the next-hop area fields are
            ' refreshed from the row only when src_prot is "o".
            If src_prot = "o" Then
                nxt_int_area_num = r11.Item(6)
                nxt_int_area_type = r11.Item(7)
                nxt_con_to_backbone = r11.Item(8)
                ospf_virtual_switch_Link = r11.Item(10)
            End If
            fillvalue = True
            ' Interfaces in a different area count only in three cases. Both areas are N or S and
            ' both connect to the backbone. Or the current area is N or S, the next is T, and both
            ' connect to the backbone. Or either side lacks a backbone connection but the device
            ' has a virtual link.
            If int_area_num <> nxt_int_area_num Then
                fillvalue = False
                If (nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone And con_to_backbone Then
                    fillvalue = True
                ElseIf (int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone And con_to_backbone Then
                    fillvalue = True
                ElseIf (Not con_to_backbone Or Not nxt_con_to_backbone) And ospf_virtual_switch_Link Then
                    fillvalue = True
                End If
            End If


            ' Besides the per-row checks, the module flags in_check, in_check1 and incheckforname
            ' must all be True. nxtdevasnum must also equal avg_nextdev_number, which stays 0 for
            ' "r" and OSPF, so callers using those protocols get counts only when they pass 0.
            If r11.Item(1) <> nexthop_ip And (r11.Item(1) <> "UA" And r11.Item(1) <> "") And StrComp(r11.Item(1), "Unassigned", CompareMethod.Text) <> 0 And r11.Item(1) <> ip_current And r11.Item(1) <> ip_prev And condition1 = True And condition2 = True And fillvalue = True And in_check = True And in_check1 = True And incheckforname = True And nxtdevasnum = avg_nextdev_number Then
                counter = counter + 1
            End If
        Loop
        r11.Close()
        ' A count of 0 means nexthop_dev offers no qualifying onward interface.
        function_toreturn_levels = counter
    End Function
#End Region

End Module
