' Finds candidate next-hop IP addresses for MPLS path tracing by querying the device and IP tables
' over the shared connection con and filtering rows by address, interface, MPLS status and prior
' use. Counting functions report how many addresses on a device pass the filters. The l argument
' of the collecting routines acts as such a count: it sizes the candidate array, and zero or
' negative values switch to other branches. Chosen candidates are appended to path and used_ip. A
' candidate that is already used cuts the path back to just before it, and reaching des_ip hands
' control to calculatepath.
Imports System.Data.OleDb
Imports System.IO
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Win32
Imports dllfornetdes.Form_dll
Partial Module modcon
    Private Function condfor_l_check2_formpls(ByVal l As Integer, ByVal strsql As String, ByVal ipaddress As String(), ByVal nexthop_ip1 As String, ByVal used_ip As String(), ByVal k As Integer, ByVal nexthop_dev1 As String, ByVal nexthop_mask1 As String, ByVal def_gate As Boolean, ByVal uip_index As Integer, ByVal blnmplsen As Boolean) As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim flgstr As Boolean
        Dim n, m As Integer
        Dim tmp As String
        Dim next_ip_intstatus_by_down As Boolean
        Dim itemindex, itemindex1 As String
        If l > 0 Then
            cmd = New OleDbCommand(strsql, con)
            dr = cmd.ExecuteReader
            ' The array grows by l slots past its current upper bound, and n starts at the first
            ' new slot; with UBound 1 and l = 3, m = 4 and filling starts at index 2.
            m = l + UBound(ipaddress)
            n = UBound(ipaddress) + 1
            ReDim Preserve ipaddress(m)
            Do While (dr.Read())
                next_ip_intstatus_by_down = False
                ' Column 1 holds the IP address; empty and "UA" values skip the interface status
                ' lookup.
                If dr.Item(1) <> "" And dr.Item(1) <> "UA" Then
                    tmp = (dr.Item(1))
                    next_ip_intstatus_by_down = interfaceup_check(tmp)
                End If
                ' A row qualifies only if its address is not the current next hop, not a
                ' placeholder ("UA", empty or "Unassigned" in any case), and not ip_current or
                ' ip_prev.
                If dr.Item(1) <> nexthop_ip1 And (dr.Item(1) <> "UA" And dr.Item(1) <> "") And StrComp(dr.Item(1), "Unassigned", vbTextCompare) <> 0 And dr.Item(1) <> ip_current And dr.Item(1) <> ip_prev Then
                    flgstr = False
                    ' Linear scan of used_ip so an address already on a path is not added again.
                    For ik = 0 To UBound(used_ip)
                        If dr.Item(1) = used_ip(ik) Then
                            flgstr = True
                            Exit For
                        End If
                    Next
                    If flgstr = False Then
                        ipaddress(n) = dr.Item(1)
                        n = n + 1
                    End If
                End If
            Loop
            dr.Close()
            ' k ends at the last filled index, or at the old upper bound if no row qualified.
            k = n - 1
        ElseIf l = 0 Then
            condfor_l_check_forliszero_formpls(nexthop_ip1, nexthop_mask1, nexthop_dev1)
        Else
            itemindex = ipaddress(k)
            procto_elsecheckfor_l_formpls(ipaddress, k, used_ip, nexthop_dev1, uip_index)

        End If

        itemindex1 = k & "#" & ipaddress(k)
        Return itemindex1
    End Function
    ''' <summary>
    ''' k is ByRef so the caller sees it moved back by one; path is cut so that the entry equal to
    ''' ipaddress(k) and everything after it are removed.
    ''' </summary>
    Private Sub procto_elsecheckfor_l_formpls(ByVal ipaddress As String(), ByRef k As Integer, ByVal used_ip() As String, ByVal nexthop_dev1 As String, ByVal uip_index As Integer)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim tmpnextdevn, tmplastdevy As String
        Dim tmpip As String
        Dim nextdev As String = ""
        tmpip = ipaddress(k)
        ' Looks up the device that owns the address at position k.
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM" & " " & rdevtble & " " & "INNER JOIN" & " " & riptbl & " " & "ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip]" & " = " & "'" & tmpip & "'", con)
        dr = cmd.ExecuteReader
        If dr.HasRows = True Then
            dr.Read()
            nextdev = dr.Item(0)
        End If
        dr.Close()
        ' Scans forward from k for the first address whose owning device differs from that device,
        ' closing the reader before leaving the loop.
        For i = k To UBound(ipaddress)
            tmplastdevy = ipaddress(i)
            cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip] FROM" & " " & rdevtble & " " & "INNER JOIN" & " " & riptbl & " " & "ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & riptbl & "].[ip]" & " = " & "'" & tmplastdevy & "'", con)
            dr = cmd.ExecuteReader
            If dr.HasRows = True Then
                dr.Read()
                If nextdev <> dr.Item(0) Then
                    tmpnextdevn = dr.Item(0)
                    dr.Close()
                    Exit For
                End If
            End If
            dr.Close()
        Next
        k = k - 1
        ' Example: path = {"A","B","C"} with tmpip = "B" becomes {"A"}; if tmpip is absent, path
        ' is unchanged.
        For j = 0 To UBound(path)
            If path(j) = tmpip Then
                ReDim Preserve path(j - 1)
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Acts only when the next hop is des_ip, in which case calculatepath is called; otherwise
    ''' nothing changes beyond the interface status lookup.
    ''' </summary>
    Private Sub condfor_l_check_forliszero_formpls(ByVal nexthop_ip1 As String, ByVal nexthop_mask1 As String, ByVal nexthop_dev1 As String)
        Dim tmpnextip As String
        Dim next_ip_intstatus_by_down As Boolean
        next_ip_intstatus_by_down = False
        tmpnextip = nexthop_ip1
        If tmpnextip <> "" And tmpnextip <> "UA" Then
            next_ip_intstatus_by_down = interfaceup_check(tmpnextip)
        End If

        If nexthop_ip1 = des_ip Then
            Call calculatepath()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Counts rows of strsql that would qualify as new candidates, using the same filters as
    ''' condfor_l_check2_formpls plus two more: the interface must report up and blnmplsen must be
    ''' True, so a False blnmplsen always yields 0.
    ''' </summary>
    Private Function condfor_l_check1_formpls(ByVal strsql As String, ByVal nexthop_ip1 As String, ByVal used_ip As String(), ByVal blnmplsen As Boolean) As Integer
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim flgstr As Boolean
        Dim k As Integer
        Dim tmp As String
        Dim m As Integer
        Dim next_ip_intstatus_by_down As Boolean
        cmd = New OleDbCommand(strsql, con)
        dr = cmd.ExecuteReader
        Do While (dr.Read())
            next_ip_intstatus_by_down = False
            Dim next_ip_intstatus As Boolean = False
            If dr.Item(1) <> "" And dr.Item(1) <> "UA" Then
                tmp = (dr.Item(1))
                next_ip_intstatus_by_down = interfaceup_check(tmp)

            End If
            If dr.Item(1) <> nexthop_ip1 And (dr.Item(1) <> "UA" And dr.Item(1) <> "") And StrComp(dr.Item(1), "Unassigned", vbTextCompare) <> 0 And dr.Item(1) <> ip_current And dr.Item(1) <> ip_prev And next_ip_intstatus_by_down = True And blnmplsen = True Then

                flgstr = False
                For ik = 0 To UBound(used_ip)
                    If dr.Item(1) = used_ip(ik) Then
                        flgstr = True
                        Exit For
                    End If
                Next
                If flgstr = False Then
                    k = k + 1

                End If
            End If
        Loop
        dr.Close()
        ' k is never explicitly set, so it starts at 0 and ends as the number of qualifying unused
        ' addresses.
        condfor_l_check1_formpls = k
        Return condfor_l_check1_formpls
    End Function
    ''' <summary>
    ''' Counts addresses on device nexthop_dev, other than the module-level nexthop_ip, that sit on
    ''' MPLS-enabled non-loopback interfaces and pass the placeholder, ip_current and ip_prev
    ''' filters.
    ''' </summary>
    Private Function function_toreturn_levels_formpls(ByVal nexthop_dev As String) As Integer
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim k As Integer
        Dim ipaddress, interface_name As String
        Dim itemindex, cmdstr1 As String
        interface_name = ""

        Dim next_ip_intstatus_by_down, mplsen_true As Boolean
        Dim devno, m As Integer

        mplsen_true = False
        cmdstr1 = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[int_name]" & "," & "[" & riptbl & "]" & "." & "[next_hopip]" & "," & "[" & riptbl & "]" & "." & "[next_hop_devname]" & "," & "[" & riptbl & "]" & "." & "[next_hop_intname]" & "," & "[" & riptbl & "]" & "." & "[int_status]" & "," & "[" & riptbl & "]" & "." & "[mask]" & " FROM" & " " & rdevtble & " " & "INNER JOIN" & " " & riptbl & " " & "ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and " & "[" & riptbl & "].[ip] <> ? "
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_name]" & ", " & "[" & riptbl & "]" & "." & "[next_hopip]" & "," & "[" & riptbl & "]" & "." & "[next_hop_devname]" & "," & "[" & riptbl & "]" & "." & "[next_hop_intname]" & "," & "[" & riptbl & "]" & "." & "[int_status]" & "," & "[" & riptbl & "]" & "." & "[mask]" & " FROM" & " " & rdevtble & " " & "INNER JOIN" & " " & riptbl & " " & "ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and " & "[" & riptbl & "].[ip] <> ? ", con)
        ' OleDb binds "?" placeholders by position, so the device name must be added before the
        ' address; Nothing is replaced by an empty string.
        cmd.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
        cmd.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
        dr = cmd.ExecuteReader
        dr.Close()
        ' cmdstr1 is the same query as the one just run and closed; only this second reader is
        ' read.
        cmd = New OleDbCommand(cmdstr1, con)
        cmd.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
        cmd.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
        dr = cmd.ExecuteReader
        Do While (dr.Read())
            next_ip_intstatus_by_down = False
            If dr.Item(1) <> "" And dr.Item(1) <> "UA" Then
                ipaddress = (dr.Item(1))
                interface_name = (dr.Item(2))
                ' Columns 0, 1 and 2 are device name, address and interface name; MPLS status is
                ' resolved per interface using the device number.
                devno = functoret_devnumfrom_routdevtable(dr.Item(0))
                mplsen_true = checkmplsenabled(interface_name, devno, dr.Item(0))
                next_ip_intstatus_by_down = interfaceup_check(ipaddress)

            End If
            ' Rows with an empty or "UA" address fail here, so mplsen_true and interface_name left
            ' over from an earlier row never count them.
            If dr.Item(1) <> nexthop_ip And (dr.Item(1) <> "UA" And dr.Item(1) <> "") And StrComp(dr.Item(1), "Unassigned", vbTextCompare) <> 0 And dr.Item(1) <> ip_current And dr.Item(1) <> ip_prev And mplsen_true = True Then
                ' InStr returns 0 when "LOOPBACK" is absent, and 0 compares equal to False, so
                ' only non-loopback interfaces are counted; UCase makes the match ignore case.
                If InStr(UCase(interface_name), "LOOPBACK") = False Then
                    k = k + 1

                End If
            End If

        Loop
        dr.Close()
        function_toreturn_levels_formpls = k
        Return function_toreturn_levels_formpls
    End Function

    ''' <summary>
    ''' Returns True after calling calculatepath as soon as an address on nexthop_dev equals des_ip
    ''' on an MPLS-enabled interface; otherwise it returns the default False.
    ''' </summary>
    Private Function fetch_otheripsformpls(ByVal nexthop_dev As String) As Boolean
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim ipaddress, interface_name As String
        Dim itemindex, cmdstr1 As String
        Dim next_ip_intstatus_by_down, mplsen_true As Boolean
        Dim devno As Integer
        itemindex = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip]," & "[" & riptbl & "]" & "." & "[int_name]" & "," & "[" & riptbl & "]" & "." & "[next_hopip]" & "," & "[" & riptbl & "]" & "." & "[next_hop_devname]" & "," & "[" & riptbl & "]" & "." & "[next_hop_intname]" & "," & "[" & riptbl & "]" & "." & "[int_status]" & "," & "[" & riptbl & "]" & "." & "[mask]" & " FROM" & " " & rdevtble & " " & "INNER JOIN" & " " & riptbl & " " & "ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and " & "[" & riptbl & "].[ip] <> ? "

        cmdstr1 = "SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip]" & "," & "[" & riptbl & "]" & "." & "[next_hop_devname]" & "," & "[" & riptbl & "]" & "." & "[next_hop_intname]" & "," & "[" & riptbl & "]" & "." & "[int_status]" & "," & "[" & riptbl & "]" & "." & "[mask]" & " FROM" & " " & rdevtble & " " & "INNER JOIN" & " " & riptbl & " " & "ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and " & "[" & riptbl & "].[ip] <> ? "
        cmd = New OleDbCommand(cmdstr1, con)
        cmd.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
        cmd.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
        dr = cmd.ExecuteReader
        dr.Close()
        ' The query in itemindex is the one whose column 2 is int_name; in cmdstr1 column 2 is
        ' next_hopip, so only itemindex suits the reads below.
        cmd = New OleDbCommand(itemindex, con)
        cmd.Parameters.AddWithValue("@dev_name", If(nexthop_dev, ""))
        cmd.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
        dr = cmd.ExecuteReader
        Do While (dr.Read())
            Dim next_ip_intstatus As Boolean
            If dr.Item(1) <> "" And dr.Item(1) <> "UA" Then
                ipaddress = (dr.Item(1))
                interface_name = (dr.Item(2))
                devno = functoret_devnumfrom_routdevtable(dr.Item(0))
                mplsen_true = checkmplsenabled(interface_name, devno, dr.Item(0))
                next_ip_intstatus_by_down = interfaceup_check(ipaddress)


            End If
            ' The first matching row wins, and the reader is closed before leaving.
            If dr.Item(1) = des_ip And (mplsen_true = True) Then
                Call calculatepath()
                fetch_otheripsformpls = True
                dr.Close()
                Exit Function
            End If
        Loop
        dr.Close()
    End Function
    ''' <summary>
    ''' Gathers MPLS-enabled, non-loopback addresses from strsql into a candidate array sized by l,
    ''' then passes the index of the last one to the path builder. l must be at least the number of
    ''' qualifying rows, since each one is written at the next index.
    ''' </summary>
    Private Sub condfor_pathfindformpls_when_liszero(ByVal strsql As String, ByVal l As Integer, ByVal nexthop_ip As String, ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByVal used_ip() As String, ByVal src_ipaddress As String())
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim k As Integer
        Dim IpAddress() As String
        Dim mplsen_true As Boolean
        Dim interface_name, tmp, tmp1 As String
        Dim devno, m As Integer
        Dim next_ip_intstatus_by_down As Boolean
        interface_name = ""
        cmd = New OleDbCommand(strsql, con)
        dr = cmd.ExecuteReader
        dr.Close()
        ' For l = 0 this yields an empty array with upper bound -1.
        ReDim Preserve IpAddress(l - 1)
        k = 0
        cmd = New OleDbCommand(strsql, con)
        dr = cmd.ExecuteReader
        If l > 0 Then
            Do While dr.Read()
                next_ip_intstatus_by_down = False
                If dr.Item(1) <> "" And dr.Item(1) <> "UA" Then
                    tmp = dr.Item(0)
                    devno = functoret_devnumfrom_routdevtable(tmp)
                    mplsen_true = checkmplsenabled(dr.Item(2), devno, tmp)
                    tmp1 = dr.Item(1)
                    interface_name = dr.Item(2)

                End If

                ' Unlike the counting functions, this filter does not exclude ip_current or
                ' ip_prev.
                If dr.Item(1) <> nexthop_ip And (dr.Item(1) <> "UA" And dr.Item(1) <> "") And StrComp(dr.Item(1), "Unassigned", vbTextCompare) <> 0 And mplsen_true = True Then

                    If InStr(UCase(interface_name), "LOOPBACK") = False Then
                        IpAddress(k) = dr.Item(1)
                        k = k + 1
                    End If

                End If
            Loop
            ' m is the last filled index, or -1 if none qualified.
            m = k - 1
            dr.Close()
        Else
            ' With no candidates, path is reset to a single empty entry and the builder receives
            ' -1, so its loop does not run.
            m = -1
            dr.Close()
            ReDim path(0)
            uip_index1 = 0

        End If
        condfor_pathfindformpls_when_kgreaterthanzero(m, IpAddress, uip_index, uip_index1, used_ip, src_ipaddress)

    End Sub
    ''' <summary>
    ''' Walks candidates from index k down to 0. A candidate already in used_ip cuts path back to
    ''' before its position, and the next lower candidate is tried. The first unused one is recorded
    ''' in used_ip and path and handed to condforpathfind_for_nexthopip_formpls, whose return value
    ''' becomes the new k. The loop ends when k drops below 0.
    ''' </summary>
    Private Sub condfor_pathfindformpls_when_kgreaterthanzero(ByVal k As Integer, ByVal IpAddress As String(), ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByVal used_ip() As String, ByVal src_ipaddress As String())
        Do While k >= 0
            Dim tmp As String
            Dim tpuip As Boolean
            tmp = IpAddress(k)
            tpuip = False
            Do While k >= 0
                tmp = IpAddress(k)
                For a = 0 To UBound(used_ip)
                    If tmp = used_ip(a) Then
                        tpuip = True
                        Exit For
                    End If
                Next
                If tpuip = True Then
                    tpuip = False
                    ' If the used address heads the path, the path resets to one empty entry
                    ' rather than being cut to nothing.
                    If path(0) = tmp Then
                        ReDim path(0)
                    Else
                        For b = 0 To UBound(path)
                            If path(b) = tmp Then
                                ReDim Preserve path(b - 1)
                                Exit For
                            End If
                        Next
                    End If
                    k = k - 1
                Else

                    Dim d As Integer

                    uip_index += 1
                    ' An empty last entry, as left by a reset, is overwritten instead of appended
                    ' to: path = {""} becomes {tmp}, while {"A"} becomes {"A", tmp}.
                    If path(UBound(path)) <> "" Then

                        d = UBound(path) + 1

                    Else
                        d = UBound(path)

                    End If
                    ReDim Preserve used_ip(uip_index)
                    ReDim Preserve path(d)
                    used_ip(uip_index) = tmp
                    path(d) = tmp
                    Exit Do
                End If
            Loop
            ' Every remaining candidate was already used, so there is nothing to extend.
            If k < 0 Then
                Exit Do
            End If
            k = condforpathfind_for_nexthopip_formpls(tmp, src_ipaddress, uip_index, uip_index1, used_ip, k, IpAddress)

            ReDim IpAddress(0)
            uip_index = uip_index + 1
        Loop
    End Sub

End Module
