' Builds the OSPF part of a simulated routing table for the device named in deviceused, reading
' device and interface rows through the shared OleDb connection con. findospfdet collects networks
' from the device's own active OSPF interfaces. It also collects networks from neighbours whose
' next-hop address passes interfaceup_check. It then sends each network to a condfor_class helper
' chosen by address class and joins their text. When that yields any text, it appends the external
' routes that functo_retredistforospf builds from redist_tbl rows of other routing processes.
Imports System.Data.OleDb

Partial Friend Module modcon

     ''' <summary>
     ''' Returns the helpers' results, each preceded by a line break, or "" when no network gives
     ''' text; strtmp is only passed through to the class helpers.
     ''' </summary>
     Private Function findospfdet(ByVal strtmp As String) As String
        Dim stradnwbrd, strnonadjospfnw, strospfintname, strnxthopintname, strnxthopdev, strif As String
        Dim strnxthopip, sadd As String
        Dim tmparray1(), tmparray2() As String
        Dim i, clsid, flg As Integer
        Dim cmd As OleDbCommand
        Dim rd, rd1 As OleDbDataReader
        strnonadjospfnw = ""
        strif = ""
        ' Four parallel arrays share one index: network address, next-hop address ("NA" for
        ' directly connected), local interface name, and a flag set to "N" for each entry. An
        ' element is written at UBound and then every array grows by one, so each ends with an
        ' unused slot and filled entries run from 0 to UBound - 1.
        Dim nwordadd(), adnwbrd(), ospfint(), ntkosnexhpip() As String
        cmd = New OleDbCommand("SELECT [" & osiptbl & "].[int_name],[" & osiptbl & "].[ip],[" & osiptbl & "].[mask] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[nw_protocol] = 'o' and [" & osiptbl & "].[int_status] = yes", con)
        cmd.Parameters.AddWithValue("dev_name", If(deviceused, ""))
        rd = cmd.ExecuteReader
        ReDim Preserve nwordadd(0)
        ReDim Preserve adnwbrd(0)
        ReDim Preserve ospfint(0)
        ReDim Preserve ntkosnexhpip(0)
        While rd.Read
            tmparray1 = Split(rd.Item(1), ".")
            tmparray2 = Split(rd.Item(2), ".")
            stradnwbrd = tmparray1(0) And tmparray2(0)
            For i = 1 To 3
                stradnwbrd = stradnwbrd + "." + (tmparray1(i) And tmparray2(i)).ToString
            Next

            nwordadd(UBound(nwordadd)) = stradnwbrd
            adnwbrd(UBound(adnwbrd)) = "NA"
            ospfint(UBound(ospfint)) = rd.Item(0)
            ntkosnexhpip(UBound(ntkosnexhpip)) = "N"
            ReDim Preserve nwordadd(UBound(nwordadd) + 1)
            ReDim Preserve adnwbrd(UBound(adnwbrd) + 1)
            ReDim Preserve ospfint(UBound(ospfint) + 1)
            ReDim Preserve ntkosnexhpip(UBound(ntkosnexhpip) + 1)
        End While
        rd.Close()
        ' This second pass reads every OSPF interface of the device, whatever its int_status, to
        ' reach the neighbouring devices.
        cmd = New OleDbCommand("SELECT [" & osiptbl & "].[int_name],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[next_hopip] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[nw_protocol] = 'o' ", con)
        cmd.Parameters.AddWithValue("dev_name", If(deviceused, ""))
        rd = cmd.ExecuteReader

        While rd.Read()
            strospfintname = rd.Item(0)
            strnxthopdev = rd.Item(1)
            strnxthopintname = rd.Item(2)
            strnxthopip = rd.Item(3)
            ' Only neighbours whose next-hop address passes interfaceup_check add networks.
            If interfaceup_check(strnxthopip) = True Then
                ' Reads the neighbour's active OSPF interfaces, leaving out those whose next hop
                ' is this device. Each network is stored with the neighbour's address as next hop
                ' and the local interface as exit.
                cmd = New OleDbCommand("SELECT [" & osiptbl & "].[int_name],[" & osiptbl & "].[ip],[" & osiptbl & "].[mask] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[nw_protocol] = 'o' and [" & osiptbl & "].[next_hop_devname] <> ? and [" & osiptbl & "].[int_status] =yes", con)
                cmd.Parameters.AddWithValue("dev_name", If(strnxthopdev, ""))
                cmd.Parameters.AddWithValue("next_hop_devname", If(deviceused, ""))
                rd1 = cmd.ExecuteReader
                While rd1.Read()
                    tmparray1 = Split(rd1.Item(1), ".")
                    tmparray2 = Split(rd1.Item(2), ".")
                    stradnwbrd = tmparray1(0) And tmparray2(0)
                    For i = 1 To 3
                        stradnwbrd = stradnwbrd + "." + (tmparray1(i) And tmparray2(i)).ToString
                    Next

                    nwordadd(UBound(nwordadd)) = stradnwbrd
                    adnwbrd(UBound(adnwbrd)) = strnxthopip
                    ospfint(UBound(ospfint)) = strospfintname
                    ntkosnexhpip(UBound(ntkosnexhpip)) = "N"
                    ReDim Preserve nwordadd(UBound(nwordadd) + 1)
                    ReDim Preserve adnwbrd(UBound(adnwbrd) + 1)
                    ReDim Preserve ospfint(UBound(ospfint) + 1)
                    ReDim Preserve ntkosnexhpip(UBound(ntkosnexhpip) + 1)

                End While
                rd1.Close()
            End If

        End While
        rd.Close()

        ' Stops at UBound - 1 so the empty trailing slot is skipped.
        For i = 0 To UBound(nwordadd) - 1
            ' The helpers receive the whole arrays, so this flag test runs on each entry only when
            ' the loop reaches it.
            If ntkosnexhpip(i) = "N" Then
                tmparray1 = Split(nwordadd(i), ".")
                sadd = tmparray1(0)
                If sadd > 0 And sadd < 128 Then
                    strif = strif & vbCrLf & condfor_classAipadd(nwordadd, ntkosnexhpip, ospfint, adnwbrd, sadd, strtmp)
                ElseIf sadd > 127 And sadd < 192 Then
                    sadd = tmparray1(0) & "." & tmparray1(1)
                    strif = strif & vbCrLf & condfor_classBipadd(nwordadd, ntkosnexhpip, ospfint, adnwbrd, sadd, strtmp)
                ElseIf sadd > 191 And sadd < 224 Then
                    sadd = tmparray1(0) & "." & tmparray1(1) & "." & tmparray1(2)
                    strif = strif & vbCrLf & condfor_classCipadd(nwordadd, ntkosnexhpip, ospfint, adnwbrd, sadd, strtmp)
                End If
            End If

        Next

        ' External routes are added only when at least one network produced text.
        If strif <> "" Then
            strnonadjospfnw = functo_retredistforospf()
            strif = strif & vbCrLf & strnonadjospfnw
        End If
        findospfdet = strif
    End Function

     ''' <summary>
     ''' Returns routes from other processes redistributed into OSPF as "O E2" lines with a fixed
     ''' [170/284160] metric, joined in redist_tbl read order; returns "" when nothing matches.
     ''' </summary>
     Private Function functo_retredistforospf() As String
        Dim processfound As Integer
        Dim eigrptbl, ripadnwbr, ospfadnwbr, tmpstr As String
        Dim cmd As OleDbCommand
        Dim rd, rd1, rd2 As OleDbDataReader
        Dim redistbl, strintname, strnext_hop_dev, next_hopip, ospfadnw(), tmparray1(), strnext_hop_int As String
        Dim chksub, chkint, eiflg, fullredflg As Boolean
        Dim rtrproc_index As Integer
        tmpstr = ""
        strintname = ""
        next_hopip = ""
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("dev_name", If(deviceused, ""))
        rd1 = cmd.ExecuteReader
        ' rtrproc_index stays 0 when the device has no rdevtble row; otherwise it is the first
        ' column of that row, and the next query leaves out redist_tbl rows with that ref.
        If rd1.HasRows = True Then
            rd1.Read()
            rtrproc_index = rd1.Item(0)
        End If
        rd1.Close()
        cmd = New OleDbCommand("select * from redist_tbl where nw_protocol='o' and ref<>" & rtrproc_index, con)
        rd = cmd.ExecuteReader
        While rd.Read
            ' Columns 7 and 8 choose the source table, and column 10 is the ref of the process
            ' whose rows are read. The riptbl branch is tested first, so a row with both flags set
            ' is handled only there.
            fullredflg = rd.Item(7)
            eiflg = rd.Item(8)
            processfound = rd.Item(10)
            If fullredflg = True Then

                cmd = New OleDbCommand("select int_name,ip,mask,next_hop_devname,next_hop_intname,next_hopip,next_hopmask from " & riptbl & " where nw_protocol='r' and ip<>'UA' and ref=" & processfound & " and next_hop_devname<>?", con)
                cmd.Parameters.AddWithValue("next_hop_devname", If(deviceused, ""))
                rd1 = cmd.ExecuteReader
                ' Only the first matching row is used, giving one route per redist_tbl row. Its
                ' next-hop address and mask go to subnetanding, and its first two octets choose
                ' the class header.
                If rd1.HasRows = True Then
                    rd1.Read()
                    ripadnwbr = subnetanding(rd1.Item(5), rd1.Item(6))
                    ospfadnw = Split(rd1.Item(5), ".")
                    ospfadnwbr = ospfadnw(0)
                    eigrptbl = ospfadnw(1)
                    strnext_hop_dev = rd1.Item(3)

                    ' Finds an interface of the same process whose next hop is not the device just
                    ' read; its name and address fill the "via" part, and both stay "" when no row
                    ' matches.
                    cmd = New OleDbCommand("select int_name,ip from " & riptbl & " where ref=" & processfound & " and ip<>'UA' and next_hop_devname<>?", con)
                    cmd.Parameters.AddWithValue("next_hop_devname", If(strnext_hop_dev, ""))
                    rd2 = cmd.ExecuteReader
                    ' If no row matches, strintname and next_hopip stay "".
                    strintname = ""
                    next_hopip = ""
                    If rd2.HasRows = True Then
                        rd2.Read()
                        strintname = rd2.Item(0)
                        next_hopip = rd2.Item(1)
                    End If
                    rd2.Close()
                    ' Class A prints "n.0.0.0", class B prints "n.m.0.0", and class C prints the
                    ' full subnetanding result; a first octet outside 1-223 adds no line.
                    If ospfadnwbr > 0 And ospfadnwbr < 128 Then
                        tmpstr = tmpstr & Space(6) & ospfadnwbr & ".0.0.0 is subnetted, 1 subnets " & vbCrLf & "O E2      " & ripadnwbr & " [170/284160] via " & next_hopip & " " & strintname
                    ElseIf ospfadnwbr > 127 And ospfadnwbr < 192 Then
                        tmpstr = tmpstr & Space(6) & ospfadnwbr & "." & eigrptbl & ".0.0 is subnetted, 1 subnets " & vbCrLf & "O E2      " & ripadnwbr & " [170/284160] via " & next_hopip & " " & strintname
                    ElseIf ospfadnwbr > 191 And ospfadnwbr < 224 Then
                        tmpstr = tmpstr & Space(6) & ripadnwbr & " is subnetted, 1 subnets " & vbCrLf & "O E2      " & ripadnwbr & " [170/284160] via " & next_hopip & " " & strintname
                    End If
                End If
                rd1.Close()
            ElseIf eiflg = True Then
                cmd = New OleDbCommand("select int_name,ip,mask,next_hop_devname,next_hop_intname,next_hopip,next_hopmask from " & eiiptbl & " where nw_protocol='e' and ip<>'UA' and ref=" & processfound & " and next_hop_devname<>?", con)
                cmd.Parameters.AddWithValue("next_hop_devname", If(deviceused, ""))
                rd1 = cmd.ExecuteReader
                If rd1.HasRows = True Then
                    rd1.Read()
                    ripadnwbr = subnetanding(rd1.Item(5), rd1.Item(6))
                    ospfadnw = Split(rd1.Item(5), ".")
                    ospfadnwbr = ospfadnw(0)
                    eigrptbl = ospfadnw(1)
                    strnext_hop_dev = rd1.Item(3)
                    cmd = New OleDbCommand("select int_name,ip from " & eiiptbl & " where ref=" & processfound & " and ip<>'UA' and next_hop_devname<>?", con)
                    cmd.Parameters.AddWithValue("next_hop_devname", If(strnext_hop_dev, ""))
                    rd2 = cmd.ExecuteReader
                    strintname = ""
                    next_hopip = ""
                    If rd2.HasRows = True Then
                        rd2.Read()
                        strintname = rd2.Item(0)
                        next_hopip = rd2.Item(1)
                    End If
                    rd2.Close()
                    If ospfadnwbr > 0 And ospfadnwbr < 128 Then
                        tmpstr = tmpstr & Space(6) & ospfadnwbr & ".0.0.0 is subnetted, 1 subnets " & vbCrLf & "O E2      " & ripadnwbr & " [170/284160] via " & next_hopip & " " & strintname
                    ElseIf ospfadnwbr > 127 And ospfadnwbr < 192 Then
                        tmpstr = tmpstr & Space(6) & ospfadnwbr & "." & eigrptbl & ".0.0 is subnetted, 1 subnets " & vbCrLf & "O E2      " & ripadnwbr & " [170/284160] via " & next_hopip & " " & strintname
                    ElseIf ospfadnwbr > 191 And ospfadnwbr < 224 Then
                        tmpstr = tmpstr & Space(6) & ripadnwbr & " is subnetted, 1 subnets " & vbCrLf & "O E2      " & ripadnwbr & " [170/284160] via " & next_hopip & " " & strintname
                    End If
                End If
                rd1.Close()
            End If

        End While
        rd.Close()
        functo_retredistforospf = tmpstr
    End Function

End Module
