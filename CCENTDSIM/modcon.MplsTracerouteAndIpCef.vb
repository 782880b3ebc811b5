' Simulates an MPLS traceroute and handles several related command and configuration helpers, all
' by querying OleDb tables whose names are held in module variables over the shared connection
' con. routetrace_formpls takes the destination from query_rec, checks that ip cef is enabled for
' deviceused and collects the source device's interface addresses. It then relies on path_find and
' the shared path, all_paths and leaset_path_end state to build the reply in response. The two
' path helpers form a depth-first search: one extends path and used_ip with a next hop, the other
' pushes that device's unvisited addresses onto IpAddress and pops them on dead ends, and
' calculatepath is called whenever the destination is reached. The remaining routines erase a
' per-device configuration value, build the key for show commands, collapse spaces, and record
' whether all ISDN settings are present.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Management
Imports System.Threading
Partial Module modcon
    ''' <summary>
    ''' Follows one hop from src1_ip and returns the updated stack index k. When the next hop is
    ''' usable, is not one of the source's own addresses and MPLS is enabled, it is appended to
    ''' used_ip and path. The call then either finishes at des_ip or queues the next device's other
    ''' addresses. When the next hop is usable but fails the other checks, this step is undone by
    ''' dropping k and the last path entry. An empty or "UA" next hop leaves k unchanged.
    ''' </summary>
    Private Function condforpathfind_for_nexthopip_formpls(ByVal src1_ip As String, ByVal src_ipaddress() As String, ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByRef used_ip() As String, ByVal k As Integer, ByRef IpAddress() As String) As Integer
        Dim nexthop_dev1 As String = ""
        Dim nexthop_ip1 As String = ""
        Dim nexthop_intname_1 As String
        Dim nexthop_intname_2 As String
        Dim routerdev_intip As String = ""
        Dim int_name_1 As String = ""
        Dim nexthop_intname1 As String = ""
        Dim cmdsc As OleDbCommand
        Dim readdata As OleDbDataReader
        Dim nexthop_ip_exists As Boolean
        Dim devno As Integer
        Dim mplsenbl As Boolean
        Dim un_ip As Boolean
        Dim nexthop_ele As String
        Dim shwip As String
        nexthop_ele = ""
        shwip = ""
        Dim path_ind1 As String
        ' Only the first matching row is read, so if an address appears on several rows, the rest
        ' are ignored.
        cmdsc = New OleDbCommand("SELECT " & "[" & rdevtble & "]" & "." & "[" & "dev_name" & "]" & ", " & "[" & riptbl & "]" & "." & "[" & "ip" & "]" & "," & "[" & riptbl & "]" & "." & "[" & "next_hopip" & "]" & "," & "[" & riptbl & "]" & "." & "[" & "next_hop_devname" & "]" & "," & "[" & riptbl & "]" & "." & "[" & "next_hop_intname" & "]" & "," & "[" & riptbl & "]" & "." & "[" & "next_hopmask" & "]" & "," & "[" & riptbl & "]" & "." & "[" & "int_name" & "]" & " " & "FROM" & " " & rdevtble & " " & "INNER JOIN" & " " & riptbl & " " & "ON" & " " & "[" & rdevtble & "]" & "." & "[" & "dev_no" & "]" & "=" & "[" & riptbl & "]" & "." & "[" & "ref" & "]" & " where " & "[" & riptbl & "]" & "." & "[" & "ip" & "]" & "  = " & "?" & " ", con)
        cmdsc.Parameters.AddWithValue("?", If(src1_ip, ""))
        readdata = cmdsc.ExecuteReader
        If readdata.HasRows Then

            readdata.Read()
            nexthop_ip_exists = False
            ' Column positions follow the SELECT list, so the names here do not match the columns.
            ' routerdev_intip holds next_hop_devname, shwip holds next_hop_intname, int_name_1
            ' holds next_hopmask and nexthop_intname1 holds int_name.
            routerdev_intip = readdata.Item(3)
            nexthop_ip1 = readdata.Item(2)
            int_name_1 = readdata.Item(5)
            shwip = readdata.Item(4)
            nexthop_intname1 = readdata.Item(6)
            ' mplsenbl is set only here, so it stays False when there is no row or the next hop is
            ' empty or "UA", and the append branch below cannot run.
            If nexthop_ip1 <> "" And nexthop_ip1 <> "UA" Then
                nexthop_intname_1 = nexthop_ip1
                ' MPLS is checked on the next-hop device, using its device number and the next-hop
                ' interface name.
                devno = functoret_devnumfrom_routdevtable(routerdev_intip)
                mplsenbl = checkmplsenabled(shwip, devno, routerdev_intip)
            End If
        End If
        readdata.Close()
        Dim i As Integer
        Dim unassgnedip As Boolean
        Dim sourip_checkflag As Boolean
        unassgnedip = False
        sourip_checkflag = False
        ' A next hop equal to any of the source device's own addresses would lead the search back
        ' to the start, so it is flagged and not followed.
        For i = 0 To UBound(src_ipaddress)
            If nexthop_ip1 = src_ipaddress(i) Then
                sourip_checkflag = True
                Exit For

            End If
        Next

        If nexthop_ip1 <> "UA" And nexthop_ip1 <> "" And nexthop_ip1 <> "NA" And sourip_checkflag = False And mplsenbl = True Then
            ' uip_index stays ByVal: the caller raises its own by one after this call, which
            ' keeps it in step with the used_ip grown here.
            uip_index = uip_index + 1
            If path(UBound(path)) <> "" Then
                path_ind1 = UBound(path) + 1
            Else
                path_ind1 = UBound(path)
            End If
            ReDim Preserve used_ip(uip_index)
            ReDim Preserve path(CInt(path_ind1))
            used_ip(uip_index) = nexthop_ip1
            path(CInt(path_ind1)) = nexthop_ip1
            If nexthop_ip1 = des_ip And mplsenbl = True Then
                calculatepath()
                Exit Function
            Else
                ' k is threaded through so that the other addresses of the next-hop device are
                ' pushed above the current stack top.
                k = fetch_otheripsfor_nexthopdev1_formpls(routerdev_intip, nexthop_ip1, used_ip, IpAddress, k)
            End If
        ElseIf (nexthop_ip1 <> "UA" And nexthop_ip1 <> "" And nexthop_ip1 <> "NA") Then
            ' Backtracking drops the current candidate and the last path entry. A one-element path
            ' becomes ReDim Preserve path(-1), which leaves an empty array.
            k = k - 1
            path_ind1 = UBound(path) - 1
            ReDim Preserve path(CInt(path_ind1))


        End If
        condforpathfind_for_nexthopip_formpls = k
    End Function

    ''' <summary>
    ''' Reads every address of device nexthop_dev1 in three passes of the same query. The first pass
    ''' sets the MPLS flag and stops early at the destination, the second counts unvisited
    ''' candidates, and the third appends them to IpAddress. With no candidates it pops IpAddress(k)
    ''' and cuts path back. Declared without a return type, it returns Object, and an early Exit
    ''' Function returns Nothing, which the Integer caller receives as 0.
    ''' </summary>
    Private Function fetch_otheripsfor_nexthopdev1_formpls(ByVal nexthop_dev1 As String, ByVal nexthop_ip1 As String, ByVal used_ip() As String, ByRef IpAddress() As String, ByVal k As Integer)
        Dim cmdsc_n As OleDbCommand
        Dim readdata As OleDbDataReader
        Dim unassignedip As Boolean
        Dim existip_flag As Boolean
        Dim IPNumber_forappend As String = ""
        Dim int_name As String
        Dim nxt_ip As String
        Dim n_nexthop_ele As String
        Dim nxt_intname As String
        Dim shwip As String = ""
        Dim nexthop_intname2 As String
        Dim devno As Integer
        Dim mplsenbl_nxtdev As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim un_ip As Boolean
        cmdsc_n = New OleDbCommand("SELECT " & "[" & rdevtble & "]" & "." & "[" & "dev_name" & "]" & "," & "[" & riptbl & "]" & "." & "[" & "ip" & "]" & "," & "[" & riptbl & "]" & "." & "[" & "int_name" & "]" & " FROM" & " " & rdevtble & " " & "INNER JOIN" & " " & riptbl & " " & "ON" & " " & "[" & rdevtble & "]" & "." & "[" & "dev_no" & "]" & "=" & " " & "[" & riptbl & "]" & "." & "[" & "ref" & "]" & " where " & "[" & rdevtble & "]" & "." & "[" & "dev_name" & "]" & " = " & "?", con)
        cmdsc_n.Parameters.AddWithValue("?", If(nexthop_dev1, ""))
        readdata = cmdsc_n.ExecuteReader
        While readdata.Read()
            un_ip = False
            ' mplsenbl_nxtdev is recomputed for each row other than the arriving address, so its
            ' value is that of the latest such row. Every call uses the same devno because the
            ' device is fixed.
            If readdata.Item(1) <> "" And readdata.Item(1) <> "UA" And readdata.Item(1) <> nexthop_ip1 Then
                n_nexthop_ele = readdata(2)
                devno = functoret_devnumfrom_routdevtable(nexthop_dev1)
                mplsenbl_nxtdev = checkmplsenabled(n_nexthop_ele, devno, nexthop_dev1)
                nxt_ip = readdata.Item(1)
                shwip = readdata.Item(2)
            End If
            ' The destination test runs on every row, so reaching des_ip on this device ends the
            ' search before any candidates are queued.
            If (readdata.Item(1) = des_ip And mplsenbl_nxtdev = True) Then
                readdata.Close()
                calculatepath()
                Exit Function
            End If
        End While
        readdata.Close()


        ' The second pass only counts candidates, so IpAddress can be resized once to exactly p
        ' extra slots before they are filled.
        cmdsc_n = New OleDbCommand("SELECT " & "[" & rdevtble & "]" & "." & "[" & "dev_name" & "]" & "," & "[" & riptbl & "]" & "." & "[" & "ip" & "]" & "," & "[" & riptbl & "]" & "." & "[" & "int_name" & "]" & " FROM" & " " & rdevtble & " " & "INNER JOIN" & " " & riptbl & " " & "ON" & " " & "[" & rdevtble & "]" & "." & "[" & "dev_no" & "]" & "=" & "[" & riptbl & "]" & "." & "[" & "ref" & "]" & " where " & "[" & rdevtble & "]" & "." & "[" & "dev_name" & "]" & " = " & "?", con)
        cmdsc_n.Parameters.AddWithValue("?", If(nexthop_dev1, ""))
        readdata = cmdsc_n.ExecuteReader
        Dim p As Integer
        p = 0
        While readdata.Read()
            un_ip = False
            If readdata.Item(1) <> "" And readdata.Item(1) <> "UA" Then
                nxt_ip = readdata.Item(1)
                shwip = readdata.Item(2)
            End If
            ' A row is a candidate when it is not the arriving address, not empty, "UA" or
            ' "Unassigned" (any case), the device's MPLS flag is set, and it is not already in
            ' used_ip.
            If readdata.Item(1) <> nexthop_ip1 And (readdata.Item(1) <> "UA" And readdata.Item(1) <> "") And StrComp(readdata.Item(1), "Unassigned", CompareMethod.Text) <> 0 And mplsenbl_nxtdev = True Then
                existip_flag = False
                For i = 0 To UBound(used_ip)
                    If readdata.Item(1) = used_ip(i) Then
                        existip_flag = True
                        Exit For

                    End If
                Next
                If existip_flag = False Then
                    p = p + 1
                End If

            End If
        End While
        readdata.Close()
        If p > 0 Then
            ' The third pass must apply the same candidate test as the second, so that exactly p
            ' slots are filled.
            cmdsc_n = New OleDbCommand("SELECT " & "[" & rdevtble & "]" & "." & "[" & "dev_name" & "]" & "," & "[" & riptbl & "]" & "." & "[" & "ip" & "]" & "," & "[" & riptbl & "]" & "." & "[" & "int_name" & "]" & " FROM" & " " & rdevtble & " " & "INNER JOIN" & " " & riptbl & " " & "ON" & " " & "[" & rdevtble & "]" & "." & "[" & "dev_no" & "]" & "=" & "[" & riptbl & "]" & "." & "[" & "ref" & "]" & " where " & "[" & rdevtble & "]" & "." & "[" & "dev_name" & "] = " & "?", con)
            cmdsc_n.Parameters.AddWithValue("?", If(nexthop_dev1, ""))
            readdata = cmdsc_n.ExecuteReader
            Dim l, m As Integer
            ' Worked example: when IpAddress has UBound 2 and p = 2, l = 4 and m = 3, so the new
            ' addresses fill slots 3 and 4.
            l = p + UBound(IpAddress)
            m = UBound(IpAddress) + 1

            ReDim Preserve IpAddress(l)
            While readdata.Read()
                un_ip = False
                If readdata.Item(1) <> "" And readdata.Item(1) <> "UA" Then

                    nxt_ip = readdata.Item(1)
                    shwip = readdata.Item(2)
                End If
                If readdata.Item(1) <> nexthop_ip1 And (readdata.Item(1) <> "UA" And readdata.Item(1) <> "") And StrComp(readdata.Item(1), "Unassigned", CompareMethod.Text) <> 0 And mplsenbl_nxtdev = True Then
                    existip_flag = False
                    For j = 0 To UBound(used_ip)
                        If readdata.Item(1) = used_ip(j) Then
                            existip_flag = True
                            Exit For

                        End If
                    Next
                    If existip_flag = False Then
                        IpAddress(m) = readdata.Item(1)
                        m = m + 1
                    End If

                End If
            End While
            readdata.Close()
            ' k points at the last address pushed, so the caller continues from the top of the
            ' stack, depth-first.
            k = m - 1

        ElseIf p = 0 Then
            un_ip = False
            nxt_ip = nexthop_ip1
            If nexthop_ip1 = des_ip And mplsenbl_nxtdev = True Then
                calculatepath()
                Exit Function

            Else

                ' Dead end: IpAddress(k) is the candidate being abandoned. k is lowered and path
                ' is cut to just before the first occurrence of that address. For example, {A,B,C}
                ' with C gives ReDim Preserve path(1), which leaves {A,B}. If the address is not
                ' in path, path is unchanged.
                IPNumber_forappend = IpAddress(k)
                k = k - 1

                For j = 0 To UBound(path)

                    If path(j) = IPNumber_forappend Then
                        ReDim Preserve path(j - 1)
                        Exit For
                    End If

                Next

            End If
        End If
        fetch_otheripsfor_nexthopdev1_formpls = k
    End Function
    ''' <summary>
    ''' The variables table keeps one column per device, and the ip_cef row holds each device's
    ''' setting. The column whose name matches strtmpdevname (ignoring case) is read, with DBNull
    ''' treated as "disable". Only the exact value "enable" returns True, and a missing column
    ''' leaves ipcefval empty, which returns False.
    ''' </summary>
    Private Function check_ipcefenabled(ByVal strtmpdevname As String) As Boolean
        Dim sdtpr As OleDbDataAdapter
        Dim dtpr As DataTable
        Dim rw As DataRow
        Dim col As DataColumn
        Dim ipcefval As String
        dtpr = New DataTable
        ipcefval = ""
        check_ipcefenabled = False
        sdtpr = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = " & "'" & "ip_cef" & "' ", con)
        sdtpr.Fill(dtpr)
        For Each rw In dtpr.Rows
            For Each col In dtpr.Columns
                If StrComp(col.ColumnName, strtmpdevname, CompareMethod.Text) = 0 Then
                    ipcefval = IIf(IsDBNull(rw.Item(col)) = True, "disable", rw.Item(col))
                    Exit For
                End If

            Next
            ' Only the first ip_cef row is examined.
            Exit For
        Next
        If ipcefval = "enable" Then
            check_ipcefenabled = True
        End If
    End Function
    Private Function routetrace_formpls() As Boolean
        Dim outlabset_dev_ip As String
        Dim k As Integer
        Dim cmdsc As OleDbCommand
        Dim readdata As OleDbDataReader
        Dim samsubnet As Boolean
        Dim mplsenbl As Boolean
        ' The source device's ip cef setting decides both the same-device shortcut and, through
        ' mplsenabled_forallpaths, the multi-path output.
        mplsenbl = check_ipcefenabled(deviceused)
        ' The destination is the fourth space-separated word of query_rec, so a query with fewer
        ' than four words raises an index error here.
        Dim tmparr() As String = Split(query_rec, " ")
        des_ip = tmparr(3)
        start_dev = deviceused
        src_dev = deviceused
        Dim des_ip1 As String
        Dim routcirerror As String
        Dim resp As String
        Dim resp1 As String
        Dim j As Integer
        Dim i As Integer
        Dim k_ind As Integer
        samsubnet = False


        cmdsc = New OleDbCommand("select " & "[" & rdevtble & "]" & "." & "[" & "dev_name" & "]" & "," & "[" & riptbl & "]" & "." & "[" & "ip" & "]" & " From " & rdevtble & " inner join " & riptbl & " on " & "[" & rdevtble & "]" & "." & "[" & "dev_no" & "]" & "=" & "[" & riptbl & "]" & "." & "[" & "ref" & "]", con)
        readdata = cmdsc.ExecuteReader
        While readdata.Read
            ' The destination is one of the source device's own addresses. With CEF on, only the
            ' header is returned and the result is True.
            If readdata.Item(1) = des_ip And readdata.Item(0) = start_dev And readdata.Item(1) <> "UA" And mplsenbl = True Then

                response = vbCrLf & _
                "Tracing MPLS Label Switched Path to " & des_ip & ", timeout is 2 seconds" & vbCrLf & _
                "Codes: '!' - success, 'Q' - request not sent, '.' - timeout," & vbCrLf & _
                "'L' - labeled output interface, 'B' - unlabeled output interface," & vbCrLf & _
                              "'D' - DS Map mismatch, 'F' - no FEC mapping, 'f' - FEC mismatch," & vbCrLf & _
                              "'M' - malformed request, 'm' - unsupported tlvs, 'N' - no label entry," & vbCrLf & _
                              "'P' - no rx intf label prot, 'p' - premature termination of LSP," & vbCrLf & _
                              "'R' - transit router, 'I' - unknown upstream index," & vbCrLf & _
                              "'X' - unknown return code, 'x' - return code 0"
                samsubnet = True
                routetrace_formpls = samsubnet
                readdata.Close()
                Exit Function
            End If
        End While
        readdata.Close()


        cmdsc = New OleDbCommand("SELECT " & "[" & rdevtble & "]" & "." & "[" & "dev_name" & "]" & ", " & "[" & riptbl & "]" & "." & "[" & "ip" & "]" & "," & "[" & riptbl & "]" & "." & "[" & "int_status" & "]" & " " & "FROM" & " " & rdevtble & " " & "INNER JOIN" & " " & riptbl & " " & "ON" & " " & "[" & rdevtble & "]" & "." & "[" & "dev_no" & "]" & "=" & "[" & riptbl & "]" & "." & "[" & "ref" & "]", con)
        readdata = cmdsc.ExecuteReader

        ' The source addresses are counted first so that source_dev_int can be sized exactly
        ' before the second pass fills it. When j is 0, the array keeps whatever it held before.
        j = 0
        While readdata.Read()
            If readdata.Item(0) = src_dev And (readdata.Item(1) <> "UA" And readdata.Item(1) <> "") Then
                j = j + 1
            End If
        End While
        readdata.Close()
        If j > 0 Then
            ReDim source_dev_int(j - 1)
        End If
        j = 0


        cmdsc = New OleDbCommand("SELECT " & "[" & rdevtble & "]" & "." & "[" & "dev_name" & "]" & ", " & "[" & riptbl & "]" & "." & "[" & "ip" & "]" & "," & "[" & riptbl & "]" & "." & "[" & "int_status" & "]" & " " & "FROM" & " " & rdevtble & " " & "INNER JOIN" & " " & riptbl & " " & "ON" & " " & "[" & rdevtble & "]" & "." & "[" & "dev_no" & "]" & "=" & "[" & riptbl & "]" & "." & "[" & "ref" & "]", con)
        readdata = cmdsc.ExecuteReader
        While readdata.Read()
            If readdata.Item(0) = src_dev And (readdata.Item(1) <> "UA" And readdata.Item(1) <> "") Then
                source_dev_int(j) = readdata.Item(1)
                j = j + 1
            End If
        End While
        readdata.Close()

        ' The path search state is reset to a single "0" index and one empty path before path_find
        ' fills them.
        k_ind = 0
        ReDim all_paths_ind(k_ind)
        all_paths_ind(k_ind) = "0"

        ReDim all_paths(0)
        path_find()
        ' resp1 is a String that is converted implicitly when used as the loop start below.
        resp1 = alternate_pathexist_fortraceroot1()
        If leaset_path_end <= 0 Then 'there is no path between source and destination
            routetrace_formpls = False
            response = "Trying " & des_ip & vbCrLf & "% Destination unreachable; gateway or host down"
            Exit Function

        Else
            If mplsenabled_forallpaths() = True Then
                If UBound(all_paths) > 0 Then
                    '3. More than one path between 2 mpls enabled devices
                    response = "Type escape sequence to abort." & vbCrLf
                    ' Each path from resp1 to leaset_path_end becomes one line. For example, resp1
                    ' "1" and leaset_path_end 2 give the lines "B 1. ..." and "B 2. ...".
                    For i = resp1 To leaset_path_end
                        response = response & "B " & i & ". " & all_paths(i) & " MRU 1500 [No Label] 256 ms" & vbCrLf
                        samsubnet = True
                    Next
                End If
                routetrace_formpls = samsubnet
                If samsubnet = True Then
                    resp = vbCrLf & _
                    "Tracing MPLS Label Switched Path to " & des_ip & ", timeout is 2 seconds" & vbCrLf & vbCrLf & _
                    "Codes: '!' - success, 'Q' - request not sent, '.' - timeout," & vbCrLf & _
                    "'L' - labeled output interface, 'B' - unlabeled output interface," & vbCrLf & _
                    "'D' - DS Map mismatch, 'F' - no FEC mapping, 'f' - FEC mismatch," & vbCrLf & _
                    "'M' - malformed request, 'm' - unsupported tlvs, 'N' - no label entry," & vbCrLf & _
                    "'P' - no rx intf label prot, 'p' - premature termination of LSP," & vbCrLf & _
                    "'R' - transit router, 'I' - unknown upstream index," & vbCrLf & _
                    "'X' - unknown return code, 'x' - return code 0"
                    ' The header and a blank line are placed before the path lines gathered above.
                    response = resp & vbCrLf & vbCrLf & response

                Else

                    '2. Only one path between 2 mpls enabled devices
                    response = "Trying " & des_ip & vbCrLf & "% Destination unreachable; gateway or host down"

                End If
            Else
                '1.Source is not enabled with mpls.
                response = "Trying " & des_ip & vbCrLf & "% Destination unreachable; gateway or host down"
            End If

        End If
    End Function
    ''' <summary>
    ''' Replaces the value in deviceused's column with a fixed message, in the variables row whose
    ''' Config_Variable equals con_query. The device name is placed directly in the SET clause as a
    ''' column name, so the update runs only after a column with that name (ignoring case) is found.
    ''' With no matching row, nothing is updated.
    ''' </summary>
    Private Sub fnerase(ByVal con_query As String)
        Dim cmdec As OleDbCommand
        Dim sdtrver As OleDbDataAdapter
        Dim dtrver As DataTable
        Dim i As Integer
        Dim rw As DataRow
        Dim col As DataColumn
        Dim strdeb As String
        i = 0
        dtrver = New DataTable
        strdeb = ""
        sdtrver = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = " & "?", con)
        sdtrver.SelectCommand.Parameters.AddWithValue("?", If(con_query, ""))
        sdtrver.Fill(dtrver)
        For Each rw In dtrver.Rows
            For Each col In dtrver.Columns
                strdeb = col.ColumnName
                If StrComp(strdeb, deviceused, CompareMethod.Text) = 0 Then
                    cmdec = New OleDbCommand("UPDATE " & rvblestble & " SET " & deviceused & " = '%% Non-volatile configuration memory is not present' where Config_Variable = ? ", con)
                    cmdec.Parameters.AddWithValue("?", If(con_query, ""))
                    cmdec.ExecuteNonQuery()
                    Exit For
                End If
            Next
            ' Only the first matching row is examined.
            Exit For
        Next

    End Sub
    ''' <summary>
    ''' Builds the lookup key for showcmddisplay from the split command in scmds. The device
    ''' category goes after the first word unless the second word is "history" or "clock", and empty
    ''' words are dropped. For example, {"show","running-config"} with dev_used_ind 1 gives "show
    ''' Router running-config". scmds must have at least two elements.
    ''' </summary>
    Private Sub condfor_showcommands()

        Dim tmpcmd As String
        Dim cnt As Integer
        If scmds(1) <> "history" And scmds(1) <> "clock" Then
            ' For any other dev_used_ind, device_cat keeps its previous value.
            If dev_used_ind = 1 Then
                device_cat = "Router"
            ElseIf dev_used_ind = 2 Then
                device_cat = "Switch"
            End If
            tmpcmd = scmds(0) & " " & device_cat
        Else
            tmpcmd = scmds(0)
        End If
        For cnt = 1 To UBound(scmds)
            If scmds(cnt) <> "" Then
                tmpcmd = tmpcmd & " " & scmds(cnt)
            End If
        Next
        showcmddisplay(tmpcmd)
    End Sub
    ''' <summary>
    ''' Collapses runs of spaces by splitting on single spaces and rejoining only the non-empty
    ''' pieces after the first. "show  ip   route" becomes "show ip route", and trailing spaces are
    ''' dropped. A leading space survives as one space because tmparr(0) is empty. An empty query
    ''' leaves the result as Nothing.
    ''' </summary>
    Public Function Trim_spaces(ByVal query As String) As String
        Dim tmpquery As String
        Dim cnt As Integer
        Dim tmparr() As String
        If query <> "" Then
            tmparr = Split(query, " ")
            tmpquery = tmparr(0)
            For cnt = 1 To UBound(tmparr)
                If tmparr(cnt) <> "" Then
                    tmpquery = tmpquery & " " & tmparr(cnt)
                End If
            Next
            Trim_spaces = tmpquery
        End If
    End Function
    ''' <summary>
    ''' All six checks always run, and flag 1 is recorded for the current device only when every one
    ''' of them is True; otherwise 0 is recorded.
    ''' </summary>
    Public Sub L2isdn_check()
        Dim devno As Integer
        Dim swtchtypeexists As Boolean
        Dim encpexists As Boolean
        Dim dialmapexists As Boolean
        Dim dial_wildexists As Boolean
        Dim dial_grpexists As Boolean
        Dim dialstrexists As Boolean
        Dim allexists As Integer
        swtchtypeexists = False
        encpexists = False
        dialmapexists = False
        dial_wildexists = False
        dial_grpexists = False
        dialstrexists = False
        allexists = 0
        devno = functo_retdevidfrom_routdevtable()
        swtchtypeexists = checkswitchtypeexists()
        encpexists = checkencapexists()
        dialmapexists = checkfordialermapexists()
        dial_wildexists = checkfordialerlistexists()
        dial_grpexists = checkfordialergroupexists()
        dialstrexists = checkfordialerstringexists()

        If swtchtypeexists = True And encpexists = True And dialmapexists = True And dial_wildexists = True And dial_grpexists = True And dialstrexists = True Then
            allexists = 1
            update_ripospfandeigrp_tableforl2isdn(allexists, devno)
        Else
            allexists = 0
            update_ripospfandeigrp_tableforl2isdn(allexists, devno)
        End If
    End Sub
    ''' <summary>
    ''' Returns the first column of the first device row named deviceused. With no matching row,
    ''' retdevno keeps its default of 0.
    ''' </summary>
    Private Function functo_retdevidfrom_routdevtable() As Integer
        Dim retdevno As Integer
        Dim cmdsc As OleDbCommand
        Dim readdata As OleDbDataReader
        Dim devnum As Integer
        cmdsc = New OleDbCommand("SELECT " & "*" & " " & "from" & " " & rdevtble & " where dev_name = " & "?" & "  ", con)
        cmdsc.Parameters.AddWithValue("?", If(deviceused, ""))
        readdata = cmdsc.ExecuteReader
        If readdata.HasRows = True Then

            readdata.Read()
            retdevno = readdata.Item(0)

        End If

        readdata.Close()

        functo_retdevidfrom_routdevtable = retdevno
    End Function
End Module
