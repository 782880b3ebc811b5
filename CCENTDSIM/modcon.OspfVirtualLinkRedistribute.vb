' Checks and records OSPF virtual links between two routers, and queues or writes route
' redistribution settings for RIP and EIGRP, all through the shared OleDb connection con.
' virtual_link_check validates a virtual-link request from deviceused. It keeps a one-sided
' request in virt_link_pair until the opposite router issues the matching request, and only then
' updates both device rows and the backbone flags. A redistribution command either inserts a
' redist_tbl row at once or appends a protocol name to redist_prot; proctoupdateredist later
' writes those pending names as rows. Which path runs depends on prot_used, and every
' parameterised query relies on add_text_param adding values in placeholder order.
Imports System.Data.OleDb

Partial Module modcon

    ''' <summary>
    ''' OleDb binds "?" placeholders by position, not by name, so callers must add values in the
    ''' order the placeholders appear; Nothing is sent as an empty string.
    ''' </summary>
    Private Sub add_text_param(ByVal cmd As OleDbCommand, ByVal value As String)
        cmd.Parameters.AddWithValue("?", If(value, ""))
    End Sub

    ''' <summary>
    ''' Validates a virtual link from deviceused through transit area area_id to the router owning
    ''' interface address device_id. It returns a message only when the area's type is "T" or "S",
    ''' and Nothing otherwise. Each later stage runs only while achk is still True, so the first
    ''' failed check skips the rest and nothing is recorded.
    ''' </summary>
    Private Function virtual_link_check(ByVal area_id As Integer, ByVal device_id As String) As String
        Dim cmd As OleDbCommand
        Dim transit_wan_ip_1() As String
        Dim transit_wan_ip_2() As String
        Dim i As Integer
        Dim j As Integer
        Dim achk As Boolean = False
        Dim transit_wan_ip As String = ""
        Dim first_oct As Integer
        Dim sec_oct As String
        Dim int_area As Integer
        Dim nxt_dev As String
        Dim nxt_int As String
        Dim nxt_area As String
        Dim reader As OleDbDataReader
        Dim trans_dev As String = ""
        Dim ret_string As String

        cmd = New OleDbCommand("SELECT [int_area_type], [int_area_num] FROM " & osiptbl & " where int_area_num = " & area_id, con)
        reader = cmd.ExecuteReader()
        While reader.Read
            ' Any row of the area typed "T" or "S" rejects it; otherwise ret_string stays Nothing,
            ' which is what the following test relies on.
            If reader.Item(0) = "T" Or reader.Item(0) = "S" Then
                achk = False
                ret_string = "Stub areas cannot act as transit areas"
                Exit While
            End If
        End While
        reader.Close()
        If ret_string IsNot Nothing Then Return ret_string

        achk = False
        ' Stage 2: the local router must itself have an interface in the transit area.
        cmd = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], [" + osiptbl + "].[int_area_num] FROM " + rdevtble + " INNER JOIN " + osiptbl + " ON [" + rdevtble + "].[dev_no]=[" + osiptbl + "].[ref] where [" + rdevtble + "].[dev_name] = ? ", con)
        add_text_param(cmd, deviceused)
        reader = cmd.ExecuteReader()
        While reader.Read
            If reader.Item(1) = area_id Then
                achk = True
                Exit While
            End If
        End While
        reader.Close()

        If achk = True Then

            achk = False
            ' Stage 3: find which other router owns an interface whose address equals device_id;
            ' its name becomes trans_dev. If none does, the check ends with nothing stored.
            cmd = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], [" + osiptbl + "].[ip] FROM " + rdevtble + " INNER JOIN " + osiptbl + " ON [" + rdevtble + "].[dev_no]=[" + osiptbl + "].[ref] where [" + rdevtble + "].[dev_name] <> ? ", con)
            add_text_param(cmd, deviceused)
            reader = cmd.ExecuteReader()
            While reader.Read
                If reader.Item(1) = device_id Then
                    trans_dev = reader.Item(0)
                    achk = True
                    Exit While
                End If
            End While
            reader.Close()

        End If

        If achk = True Then
            'checking with ip address
            cmd = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], [" + osiptbl + "].[ip] FROM " + rdevtble + " INNER JOIN " + osiptbl + " ON [" + rdevtble + "].[dev_no]=[" + osiptbl + "].[ref] where [" + rdevtble + "].[dev_name] = ? ", con)
            add_text_param(cmd, trans_dev)
            reader = cmd.ExecuteReader()
            While reader.Read
                transit_wan_ip_1 = Split(device_id, ".")
                transit_wan_ip_2 = Split(reader.Item(1), ".")
                If UBound(transit_wan_ip_1) = 3 And UBound(transit_wan_ip_2) = 3 Then
                    first_oct = 0
                    For i = 0 To 3
                        sec_oct = transit_wan_ip_2(i)
                        first_oct = CInt(transit_wan_ip_1(i)).CompareTo(CInt(sec_oct))
                        If first_oct <> 0 Then Exit For
                    Next
                    If first_oct < 0 Then
                        achk = False
                        Exit While
                    End If
                End If
            End While
            reader.Close()
        End If

        If achk = True Then
            'checking whether device configured in the same area
            achk = False
            ' Stage 5: the far router must also have an interface in the transit area.
            cmd = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], [" + osiptbl + "].[int_area_num] FROM " + rdevtble + " INNER JOIN " + osiptbl + " ON [" + rdevtble + "].[dev_no]=[" + osiptbl + "].[ref] where [" + rdevtble + "].[dev_name] = ? ", con)
            add_text_param(cmd, trans_dev)
            reader = cmd.ExecuteReader()
            While reader.Read
                If reader.Item(1) = area_id Then
                    achk = True
                    Exit While
                End If
            End While
            reader.Close()
        End If

        If achk = True Then
            achk = False
            ' Stage 6: at least one of the two routers needs an area 0 interface. transit_wan_ip
            ' receives that router's dev_name, not an address, and is used below to tell which
            ' side already reaches the backbone.
            cmd = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], [" + osiptbl + "].[int_area_num] FROM " + rdevtble + " INNER JOIN " + osiptbl + " ON [" + rdevtble + "].[dev_no]=[" + osiptbl + "].[ref] where [" + rdevtble + "].[dev_name] = ? or [" + rdevtble + "].[dev_name] = ? ", con)
            add_text_param(cmd, trans_dev)
            add_text_param(cmd, deviceused)
            reader = cmd.ExecuteReader()
            While reader.Read
                If reader.Item(1) = 0 Then
                    transit_wan_ip = reader.Item(0)
                    achk = True
                    Exit While
                End If
            End While
            reader.Close()
        End If

        If achk = True Then
            ' A pair is stored as requester name followed by far-router name. Finding trans_dev +
            ' deviceused therefore means the far router asked first: "R1R2" is saved when R1
            ' configures the link and matched when R2 does. Clearing achk here stops the append at
            ' the end.
            For i = 0 To UBound(virt_link_pair)
                If virt_link_pair(i) = trans_dev + deviceused Then
                    achk = False

                    cmd = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], [" + osiptbl + "].[int_area_num],[" + osiptbl + "].[next_hop_devname],[" + osiptbl + "].[next_hop_intname],[" + osiptbl + "].[nxt_int_area_num] FROM " + rdevtble + " INNER JOIN " + osiptbl + " ON [" + rdevtble + "].[dev_no]=[" + osiptbl + "].[ref] ", con)
                    reader = cmd.ExecuteReader()
                    While reader.Read
                        ' The condition keeps only interfaces of deviceused, and keeps none if
                        ' deviceused is itself the router named in transit_wan_ip.
                        If reader.Item(0) <> transit_wan_ip And (reader.Item(0) = deviceused Or reader.Item(0) = transit_wan_ip) Then
                            int_area = reader.Item(1)
                            nxt_dev = reader.Item(2)
                            nxt_int = reader.Item(3)
                            nxt_area = reader.Item(4)
                            ' Areas 0 and -1 are excluded. For any other area, each interface in
                            ' it and each interface whose next-hop area equals it is flagged as
                            ' connected to the backbone.
                            If int_area <> 0 And int_area <> -1 Then
                                cmd = New OleDbCommand("UPDATE " & osiptbl & " SET  con_to_backbone  = true where int_area_num = " & int_area, con)
                                cmd.ExecuteNonQuery()
                                cmd = New OleDbCommand("UPDATE " & osiptbl & " SET  nxt_con_to_backbone  = true where nxt_int_area_num = " & int_area & "", con)
                                cmd.ExecuteNonQuery()
                            End If
                        End If
                    End While
                    reader.Close()
                    ' Placeholder order: vlink_to_router takes device_id, then dev_name takes
                    ' deviceused.
                    cmd = New OleDbCommand("UPDATE " & osdevtble & " SET  virtual_link  = true, transit_area = " & area_id & ", vlink_to_router = ? where dev_name = ? ", con)
                    add_text_param(cmd, device_id)
                    add_text_param(cmd, deviceused)
                    cmd.ExecuteNonQuery()

                    ' j takes the local router's device_id so the far router's row can point back
                    ' at it; if no row exists, j stays 0.
                    cmd = New OleDbCommand("SELECT [" + osdevtble + "].[device_id] FROM " + osdevtble + " where dev_name = ?  ", con)
                    add_text_param(cmd, deviceused)
                    reader = cmd.ExecuteReader()
                    If reader.HasRows Then
                        reader.Read()
                        j = reader.Item(0)
                    End If
                    reader.Close()

                    cmd = New OleDbCommand("UPDATE " & osdevtble & " SET  virtual_link  = true, transit_area = " & area_id & ", vlink_to_router = '" & j & "' where dev_name = ? ", con)
                    add_text_param(cmd, trans_dev)
                    cmd.ExecuteNonQuery()

                    ' Removes the matched pair by shifting later entries left and shrinking the
                    ' array by one; with a single element the array is not shrunk.
                    For j = i To UBound(virt_link_pair) - 1
                        virt_link_pair(j) = virt_link_pair(j + 1)
                    Next
                    If UBound(virt_link_pair) > 0 Then
                        ReDim Preserve virt_link_pair(UBound(virt_link_pair) - 1)
                    End If
                    Exit For
                End If
            Next

        End If
        ' No matching reverse request was found, so this side's request is recorded. The last slot
        ' is filled if empty, and the array grows only when that slot is already used.
        If achk = True Then
            If virt_link_pair(UBound(virt_link_pair)) <> "" Then
                ReDim Preserve virt_link_pair(UBound(virt_link_pair) + 1)
                virt_link_pair(UBound(virt_link_pair)) = deviceused + trans_dev
            Else
                virt_link_pair(UBound(virt_link_pair)) = deviceused + trans_dev
            End If
        End If

        ' The stub check returned its message above, so this is Nothing.
        Return ret_string
    End Function

    ''' <summary>
    ''' Writes queued redistribution names for the current protocol, "r" for RIP and "e" for EIGRP;
    ''' other values do nothing.
    ''' </summary>
    Private Sub proctoupdateredist()
        If prot_used = "r" Then
            proctoupdateripredist()
        ElseIf prot_used = "e" Then
            proctoupdateeigrpredist()
        End If
    End Sub
    ''' <summary>
    ''' The first column of the device's rdevtble row becomes ref for the inserted rows; with no
    ''' matching device, i stays 0. Each "static", "eigrp" or "ospf" entry in redist_prot yields one
    ''' redist_tbl row with the matching flag set. Any other entry is skipped, including the empty
    ''' trailing slot the queueing code leaves.
    ''' </summary>
    Private Sub proctoupdateripredist()
        Dim cmd As OleDbCommand
        Dim i As Integer
        Dim reader As OleDbDataReader
        cmd = New OleDbCommand("SELECT * from " + rdevtble + " where dev_name = ? ", con)
        add_text_param(cmd, deviceused)
        reader = cmd.ExecuteReader()
        If reader.HasRows Then
            reader.Read()
            i = reader.Item(0)
        End If
        reader.Close()
        For j = 0 To UBound(redist_prot)
            If redist_prot(j) = "static" Then
                ' True is concatenated into the SQL text, while nw_protocol is bound as the only
                ' placeholder.
                cmd = New OleDbCommand("insert into redist_tbl(nw_protocol,statictorip,ref) values(?," & True & "," & i & ")", con)
                add_text_param(cmd, prot_used)
                cmd.ExecuteNonQuery()
            ElseIf redist_prot(j) = "eigrp" Then
                cmd = New OleDbCommand("insert into redist_tbl(nw_protocol,eigrptorip,ref) values(?," & True & "," & i & ")", con)
                add_text_param(cmd, prot_used)
                cmd.ExecuteNonQuery()
            ElseIf redist_prot(j) = "ospf" Then
                cmd = New OleDbCommand("insert into redist_tbl(nw_protocol,ospftorip,ref) values(?," & True & "," & i & ")", con)
                add_text_param(cmd, prot_used)
                cmd.ExecuteNonQuery()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Works like the RIP version, but the recognised names are "static", "rip" and "ospf", and the
    ''' flag columns name EIGRP as the target.
    ''' </summary>
    Private Sub proctoupdateeigrpredist()
        Dim cmd As OleDbCommand
        Dim i As Integer
        Dim reader As OleDbDataReader

        cmd = New OleDbCommand("SELECT * from " + rdevtble + " where dev_name = ? ", con)
        add_text_param(cmd, deviceused)
        reader = cmd.ExecuteReader()
        If reader.HasRows Then
            reader.Read()
            i = reader.Item(0)
        End If
        reader.Close()
        For j = 0 To UBound(redist_prot)
            If redist_prot(j) = "static" Then
                cmd = New OleDbCommand("insert into redist_tbl(nw_protocol,statictoeigrp,ref) values(?," & True & "," & i & ")", con)
                add_text_param(cmd, prot_used)
                cmd.ExecuteNonQuery()
            ElseIf redist_prot(j) = "rip" Then
                cmd = New OleDbCommand("insert into redist_tbl(nw_protocol,riptoeigrp,ref) values(?," & True & "," & i & ")", con)
                add_text_param(cmd, prot_used)
                cmd.ExecuteNonQuery()
            ElseIf redist_prot(j) = "ospf" Then
                cmd = New OleDbCommand("insert into redist_tbl(nw_protocol,ospftoeigrp,ref) values(?," & True & "," & i & ")", con)
                add_text_param(cmd, prot_used)
                cmd.ExecuteNonQuery()
            End If
        Next

    End Sub
    ''' <summary>
    ''' Routes the command text in query_rec to the handler for prot_used: "r", "e" or "o".
    ''' </summary>
    Private Sub condfor_redistributecommand()
        If prot_used = "r" Then
            proctoupdate_rip_redistribution(query_rec)
        ElseIf prot_used = "e" Then
            proctoupdate_eigrip_redistribution(query_rec)
        ElseIf prot_used = "o" Then
            proctoupdate_ospf_redistribution(query_rec)
        End If
    End Sub
    ''' <summary>
    ''' The command is split on single spaces, and the token count decides the branch. A bare form
    ''' ("redistribute static", or "redistribute eigrp 100" with its number) is queued in
    ''' redist_prot for proctoupdateredist; a longer form inserts the redist_tbl row at once.
    ''' Queueing writes into the last slot and then grows the array, so the last slot is always the
    ''' free one.
    ''' </summary>
    Private Sub proctoupdate_rip_redistribution(ByVal qrec As String)
        Dim cmd As OleDbCommand
        Dim i As Integer
        Dim a() As String
        Dim reader As OleDbDataReader
        cmd = New OleDbCommand("SELECT * from " + rdevtble + " where dev_name = ? ", con)
        add_text_param(cmd, deviceused)
        reader = cmd.ExecuteReader()
        If reader.HasRows Then
            reader.Read()
            i = reader.Item(0)
        End If
        reader.Close()
        ' Repeated spaces produce empty tokens, which raise UBound and can move a command into the
        ' immediate-insert branch.
        a = Split(qrec, " ")
        If UBound(a) > 0 Then
            If a(0) = "redistribute" Then
                If a(1) = "static" And UBound(a) = 1 Then
                    redist_prot(UBound(redist_prot)) = "static"
                    ReDim Preserve redist_prot(UBound(redist_prot) + 1)
                ElseIf a(1) = "static" And UBound(a) > 1 Then
                    cmd = New OleDbCommand("insert into redist_tbl(nw_protocol,statictorip,ref) values(?," & True & "," & i & ")", con)
                    add_text_param(cmd, prot_used)
                    cmd.ExecuteNonQuery()
                ElseIf a(1) = "eigrp" And UBound(a) = 2 Then
                    redist_prot(UBound(redist_prot)) = "eigrp"
                    ReDim Preserve redist_prot(UBound(redist_prot) + 1)
                ElseIf a(1) = "eigrp" And UBound(a) > 2 Then
                    cmd = New OleDbCommand("insert into redist_tbl(nw_protocol,eigrptorip,ref) values(?," & True & "," & i & ")", con)
                    add_text_param(cmd, prot_used)
                    cmd.ExecuteNonQuery()
                ElseIf a(1) = "ospf" And UBound(a) = 2 Then
                    redist_prot(UBound(redist_prot)) = "ospf"
                    ReDim Preserve redist_prot(UBound(redist_prot) + 1)
                ElseIf a(1) = "ospf" And UBound(a) > 2 Then
                    cmd = New OleDbCommand("insert into redist_tbl(nw_protocol,ospftorip,ref) values(?," & True & "," & i & ")", con)
                    add_text_param(cmd, prot_used)
                    cmd.ExecuteNonQuery()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Token counts differ from the RIP handler. "redistribute static" or "redistribute rip" is
    ''' queued, and is inserted at once only with at least five tokens. "redistribute ospf 1" is
    ''' queued, and is inserted at once with six or more tokens. Counts in between, such as
    ''' "redistribute rip metric 1" (UBound 3), match no branch and change nothing.
    ''' </summary>
    Private Sub proctoupdate_eigrip_redistribution(ByVal qrec As String)
        Dim cmd As OleDbCommand
        Dim i As Integer
        Dim a() As String
        Dim reader As OleDbDataReader
        cmd = New OleDbCommand("SELECT * from " + rdevtble + " where dev_name = ? ", con)
        add_text_param(cmd, deviceused)
        reader = cmd.ExecuteReader()
        If reader.HasRows Then
            reader.Read()
            i = reader.Item(0)
        End If
        reader.Close()
        a = Split(qrec, " ")
        If UBound(a) > 0 Then
            If a(0) = "redistribute" Then
                If a(1) = "static" And UBound(a) = 1 Then
                    redist_prot(UBound(redist_prot)) = "static"
                    ReDim Preserve redist_prot(UBound(redist_prot) + 1)
                ElseIf a(1) = "static" And UBound(a) > 3 Then
                    cmd = New OleDbCommand("insert into redist_tbl(nw_protocol,statictoeigrp,ref) values(?," & True & "," & i & ")", con)
                    add_text_param(cmd, prot_used)
                    cmd.ExecuteNonQuery()
                ElseIf a(1) = "rip" And UBound(a) = 1 Then
                    redist_prot(UBound(redist_prot)) = "rip"
                    ReDim Preserve redist_prot(UBound(redist_prot) + 1)
                ElseIf a(1) = "rip" And UBound(a) > 3 Then
                    cmd = New OleDbCommand("insert into redist_tbl(nw_protocol,riptoeigrp,ref) values(?," & True & "," & i & ")", con)
                    add_text_param(cmd, prot_used)
                    cmd.ExecuteNonQuery()
                ElseIf a(1) = "ospf" And UBound(a) = 2 Then
                    redist_prot(UBound(redist_prot)) = "ospf"
                    ReDim Preserve redist_prot(UBound(redist_prot) + 1)
                ElseIf a(1) = "ospf" And UBound(a) > 4 Then
                    cmd = New OleDbCommand("insert into redist_tbl(nw_protocol,ospftoeigrp,ref) values(?," & True & "," & i & ")", con)
                    add_text_param(cmd, prot_used)
                    cmd.ExecuteNonQuery()
                End If
            End If
        End If
    End Sub

End Module
