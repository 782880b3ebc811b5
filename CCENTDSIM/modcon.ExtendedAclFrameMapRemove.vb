' Turns typed router commands into rows of the simulator's OLE DB tables. Extended access-list
' statements become Ext_Aclist inserts, and frame-relay map commands update or delete rows in the
' frame map table. Each routine first resolves the current device (deviceused), or the device plus
' interface_type, to a key through a parameterised lookup. It then splits the command on single
' spaces and picks a branch by token position and keyword. All routines share the module-level
' connection con and the table-name variables, and each reader is closed before the next command
' runs on con.
Imports System.Data.OleDb

Partial Module modcon
    ''' <summary>
    ''' Token layout: 1 is the list number, 2 is deny or permit, and 3 is the value stored in
    ''' prot_type. Tokens 4 onward give source and destination as any, host plus address, or address
    ''' plus wildcard, optionally followed by an operator and a port. Tokens 4 and 5 are read
    ''' unconditionally, so the query needs at least six tokens. If no branch matches, nothing is
    ''' inserted.
    ''' </summary>
    Sub extacclist_populate(ByVal acc_query As String)
        Dim dep_query() As String
        Dim perm, deny As Boolean
        Dim acclnum, prefixip, see_port, signt As Integer
        Dim saddr, daddr, swcmask, ips, cportf, ips_add As String
        Dim ipd_wcmask As String
        Dim firstaddr, secondaddr, thirdaddr, fourthaddr As String
        Dim cdevnum, osptr, datsb As Integer
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim dportf As String = ""
        ' These defaults are what get stored when no operator or port is given: doptr becomes "UA"
        ' and dportno becomes 0.
        perm = False
        deny = False
        cportf = "UA"
        ips_add = "UA"
        prefixip = 0
        Dim sport As Integer = 0
        ' If no device has this name, cdevnum stays 0 and the rule is saved with ref_device 0.
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        rd = cmd.ExecuteReader
        If rd.HasRows = True Then
            rd.Read()
            cdevnum = rd.Item(0)
        End If
        rd.Close()
        ' Split uses a single space, so a doubled space yields an empty token and shifts every
        ' later position by one.
        dep_query = Split(acc_query, " ")
        thirdaddr = dep_query(4)
        ' datsb is above zero only when token 4 contains a dot, i.e. a dotted address rather than
        ' the keyword any or host.
        datsb = InStr(thirdaddr, ".")

        ' Token 1 is converted to Integer here and then spliced into the SQL as a number; perm and
        ' deny are spliced as the words True/False.
        acclnum = dep_query(1)
        If dep_query(2) = "deny" Then
            deny = True
        ElseIf dep_query(2) = "permit" Then
            perm = True
        End If
        saddr = dep_query(3)
        If dep_query(4) = "any" And dep_query(5) = "any" Then
            daddr = "0.0.0.0"
            swcmask = "255.255.255.255"
            ips = "0.0.0.0"
            ipd_wcmask = "255.255.255.255"
            ' OleDb parameters are positional, so the five values fill prot_type, saddr, swcmask,
            ' daddr and dwcmask in the order they are added. Their names are ignored.
            cmd = New OleDbCommand("insert into Ext_Aclist(acl_num,acl_pmt,acl_deny,prot_type,saddr,swcmask,daddr,dwcmask,ref_device) values(" & acclnum & "," & perm & "," & deny & ",?,?,?,?,?," & cdevnum & ")", con)
            cmd.Parameters.AddWithValue("@saddr", saddr)
            cmd.Parameters.AddWithValue("@daddr", daddr)
            cmd.Parameters.AddWithValue("@swcmask", swcmask)
            cmd.Parameters.AddWithValue("@ips", ips)
            cmd.Parameters.AddWithValue("@ipd_wcmask", ipd_wcmask)
            cmd.ExecuteNonQuery()
        ElseIf datsb > 0 And dep_query(5) = "any" Then
            daddr = thirdaddr
            swcmask = "0.0.0.0"
            ips = "0.0.0.0"
            ipd_wcmask = "255.255.255.255"
            If UBound(dep_query) > 5 Then
                If Trim(dep_query(6)) <> "" Then
                    ' Only these four operators are accepted; any other word leaves the operator
                    ' as "UA".
                    If dep_query(6) = "eq" Or dep_query(6) = "lt" Or dep_query(6) = "gt" Or dep_query(6) = "neq" Then
                        cportf = dep_query(6)
                    End If
                End If
            End If
            If UBound(dep_query) > 6 Then
                If Trim(dep_query(7)) <> "" Then
                    dportf = dep_query(7)
                End If
                ' The lookup runs whenever token 7 exists, so a blank token 7 is looked up as an
                ' empty name.
                cmd = New OleDbCommand("select Prot_num from Protocols where Prot_name = ?", con)
                cmd.Parameters.AddWithValue("@prot_name", UCase(dportf))
                rd = cmd.ExecuteReader
                If rd.HasRows = True Then
                    rd.Read()
                    prefixip = rd.Item(0)
                Else
                    ' When no Protocols row matches, the token text is assigned to an Integer, so
                    ' a numeric port such as "80" becomes 80.
                    prefixip = dep_query(7)
                End If
            End If
            rd.Close()
            ' The sixth parameter (cportf) fills doptr, while the port number and device key are
            ' spliced into the text.
            cmd = New OleDbCommand("insert into Ext_Aclist(acl_num,acl_pmt,acl_deny,prot_type,saddr,swcmask,daddr,dwcmask,doptr,dportno,ref_device) values(" & acclnum & "," & perm & "," & deny & ",?,?,?,?,?,?," & prefixip & "," & cdevnum & ")", con)
            cmd.Parameters.AddWithValue("@saddr", saddr)
            cmd.Parameters.AddWithValue("@daddr", daddr)
            cmd.Parameters.AddWithValue("@swcmask", swcmask)
            cmd.Parameters.AddWithValue("@ips", ips)
            cmd.Parameters.AddWithValue("@ipd_wcmask", ipd_wcmask)
            cmd.Parameters.AddWithValue("@cportf", cportf)
            cmd.ExecuteNonQuery()
        ElseIf dep_query(4) <> "host" And dep_query(6) = "any" Then
            daddr = dep_query(4)
            swcmask = dep_query(5)
            ips = "0.0.0.0"
            ipd_wcmask = "255.255.255.255"
            ' Operator and port are read only with at least nine tokens; token 8 is then read
            ' without the blank check guarding the lookup name.
            If UBound(dep_query) > 7 Then
                If Trim(dep_query(7)) <> "" Then
                    If dep_query(7) = "eq" Or dep_query(7) = "lt" Or dep_query(7) = "gt" Or dep_query(7) = "neq" Then
                        cportf = dep_query(7)
                    End If
                End If
                If Trim(dep_query(8)) <> "" Then
                    dportf = dep_query(8)
                End If
                cmd = New OleDbCommand("select Prot_num from Protocols where Prot_name = ?", con)
                cmd.Parameters.AddWithValue("@prot_name", UCase(dportf))
                rd = cmd.ExecuteReader
                If rd.HasRows = True Then
                    rd.Read()
                    prefixip = rd.Item(0)
                Else
                    prefixip = dep_query(8)
                End If
            End If
            rd.Close()
            cmd = New OleDbCommand("insert into Ext_Aclist(acl_num,acl_pmt,acl_deny,prot_type,saddr,swcmask,daddr,dwcmask,doptr,dportno,ref_device) values (" & acclnum & "," & perm & "," & deny & ",?,?,?,?,?,?," & prefixip & "," & cdevnum & ")", con)
            cmd.Parameters.AddWithValue("@saddr", saddr)
            cmd.Parameters.AddWithValue("@daddr", daddr)
            cmd.Parameters.AddWithValue("@swcmask", swcmask)
            cmd.Parameters.AddWithValue("@ips", ips)
            cmd.Parameters.AddWithValue("@ipd_wcmask", ipd_wcmask)
            cmd.Parameters.AddWithValue("@cportf", cportf)
            cmd.ExecuteNonQuery()
        ElseIf dep_query(4) = "host" And dep_query(6) <> "any" Then
            daddr = dep_query(5)
            ips = dep_query(6)
            swcmask = "0.0.0.0"
            ipd_wcmask = "0.0.0.0"
            If UBound(dep_query) > 6 Then
                If dep_query(6) = "host" Then
                    ips = dep_query(7)
                ElseIf dep_query(7) <> "log" Then
                    ipd_wcmask = dep_query(7)
                End If
            End If
            If UBound(dep_query) > 7 Then
                If Trim(dep_query(8)) <> "" Then
                    If dep_query(8) = "eq" Or dep_query(8) = "lt" Or dep_query(8) = "gt" Or dep_query(8) = "neq" Then
                        cportf = dep_query(8)
                    End If
                End If
            End If
            ' The port lookup needs a non-blank token 9; without it dportno stays 0.
            If UBound(dep_query) > 8 Then
                If Trim(dep_query(9)) <> "" Then
                    dportf = dep_query(9)
                    cmd = New OleDbCommand("select Prot_num from Protocols where Prot_name = ?", con)
                    cmd.Parameters.AddWithValue("@prot_name", UCase(dportf))
                    rd = cmd.ExecuteReader
                    If rd.HasRows = True Then
                        rd.Read()
                        prefixip = rd.Item(0)
                    Else
                        prefixip = dep_query(9)
                    End If
                    rd.Close()
                End If
            End If
            cmd = New OleDbCommand("insert into Ext_Aclist(acl_num,acl_pmt,acl_deny,prot_type,saddr,swcmask,daddr,dwcmask,doptr,dportno,ref_device) values(" & acclnum & "," & perm & "," & deny & ",?,?,?,?,?,?," & prefixip & "," & cdevnum & ")", con)
            cmd.Parameters.AddWithValue("@saddr", saddr)
            cmd.Parameters.AddWithValue("@daddr", daddr)
            cmd.Parameters.AddWithValue("@swcmask", swcmask)
            cmd.Parameters.AddWithValue("@ips", ips)
            cmd.Parameters.AddWithValue("@ipd_wcmask", ipd_wcmask)
            cmd.Parameters.AddWithValue("@cportf", cportf)
            cmd.ExecuteNonQuery()
        ElseIf dep_query(4) = "any" And dep_query(5) = "host" Then
            daddr = "0.0.0.0"
            swcmask = "255.255.255.255"
            ips = dep_query(6)
            ipd_wcmask = "0.0.0.0"
            If UBound(dep_query) > 7 Then
                cportf = dep_query(7)
                dportf = dep_query(8)
                cmd = New OleDbCommand("select Prot_num from Protocols where Prot_name = ?", con)
                cmd.Parameters.AddWithValue("@prot_name", UCase(dportf))
                rd = cmd.ExecuteReader
                If rd.HasRows = True Then
                    rd.Read()
                    prefixip = rd.Item(0)
                Else
                    prefixip = dep_query(8)
                End If
            End If
            rd.Close()
            cmd = New OleDbCommand("insert into Ext_Aclist(acl_num,acl_pmt,acl_deny,prot_type,saddr,swcmask,daddr,dwcmask,doptr,dportno,ref_device)values(" & acclnum & "," & perm & "," & deny & ",?,?,?,?,?,?," & prefixip & "," & cdevnum & ")", con)
            cmd.Parameters.AddWithValue("@saddr", saddr)
            cmd.Parameters.AddWithValue("@daddr", daddr)
            cmd.Parameters.AddWithValue("@swcmask", swcmask)
            cmd.Parameters.AddWithValue("@ips", ips)
            cmd.Parameters.AddWithValue("@ipd_wcmask", ipd_wcmask)
            cmd.Parameters.AddWithValue("@cportf", cportf)
            cmd.ExecuteNonQuery()
        ElseIf UBound(dep_query) >= 7 And datsb > 0 And dep_query(6) <> "host" Then
            secondaddr = dep_query(5)
            osptr = InStr(secondaddr, ".")
            firstaddr = dep_query(6)
            signt = InStr(firstaddr, ".")
            fourthaddr = dep_query(7)
            see_port = InStr(fourthaddr, ".")
            daddr = thirdaddr
            swcmask = secondaddr
            ips = firstaddr
            ipd_wcmask = fourthaddr
            If UBound(dep_query) > 8 Then
                ' Operator and port are taken only when token 8 is a recognised operator;
                ' otherwise the defaults "UA" and 0 remain.
                If dep_query(8) = "eq" Or dep_query(8) = "lt" Or dep_query(8) = "gt" Or dep_query(8) = "neq" Then
                    cportf = dep_query(8)
                    dportf = dep_query(9)
                    cmd = New OleDbCommand("select Prot_num from Protocols where Prot_name = ?", con)
                    cmd.Parameters.AddWithValue("@prot_name", UCase(dportf))
                    rd = cmd.ExecuteReader
                    If rd.HasRows = True Then
                        rd.Read()
                        prefixip = rd.Item(0)
                    Else
                        prefixip = dep_query(9)
                    End If
                    rd.Close()
                End If
            End If
            cmd = New OleDbCommand("insert into Ext_Aclist(acl_num,acl_pmt,acl_deny,prot_type,saddr,swcmask,daddr,dwcmask,doptr,dportno,ref_device)values(" & acclnum & "," & perm & "," & deny & ",?,?,?,?,?,?," & prefixip & "," & cdevnum & ")", con)
            cmd.Parameters.AddWithValue("@saddr", saddr)
            cmd.Parameters.AddWithValue("@daddr", daddr)
            cmd.Parameters.AddWithValue("@swcmask", swcmask)
            cmd.Parameters.AddWithValue("@ips", ips)
            cmd.Parameters.AddWithValue("@ipd_wcmask", ipd_wcmask)
            cmd.Parameters.AddWithValue("@cportf", cportf)
            cmd.ExecuteNonQuery()
        ElseIf dep_query(4) = "host" And dep_query(6) = "any" Then
            daddr = dep_query(5)
            swcmask = "0.0.0.0"
            ips = "0.0.0.0"
            ipd_wcmask = "255.255.255.255"
            If UBound(dep_query) > 7 Then
                ' As with the any/host form, token 7 is stored as the operator unchecked, and
                ' token 8 is resolved to a port number.
                cportf = dep_query(7)
                dportf = dep_query(8)
                cmd = New OleDbCommand("select Prot_num from Protocols where Prot_name = ?", con)
                cmd.Parameters.AddWithValue("@prot_name", UCase(dportf))
                rd = cmd.ExecuteReader
                If rd.HasRows = True Then
                    rd.Read()
                    prefixip = rd.Item(0)
                Else
                    prefixip = dep_query(8)
                End If
                rd.Close()
            End If
            cmd = New OleDbCommand("insert into Ext_Aclist(acl_num,acl_pmt,acl_deny,prot_type,saddr,swcmask,daddr,dwcmask,doptr,dportno,ref_device) values(" & acclnum & "," & perm & "," & deny & ",?,?,?,?,?,?," & prefixip & "," & cdevnum & ")", con)
            cmd.Parameters.AddWithValue("@saddr", saddr)
            cmd.Parameters.AddWithValue("@daddr", daddr)
            cmd.Parameters.AddWithValue("@swcmask", swcmask)
            cmd.Parameters.AddWithValue("@ips", ips)
            cmd.Parameters.AddWithValue("@ipd_wcmask", ipd_wcmask)
            cmd.Parameters.AddWithValue("@cportf", cportf)
            cmd.ExecuteNonQuery()
        ElseIf dep_query(6) = "host" Then
            daddr = dep_query(4)
            swcmask = dep_query(5)
            ips = dep_query(7)
            ipd_wcmask = "0.0.0.0"
            cmd = New OleDbCommand("insert into Ext_Aclist(acl_num,acl_pmt,acl_deny,prot_type,saddr,swcmask,daddr,dwcmask,ref_device)values(" & acclnum & "," & perm & "," & deny & ",?,?,?,?,?," & cdevnum & ")", con)
            cmd.Parameters.AddWithValue("@saddr", saddr)
            cmd.Parameters.AddWithValue("@daddr", daddr)
            cmd.Parameters.AddWithValue("@swcmask", swcmask)
            cmd.Parameters.AddWithValue("@ips", ips)
            cmd.Parameters.AddWithValue("@ipd_wcmask", ipd_wcmask)
            cmd.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Refuses to continue while no subinterface is set and reports this through response.
    ''' Otherwise it resolves the current interface's int_index into a local variable.
    ''' </summary>
    Private Sub frame_dlci_insert()
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim ref As Integer
        Dim ipadres_map As Integer
        ' CInt runs before the subinterface check, so a non-numeric routvalues(0) throws even when
        ' the subinterface is missing.
        ipadres_map = CInt(routvalues(0))
        ' In Visual Basic, Nothing compares equal to "", so an unset subint_num also produces the
        ' message.
        If subint_num = "" Then
            response = "Please create the subinterface fiirst"
            Exit Sub
        End If
        ' The device row is joined to its interface rows by dev_no = ref and filtered by both
        ' names; column 1 (int_index) is read. If nothing matches, ref remains 0.
        cmd = New OleDbCommand("SELECT " & frdevtble & ".dev_name, " & friptble & ".int_index, " & friptble & ".int_name FROM " & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        cmd.Parameters.AddWithValue("@int_name", If(interface_type, ""))
        rd = cmd.ExecuteReader
        If rd.HasRows = True Then
            rd.Read()
            ref = rd.Item(1)
        End If
        rd.Close()
    End Sub
    ''' <summary>
    ''' First resolves the current interface key, then acts by prompt. On a subinterface it rewrites
    ''' that subinterface's map row from the command. On the main interface it deletes the map row
    ''' whose every field matches the command.
    ''' </summary>
    Sub frame_map_remove(ByVal frame_query As String)
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim ref As Integer
        Dim frame_values() As String
        Dim lframe_values As Integer
        Dim dlci_num As Integer
        ' If no interface matches, ref stays 0, and the later WHERE clauses touch only rows whose
        ' ref is 0.
        cmd = New OleDbCommand("SELECT " & frdevtble & ".dev_name, " & friptble & ".int_index, " & friptble & ".int_name FROM " & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        cmd.Parameters.AddWithValue("@int_name", If(interface_type, ""))
        rd = cmd.ExecuteReader
        If rd.HasRows = True Then
            rd.Read()
            ref = rd.Item(1)
        End If
        rd.Close()
        frame_values = Split(frame_query, " ")
        lframe_values = UBound(frame_values)
        ' The DLCI is always token 5; CInt throws when that token is missing or not numeric.
        dlci_num = CInt(frame_values(5))
        ' Any prompt other than these two leaves the table unchanged after the lookup.
        If prompt = "(config-subif)#" Then
            If lframe_values = 4 Then
                ' This updates the row for this interface and subinterface with protocol token 2
                ' and destination token 3, clears broadcast, and sets frame_type to 'NA'. The
                ' three parameters bind in order: protocol, destination, subinterface.
                cmd = New OleDbCommand("UPDATE " & frmaptble & " SET protocol_name = ?, dest_ipadd = ?,dlci_num = '" & dlci_num & "',broadcast = 0 ,frame_type = 'NA' where ref = " & ref & " and subint_num = ? ", con)
                cmd.Parameters.AddWithValue("@protocol_name", frame_values(2))
                cmd.Parameters.AddWithValue("@dest_ipadd", frame_values(3))
                cmd.Parameters.AddWithValue("@subint_num", If(subint_num, ""))
                cmd.ExecuteNonQuery()
            ElseIf lframe_values = 5 Then
                ' The keyword at index 5 is read from scmds, not frame_values. "broadcast" sets
                ' the flag, and any other word is stored as frame_type with broadcast cleared.
                If scmds(5) = "broadcast" Then
                    cmd = New OleDbCommand("UPDATE " & frmaptble & " SET protocol_name = ?, dest_ipadd = ?,dlci_num = '" & dlci_num & "',broadcast = 1 ,frame_type = 'NA' where ref = " & ref & " and subint_num = ? ", con)
                    cmd.Parameters.AddWithValue("@protocol_name", frame_values(2))
                    cmd.Parameters.AddWithValue("@dest_ipadd", frame_values(3))
                    cmd.Parameters.AddWithValue("@subint_num", If(subint_num, ""))

                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("UPDATE " & frmaptble & " SET protocol_name = ?, dest_ipadd = ?,dlci_num = '" & dlci_num & "',broadcast = 0 ,frame_type = ? where ref = " & ref & " and subint_num = ? ", con)
                    cmd.Parameters.AddWithValue("@protocol_name", frame_values(2))
                    cmd.Parameters.AddWithValue("@dest_ipadd", frame_values(3))
                    cmd.Parameters.AddWithValue("@frame_type", If(scmds(5), ""))
                    cmd.Parameters.AddWithValue("@subint_num", If(subint_num, ""))
                    cmd.ExecuteNonQuery()
                End If
            ElseIf lframe_values = 6 Then
                ' With eight tokens, broadcast is set and the frame type comes from scmds index 6.
                cmd = New OleDbCommand("UPDATE " & frmaptble & " SET protocol_name = ?, dest_ipadd = ?,dlci_num = '" & dlci_num & "',broadcast = 1 ,frame_type = ? where ref = " & ref & " and subint_num = ? ", con)
                cmd.Parameters.AddWithValue("@protocol_name", frame_values(2))
                cmd.Parameters.AddWithValue("@dest_ipadd", frame_values(3))
                cmd.Parameters.AddWithValue("@frame_type", If(scmds(6), ""))
                cmd.Parameters.AddWithValue("@subint_num", If(subint_num, ""))
                cmd.ExecuteNonQuery()
            End If
        ElseIf prompt = "(config-if)#" Then
            If lframe_values = 5 Then
                cmd = New OleDbCommand("delete * from " & frmaptble & " where subint_num = 'NA'and subint_ip = 'NA' and subint_mask = 'NA' and protocol_name = ? and dest_ipadd = ? and dlci_num = " & dlci_num & " and broadcast = 0 and frame_type = 'NA' and ref = " & ref, con)
                cmd.Parameters.AddWithValue("@protocol_name", frame_values(3))
                cmd.Parameters.AddWithValue("@dest_ipadd", frame_values(4))
                cmd.ExecuteNonQuery()
            ElseIf lframe_values = 6 Then
                ' With seven tokens, "broadcast" in scmds index 6 matches rows with broadcast 1;
                ' any other word is matched against frame_type with broadcast 0.
                If scmds(6) = "broadcast" Then
                    cmd = New OleDbCommand("delete * from " & frmaptble & " where subint_num = 'NA'and subint_ip = 'NA' and subint_mask = 'NA' and protocol_name = ? and dest_ipadd = ? and dlci_num = " & dlci_num & " and broadcast = 1 and frame_type = 'NA' and ref = " & ref, con)
                    cmd.Parameters.AddWithValue("@protocol_name", frame_values(3))
                    cmd.Parameters.AddWithValue("@dest_ipadd", frame_values(4))
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("delete * from " & frmaptble & " where subint_num = 'NA'and subint_ip = 'NA' and subint_mask = 'NA' and protocol_name = ? and dest_ipadd = ? and dlci_num = " & dlci_num & " and broadcast = 0 and frame_type = ? and ref = " & ref, con)
                    cmd.Parameters.AddWithValue("@protocol_name", frame_values(3))
                    cmd.Parameters.AddWithValue("@dest_ipadd", frame_values(4))
                    cmd.Parameters.AddWithValue("@frame_type", If(scmds(6), ""))
                    cmd.ExecuteNonQuery()
                End If
            ElseIf lframe_values = 7 Then
                ' With eight tokens, the row must have broadcast 1 and the frame type given in
                ' scmds index 7.
                cmd = New OleDbCommand("delete * from " & frmaptble & " where subint_num = 'NA'and subint_ip = 'NA' and subint_mask = 'NA' and protocol_name = ? and dest_ipadd = ? and dlci_num = " & dlci_num & " and broadcast = 1 and frame_type = ? and ref = " & ref, con)
                cmd.Parameters.AddWithValue("@protocol_name", frame_values(3))
                cmd.Parameters.AddWithValue("@dest_ipadd", frame_values(4))
                cmd.Parameters.AddWithValue("@frame_type", If(scmds(7), ""))
                cmd.ExecuteNonQuery()
            End If

        End If
    End Sub
End Module
