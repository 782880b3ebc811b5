' Builds the EIGRP part of a simulated routing-table listing for the device in deviceused, reading
' its interfaces and neighbours through the OleDb connection con. findeigrpdet first collects the
' networks directly connected to the device. It then adds networks learned through each neighbour
' whose next-hop IP passes interfaceup_check, storing everything in four parallel arrays that the
' condfor_class helpers group by classful boundary. When that yields any text,
' functo_retredistforeigrp appends external routes that other devices redistribute into EIGRP.
' Both functions depend on the module-level table names, con and deviceused being set before the
' call.
Partial Module modcon
    Private Function findeigrpdet(ByVal strtmp As String) As String
        Dim cmd As OleDb.OleDbCommand
        Dim rs, rs1 As OleDb.OleDbDataReader
        Dim ipclass As String
        Dim subnetint As String
        Dim f As Integer
        Dim tok1() As String
        Dim tok2() As String
        Dim eigrpinnetwork As String = "", eigrpoutnetwork(), eigrpnxdev() As String
        Dim subnetarr(), substring(), subnetstr As String
        Dim ipeigrp As String = ""
        Dim refslno As String
        Dim subnetret As String
        Dim devipadd As String
        Dim intconnected As String
        ' Connected networks come only from interfaces of deviceused that run protocol 'e' and
        ' whose status is up.
        cmd = New OleDb.OleDbCommand("SELECT [" & eiiptbl & "].[int_name],[" & eiiptbl & "].[ip],[" & eiiptbl & "].[mask] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name] = ? and [" & eiiptbl & "].[nw_protocol] = 'e' and [" & eiiptbl & "].[int_status] = yes", con)
        cmd.Parameters.AddWithValue("?", deviceused)
        rs = cmd.ExecuteReader
        ' The four arrays are parallel: each index holds a network, its next hop ("NA" when
        ' directly connected), the local interface name and an "N" flag. Each array is kept one
        ' slot longer than its data, so the last slot stays empty, which is why the grouping loop
        ' stops at UBound - 1.
        ReDim Preserve eigrpoutnetwork(0)
        ReDim Preserve eigrpnxdev(0)
        ReDim Preserve subnetarr(0)
        ReDim Preserve substring(0)
        Do While rs.Read
            tok1 = Split(rs.Item(1), ".")
            tok2 = Split(rs.Item(2), ".")
            eigrpinnetwork = tok1(0) And tok2(0)
            For f = 1 To 3
                eigrpinnetwork = eigrpinnetwork & "." & (tok1(f) And tok2(f))
            Next
            eigrpoutnetwork(UBound(eigrpoutnetwork)) = eigrpinnetwork
            eigrpnxdev(UBound(eigrpnxdev)) = "NA"
            subnetarr(UBound(subnetarr)) = rs.Item(0)
            substring(UBound(substring)) = "N"
            ReDim Preserve eigrpoutnetwork(UBound(eigrpoutnetwork) + 1)
            ReDim Preserve eigrpnxdev(UBound(eigrpnxdev) + 1)
            ReDim Preserve subnetarr(UBound(subnetarr) + 1)
            ReDim Preserve substring(UBound(substring) + 1)
        Loop
        rs.Close()

        ' This second pass has no status filter: every 'e' interface of this device supplies its
        ' neighbour's device name, interface name and IP.
        cmd = New OleDb.OleDbCommand("SELECT [" & eiiptbl & "].[int_name],[" & eiiptbl & "].[next_hop_devname],[" & eiiptbl & "].[next_hop_intname],[" & eiiptbl & "].[next_hopip] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name] = ? and [" & eiiptbl & "].[nw_protocol] = 'e' ", con)
        cmd.Parameters.AddWithValue("?", deviceused)
        rs = cmd.ExecuteReader
        Do While rs.Read
            intconnected = rs.Item(0)
            devipadd = rs.Item(1)
            subnetint = rs.Item(2)
            subnetret = rs.Item(3)
            ' A neighbour's networks are added only when interfaceup_check accepts the next-hop
            ' IP.
            If interfaceup_check(subnetret) = True Then
                ' OleDb parameters are bound by position, so the neighbour name must be added
                ' before deviceused, or the query would match the wrong rows. The <> filter drops
                ' the neighbour's links back to this device, which leaves only the networks that
                ' lie beyond it.
                cmd = New OleDb.OleDbCommand("SELECT [" & eiiptbl & "].[int_name],[" & eiiptbl & "].[ip],[" & eiiptbl & "].[mask] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name] = ? and [" & eiiptbl & "].[nw_protocol] = 'e' and [" & eiiptbl & "].[next_hop_devname] <> ? and [" & eiiptbl & "].[int_status] = yes", con)
                cmd.Parameters.AddWithValue("?", devipadd)
                cmd.Parameters.AddWithValue("?", deviceused)
                rs1 = cmd.ExecuteReader
                Do While rs1.Read
                    tok1 = Split(rs1.Item(1), ".")
                    tok2 = Split(rs1.Item(2), ".")
                    eigrpinnetwork = tok1(0) And tok2(0)
                    For f = 1 To 3
                        eigrpinnetwork = eigrpinnetwork & "." & (tok1(f) And tok2(f))
                    Next
                    eigrpoutnetwork(UBound(eigrpoutnetwork)) = eigrpinnetwork
                    ' A learned entry records the neighbour's IP as its next hop and the local
                    ' interface through which it is reached.
                    eigrpnxdev(UBound(eigrpnxdev)) = subnetret
                    subnetarr(UBound(subnetarr)) = intconnected
                    substring(UBound(substring)) = "N"
                    ReDim Preserve eigrpoutnetwork(UBound(eigrpoutnetwork) + 1)
                    ReDim Preserve eigrpnxdev(UBound(eigrpnxdev) + 1)
                    ReDim Preserve subnetarr(UBound(subnetarr) + 1)
                    ReDim Preserve substring(UBound(substring) + 1)
                Loop
                rs1.Close()
            End If
        Loop
        rs.Close()

        ' Only entries still flagged "N" start a group, and each helper receives all four arrays
        ' together with the classful prefix.
        For f = 0 To UBound(eigrpoutnetwork) - 1
            If substring(f) = "N" Then
                subnetstr = eigrpoutnetwork(f)
                tok1 = Split(eigrpoutnetwork(f), ".")
                ipclass = tok1(0)
                If ipclass > 0 And ipclass < 128 Then
                    ipeigrp = ipeigrp & vbCrLf & condfor_classAipadd(eigrpoutnetwork, substring, subnetarr, eigrpnxdev, ipclass, strtmp)
                ElseIf ipclass > 127 And ipclass < 192 Then
                    ipclass = tok1(0) & "." & tok1(1)
                    ipeigrp = ipeigrp & vbCrLf & condfor_classBipadd(eigrpoutnetwork, substring, subnetarr, eigrpnxdev, ipclass, strtmp)
                ElseIf ipclass > 191 And ipclass < 224 Then
                    ipclass = tok1(0) & "." & tok1(1) & "." & tok1(2)
                    ipeigrp = ipeigrp & vbCrLf & condfor_classCipadd(eigrpoutnetwork, substring, subnetarr, eigrpnxdev, ipclass, strtmp)
                End If
            End If
        Next
        ' Redistributed routes are appended only when at least one EIGRP line was produced.
        If ipeigrp <> "" Then
            refslno = functo_retredistforeigrp()
            ipeigrp = ipeigrp & vbCrLf & refslno
        End If
        findeigrpdet = ipeigrp
    End Function
    ''' <summary>
    ''' Lists an external route for each EIGRP redistribution row that belongs to another device.
    ''' Each route and its via address are derived from the first matching interface of the
    ''' redistributing device.
    ''' </summary>
    Private Function functo_retredistforeigrp() As String
        Dim cmd As OleDb.OleDbCommand
        Dim refslno As Integer
        Dim rs, rs1, rs2 As OleDb.OleDbDataReader
        Dim ipeigrp As String
        Dim nxhopint, nxhopip, nxhopdev As String
        Dim is_static As Boolean
        Dim refno As Integer
        Dim eigrppt As Boolean
        Dim ipfirst As String
        Dim subasnsub As String
        Dim prtstr(), freip As String
        ipeigrp = ""
        nxhopip = ""
        nxhopint = ""

        cmd = New OleDb.OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("?", deviceused)
        rs = cmd.ExecuteReader
        ' If deviceused has no row here, refslno stays 0, and the next query then excludes only
        ' rows with ref 0.
        If rs.HasRows = True Then
            rs.Read()
            refslno = rs.Item(0)
        End If
        rs.Close()
        ' Only rows of other devices are read, and the column 4 flag takes precedence over the
        ' column 5 flag because of the ElseIf.
        cmd = New OleDb.OleDbCommand("select * from redist_tbl where nw_protocol='e' and ref<>" & refslno, con)
        rs = cmd.ExecuteReader
        Do While rs.Read
            eigrppt = rs.Item(4)
            is_static = rs.Item(5)
            refno = rs.Item(10)
            If eigrppt = True Then
                ' Only the first returned row is used. Its next-hop IP and mask give the
                ' advertised subnet through subnetanding, and its first two octets choose the
                ' heading format.
                cmd = New OleDb.OleDbCommand("select int_name,ip,mask,next_hop_devname,next_hop_intname,next_hopip,next_hopmask from " & riptbl & " where nw_protocol='r' and ip<>'UA' and ref=" & refno & " and next_hop_devname<>?", con)
                cmd.Parameters.AddWithValue("?", deviceused)
                rs1 = cmd.ExecuteReader
                If rs1.HasRows = True Then
                    rs1.Read()
                    subasnsub = subnetanding(rs1.Item(5), rs1.Item(6))
                    prtstr = Split(rs1.Item(5), ".")
                    ipfirst = prtstr(0)
                    freip = prtstr(1)
                    nxhopdev = rs1.Item(3)
                    ' The via address is the interface on that router that does not face
                    ' nxhopdev. If nothing matches, nxhopint and nxhopip are left empty.
                    cmd = New OleDb.OleDbCommand("select int_name,ip from " & riptbl & " where ref=" & refno & " and ip<>'UA' and next_hop_devname<>?", con)
                    cmd.Parameters.AddWithValue("?", nxhopdev)
                    rs2 = cmd.ExecuteReader
                    If rs2.HasRows = True Then
                        rs2.Read()
                        nxhopint = rs2.Item(0)
                        nxhopip = rs2.Item(1)
                    Else
                        nxhopint = ""
                        nxhopip = ""
                    End If
                    rs2.Close()
                    If ipfirst > 0 And ipfirst < 128 Then
                        ipeigrp = ipeigrp & Space(6) & ipfirst & ".0.0.0 is subnetted, 1 subnets " & vbCrLf & "D EX      " & subasnsub & " [170/284160] via " & nxhopip & " " & nxhopint
                    ElseIf ipfirst > 127 And ipfirst < 192 Then
                        ipeigrp = ipeigrp & Space(6) & ipfirst & "." & freip & ".0.0 is subnetted, 1 subnets " & vbCrLf & "D EX      " & subasnsub & " [170/284160] via " & nxhopip & " " & nxhopint
                    ElseIf ipfirst > 191 And ipfirst < 224 Then
                        ipeigrp = ipeigrp & Space(6) & subasnsub & " is subnetted, 1 subnets " & vbCrLf & "D EX      " & subasnsub & " [170/284160] via " & nxhopip & " " & nxhopint
                    End If
                End If
                rs1.Close()
            ElseIf is_static = True Then
                ' Follows the same steps as the branch above, but reads osiptbl rows with protocol
                ' 'o'.
                cmd = New OleDb.OleDbCommand("select int_name,ip,mask,next_hop_devname,next_hop_intname,next_hopip,next_hopmask from " & osiptbl & " where nw_protocol='o' and ip<>'UA' and ref=" & refno & " and next_hop_devname<>?", con)
                cmd.Parameters.AddWithValue("?", deviceused)
                rs1 = cmd.ExecuteReader
                If rs1.HasRows = True Then
                    rs1.Read()
                    subasnsub = subnetanding(rs1.Item(5), rs1.Item(6))
                    prtstr = Split(rs1.Item(5), ".")
                    ipfirst = prtstr(0)
                    freip = prtstr(1)
                    nxhopdev = rs1.Item(3)
                    cmd = New OleDb.OleDbCommand("select int_name,ip from " & osiptbl & " where ref=" & refno & " and ip<>'UA' and next_hop_devname<>?", con)
                    cmd.Parameters.AddWithValue("?", nxhopdev)
                    rs2 = cmd.ExecuteReader
                    If rs2.HasRows = True Then
                        rs2.Read()
                        nxhopint = rs2.Item(0)
                        nxhopip = rs2.Item(1)
                    Else
                        nxhopint = ""
                        nxhopip = ""
                    End If
                    rs2.Close()
                    If ipfirst > 0 And ipfirst < 128 Then
                        ipeigrp = ipeigrp & Space(6) & ipfirst & ".0.0.0 is subnetted, 1 subnets " & vbCrLf & "D EX      " & subasnsub & " [170/284160] via " & nxhopip & " " & nxhopint
                    ElseIf ipfirst > 127 And ipfirst < 192 Then
                        ipeigrp = ipeigrp & Space(6) & ipfirst & "." & freip & ".0.0 is subnetted, 1 subnets " & vbCrLf & "D EX      " & subasnsub & " [170/284160] via " & nxhopip & " " & nxhopint
                    ElseIf ipfirst > 191 And ipfirst < 224 Then
                        ipeigrp = ipeigrp & Space(6) & subasnsub & " is subnetted, 1 subnets " & vbCrLf & "D EX      " & subasnsub & " [170/284160] via " & nxhopip & " " & nxhopint
                    End If
                End If
                rs1.Close()
            End If
        Loop
        rs.Close()
        ' Returns an empty string when no redistribution row yields a matching first interface.
        functo_retredistforeigrp = ipeigrp
    End Function
End Module
