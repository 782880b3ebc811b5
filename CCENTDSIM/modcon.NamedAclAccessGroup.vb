' Turns parsed Cisco-style ACL and access-group command lines into rows and updates in an OleDb
' database for the current device and interface. Each routine first resolves the module-level
' device name to its dev_no, then splits the command text on single spaces and picks fields by
' token position. Numbered access lists are attached to an interface by writing the number into
' three interface tables, where -1 marks no list applied; named lists go into Namd_Aclist and
' Namd_Aclist_Det. The condfor_ routines route a command by its numeric token, and successful
' access-group commands are echoed to the shared console text.
Imports System.Data.OleDb

Partial Module modcon
    Public Sub Namedaclistdet_populate(ByVal acc_query As String)
        Dim acc_qstr() As String
        Dim aclvar_pmt, aclvar_deny As Boolean
        Dim aclcmd As OleDbCommand
        Dim strhostip, stranyip, strdestwcard, strsrcwcard, strprot As String
        Dim ref_dev As Integer
        Dim refdrs As OleDbDataReader
        ' Resolves the current device to its dev_no; if no row matches, ref_dev keeps its default
        ' of 0 and the inserted rows point at device 0.
        aclcmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = '" & Replace(deviceused, "'", "''") & "' ", con)
        refdrs = aclcmd.ExecuteReader
        If refdrs.HasRows Then
            refdrs.Read()
            ref_dev = refdrs(0)
        End If
        refdrs.Close()

        aclvar_pmt = False
        aclvar_deny = False
        acc_qstr = Split(acc_query, " ")
        If (acc_qstr(0) = "deny") Then
            aclvar_deny = True
        ElseIf (acc_qstr(0) = "permit") Then
            aclvar_pmt = True
        End If
        strprot = acc_qstr(1)
        If (acc_qstr(2) = "host") Then
            stranyip = acc_qstr(3)
            strsrcwcard = acc_qstr(4)
            strhostip = "0.0.0.0"
            strdestwcard = acc_qstr(5)
            aclcmd = New OleDbCommand("insert into Namd_Aclist_Det(acl_pmt,acl_deny,prot_type,saddr,swcmask,daddr,dwcmask,ref_dev) values(" & aclvar_pmt & "," & aclvar_deny & ",'" & Replace(strprot, "'", "''") & "','" & Replace(stranyip, "'", "''") & "','" & strhostip & "','" & Replace(strsrcwcard, "'", "''") & "','" & Replace(strdestwcard, "'", "''") & "'," & ref_dev & ")", con)
            aclcmd.ExecuteNonQuery()
        ElseIf (acc_qstr(2) = "any" And acc_qstr(3) = "any") Then
            stranyip = "0.0.0.0"
            strdestwcard = "255.255.255.255"
            strsrcwcard = "0.0.0.0"
            strhostip = "255.255.255.255"
            aclcmd = New OleDbCommand("insert into Namd_Aclist_Det(acl_pmt,acl_deny,prot_type,saddr,swcmask,daddr,dwcmask,ref_dev) values(" & aclvar_pmt & "," & aclvar_deny & ",'" & Replace(strprot, "'", "''") & "','" & stranyip & "','" & strhostip & "','" & strsrcwcard & "','" & strdestwcard & "'," & ref_dev & ")", con)
            aclcmd.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Stores one standard entry of a named list; only source address and wildcard are written,
    ''' leaving the protocol and destination columns out of the insert.
    ''' </summary>
    Private Sub Namedstdaclistdet_populate(ByVal acc_query As String)
        Dim acc_qstr() As String
        Dim aclvar_pmt, aclvar_deny As Boolean
        Dim aclcmd As OleDbCommand
        Dim strhostip, strdestwcard As String
        Dim ref_dev As Integer
        Dim refdrs As OleDbDataReader
        aclcmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = '" & Replace(deviceused, "'", "''") & "' ", con)
        refdrs = aclcmd.ExecuteReader
        If refdrs.HasRows Then
            refdrs.Read()
            ref_dev = refdrs(0)
        End If
        refdrs.Close()

        aclvar_pmt = False
        aclvar_deny = False
        acc_qstr = Split(acc_query, " ")
        If (acc_qstr(0) = "deny") Then
            aclvar_deny = True
        ElseIf (acc_qstr(0) = "permit") Then
            aclvar_pmt = True
        End If
        If (acc_qstr(1) = "any") Then
            strhostip = "0.0.0.0"
            strdestwcard = "255.255.255.255"
            aclcmd = New OleDbCommand("insert into Namd_Aclist_Det(acl_pmt,acl_deny,saddr,swcmask,ref_dev) values(" & aclvar_pmt & "," & aclvar_deny & ",'" & strhostip & "','" & strdestwcard & "'," & ref_dev & ")", con)
            aclcmd.ExecuteNonQuery()
        ElseIf UBound(acc_qstr) = 2 Then
            strhostip = acc_qstr(1)
            strdestwcard = acc_qstr(2)
            aclcmd = New OleDbCommand("insert into Namd_Aclist_Det(acl_pmt,acl_deny,saddr,swcmask,ref_dev) values(" & aclvar_pmt & "," & aclvar_deny & ",'" & Replace(strhostip, "'", "''") & "','" & Replace(strdestwcard, "'", "''") & "'," & ref_dev & ")", con)
            aclcmd.ExecuteNonQuery()
        Else
            strhostip = acc_qstr(1)
            strdestwcard = "255.255.255.255"
            aclcmd = New OleDbCommand("insert into Namd_Aclist_Det(acl_pmt,acl_deny,saddr,swcmask,ref_dev) values(" & aclvar_pmt & "," & aclvar_deny & ",'" & Replace(strhostip, "'", "''") & "','" & strdestwcard & "'," & ref_dev & ")", con)
            aclcmd.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Detaches a numbered list from the current interface, but only when the number typed matches
    ''' the one stored for the chosen direction; otherwise nothing changes.
    ''' </summary>
    Public Sub remove_acc_grp(ByVal access_query As String)
        Dim acc_qstr() As String
        Dim saccky As String
        Dim ref_dev As Integer
        Dim aclnumkeyed As Integer
        saccky = ""
        ' Rebuilds the command words from scmds starting at index 1 with a leading space, so after
        ' splitting comp_str(0) is empty and comp_str(4) equals scmds(4), as long as no element
        ' holds a space.
        For i As Integer = 1 To UBound(scmds)
            saccky = saccky & " " & scmds(i)
        Next
        acc_qstr = Split(access_query, " ")
        Dim comp_str() As String
        comp_str = Split(saccky, " ")
        ' For "no ip access-group 10 in" token 3 is "10", converted implicitly to Integer; a
        ' non-numeric token makes this conversion throw.
        aclnumkeyed = acc_qstr(3)
        Dim aclcmd As OleDbCommand
        Dim refdrs As OleDbDataReader
        aclcmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = '" & Replace(deviceused, "'", "''") & "' ", con)
        refdrs = aclcmd.ExecuteReader
        If refdrs.HasRows Then
            refdrs.Read()
            ref_dev = refdrs(0)
        End If
        refdrs.Close()


        If comp_str(4) = "in" Then
            aclcmd = New OleDbCommand("SELECT in_acl_num FROM " & riptbl & " where ref = " & ref_dev & " and int_name = '" & Replace(interface_type, "'", "''") & "' ", con)
            refdrs = aclcmd.ExecuteReader
        Else
            aclcmd = New OleDbCommand("SELECT out_acl_num FROM " & riptbl & " where ref = " & ref_dev & " and int_name = '" & Replace(interface_type, "'", "''") & "' ", con)
            refdrs = aclcmd.ExecuteReader
        End If
        ' Read is called without checking for a row, so the interface is expected to exist in
        ' riptbl for this device and name.
        refdrs.Read()


        ' A match resets the direction's column to -1 in all three interface tables, which is the
        ' value apply_acc_grp treats as free.
        If refdrs(0) = aclnumkeyed Then
            If comp_str(4) = "in" Then
                aclcmd = New OleDbCommand("UPDATE " & riptbl & " SET in_acl_num  = -1 where ref = " & ref_dev & "  and int_name = '" & Replace(interface_type, "'", "''") & "' ", con)
                aclcmd.ExecuteNonQuery()
                aclcmd = New OleDbCommand("UPDATE " & osiptbl & " SET in_acl_num  = -1 where ref = " & ref_dev & " and int_name = '" & Replace(interface_type, "'", "''") & "' ", con)
                aclcmd.ExecuteNonQuery()
                aclcmd = New OleDbCommand("UPDATE " & eiiptbl & " SET in_acl_num  = -1 where ref = " & ref_dev & " and int_name = '" & Replace(interface_type, "'", "''") & "' ", con)
                aclcmd.ExecuteNonQuery()
            Else
                aclcmd = New OleDbCommand("UPDATE " & riptbl & " SET out_acl_num  = -1 where ref = " & ref_dev & "  and int_name = '" & Replace(interface_type, "'", "''") & "' ", con)
                aclcmd.ExecuteNonQuery()
                aclcmd = New OleDbCommand("UPDATE " & osiptbl & " SET out_acl_num  = -1 where ref = " & ref_dev & " and int_name = '" & Replace(interface_type, "'", "''") & "' ", con)
                aclcmd.ExecuteNonQuery()
                aclcmd = New OleDbCommand("UPDATE " & eiiptbl & " SET out_acl_num  = -1 where ref = " & ref_dev & " and int_name = '" & Replace(interface_type, "'", "''") & "' ", con)
                aclcmd.ExecuteNonQuery()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Routes "ip access-group" lines from query_rec by token 2: Val("10") is 10, so numbered lists
    ''' go to apply_acc_grp, while a name like "blocklist" gives Val 0 and goes to the named-list
    ''' path. A list numbered 0 would also take the named path.
    ''' </summary>
    Private Sub condfor_ipaccgroup(ByVal comp_cmd_typed As String)
        Dim acc_qstr() As String
        acc_qstr = Split(query_rec, " ")
        Dim saccnum As String = acc_qstr(2)
        If Val(saccnum) = 0 Then
            Namedaclist_populate(query_rec)
        Else
            apply_acc_grp(query_rec, comp_cmd_typed)
        End If
    End Sub
    ''' <summary>
    ''' Handles two command forms: "ip access-list extended NAME" adds a Namd_Aclist row for the
    ''' device, and "ip access-group NAME in|out" records the name and current interface.
    ''' </summary>
    Private Sub Namedaclist_populate(ByVal acc_query As String)
        Dim acc_qstr() As String
        Dim acc_name As String
        Dim ref_dev As Integer
        Dim saccnm As String
        Dim acc_list As OleDbCommand
        Dim ref_drs As OleDbDataReader
        acc_list = New OleDbCommand("SELECT [" + rdevtble + "].[dev_no]  FROM " + rdevtble + " where [" + rdevtble + "].[dev_name] = '" + Replace(deviceused, "'", "''") + "' ", con)
        ref_drs = acc_list.ExecuteReader
        If ref_drs.HasRows Then
            ref_drs.Read()
            ref_dev = ref_drs(0)
        End If
        ref_drs.Close()
        acc_qstr = Split(acc_query, " ")

        If (acc_qstr(0) = "ip" And acc_qstr(1) = "access-list" And acc_qstr(2) = "extended") Then
            acc_name = acc_qstr(3)
            acc_list = New OleDbCommand("insert into Namd_Aclist(acl_name,ref_dev)values('" & Replace(acc_name, "'", "''") & "'," & ref_dev & ")", con)
            acc_list.ExecuteNonQuery()
        ElseIf (acc_qstr(0) = "ip" And acc_qstr(1) = "access-group") Then
            saccnm = acc_qstr(2)
            If acc_qstr(3) = "in" Then
                ' The update has no name filter, so every Namd_Aclist row of this device gets the
                ' same in_acl_name and intname.
                acc_list = New OleDbCommand("update Namd_Aclist set in_acl_name ='" & Replace(saccnm, "'", "''") & "',intname = '" & Replace(interface_type, "'", "''") & "' where ref_dev = " & ref_dev & "", con)
                acc_list.ExecuteNonQuery()
            ElseIf acc_qstr(3) = "out" Then
                acc_list = New OleDbCommand("update Namd_Aclist set out_acl_name ='" & Replace(saccnm, "'", "''") & "',intname = '" & Replace(interface_type, "'", "''") & "' where ref_dev = " & ref_dev & "", con)
                acc_list.ExecuteNonQuery()
            End If
            ' Only the access-group form is echoed to the console text; creating the list adds no
            ' echo.
            strconsoleres1 = strconsoleres1 & vbCrLf & deviceused & prompt & interface_type & "#" & acc_query
        End If
    End Sub
    ''' <summary>
    ''' Applies a numbered list to the current interface in the direction given by token 3 of the
    ''' typed command, refusing when that direction already holds a list.
    ''' </summary>
    Public Sub apply_acc_grp(ByVal access_query As String, ByVal comp_cmd_typed As String)
        Dim acc_qstr() As String
        Dim saclnum As Integer
        Dim ref_dev As Integer
        acc_qstr = Split(access_query, " ")
        Dim comp_str() As String
        comp_str = Split(comp_cmd_typed, " ")
        ' Token 2 must be numeric; for "ip access-group 10 in" saclnum becomes 10.
        saclnum = acc_qstr(2)
        Dim aclcmd As OleDbCommand
        Dim refdrs As OleDbDataReader
        aclcmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = '" & Replace(deviceused, "'", "''") & "' ", con)
        refdrs = aclcmd.ExecuteReader
        If refdrs.HasRows Then
            refdrs.Read()
            ref_dev = refdrs(0)
        End If
        refdrs.Close()
        If comp_str(3) = "in" Then
            aclcmd = New OleDbCommand("SELECT in_acl_num FROM " & riptbl & " where ref = " & ref_dev & " and int_name = '" & Replace(interface_type, "'", "''") & "' ", con)
            refdrs = aclcmd.ExecuteReader
            refdrs.Read()
        Else
            aclcmd = New OleDbCommand("SELECT out_acl_num FROM " & riptbl & " where ref = " & ref_dev & " and int_name = '" & Replace(interface_type, "'", "''") & "' ", con)
            refdrs = aclcmd.ExecuteReader
            refdrs.Read()
        End If
        ' Any stored value other than -1 blocks the change: the message goes into response and the
        ' routine returns before any update or console echo.
        If refdrs(0) <> -1 Then
            response = "Another access list is applied on this interface" & vbCrLf & "Please remove that list"
            refdrs.Close()
            Exit Sub
        Else
            refdrs.Close()

        End If
        ' The same number is written to riptbl, osiptbl and eiiptbl so the three interface tables
        ' stay in step; remove_acc_grp clears all three the same way.
        If comp_str(3) = "in" Then
            aclcmd = New OleDbCommand("UPDATE " & riptbl & " SET in_acl_num  = '" & saclnum & "' where ref = " & ref_dev & " and int_name = '" & Replace(interface_type, "'", "''") & "' ", con)
            aclcmd.ExecuteNonQuery()
            aclcmd = New OleDbCommand("UPDATE " & osiptbl & " SET in_acl_num  = " & saclnum & " where ref = " & ref_dev & " and int_name = '" & Replace(interface_type, "'", "''") & "' ", con)
            aclcmd.ExecuteNonQuery()
            aclcmd = New OleDbCommand("UPDATE " & eiiptbl & " SET in_acl_num  = " & saclnum & " where ref = " & ref_dev & " and int_name = '" & Replace(interface_type, "'", "''") & "' ", con)
            aclcmd.ExecuteNonQuery()
        Else
            aclcmd = New OleDbCommand("UPDATE " & riptbl & " SET out_acl_num  = " & saclnum & " where ref = " & ref_dev & " and int_name = '" & Replace(interface_type, "'", "''") & "' ", con)
            aclcmd.ExecuteNonQuery()
            aclcmd = New OleDbCommand("UPDATE " & osiptbl & " SET out_acl_num  = " & saclnum & " where ref = " & ref_dev & " and int_name = '" & Replace(interface_type, "'", "''") & "' ", con)
            aclcmd.ExecuteNonQuery()
            aclcmd = New OleDbCommand("UPDATE " & eiiptbl & " SET out_acl_num  = " & saclnum & " where ref = " & ref_dev & " and int_name = '" & Replace(interface_type, "'", "''") & "' ", con)
            aclcmd.ExecuteNonQuery()
        End If
        strconsoleres1 = strconsoleres1 & vbCrLf & deviceused & prompt & interface_type & "#" & access_query
    End Sub
    ''' <summary>
    ''' Routes "access-list N ..." lines by number: 1 to 99 are standard entries, 100 to 199 go to
    ''' extacclist_populate, and other numbers are dropped silently. A non-numeric token 1 throws on
    ''' the Integer conversion.
    ''' </summary>
    Private Sub condfor_acclistcommand(ByVal comp_cmd_typed As String)
        Dim acc_qstr() As String
        Dim acc_num As Integer
        acc_qstr = Split(query_rec, " ")
        acc_num = acc_qstr(1)
        If Val(acc_num) >= 1 And Val(acc_num) <= 99 Then
            access_list_populate(query_rec, comp_cmd_typed)
        ElseIf Val(acc_num) >= 100 And Val(acc_num) <= 199 Then
            extacclist_populate(query_rec)
        End If
    End Sub
    Private Sub access_list_populate(ByVal access_query As String, ByVal comp_cmd_typed As String)
        Dim acc_qstr() As String
        Dim cmp_str() As String
        Dim stranyip As String
        Dim ref_dev As Integer
        Dim acc_list As OleDbCommand
        Dim ref_drs As OleDbDataReader
        Dim deny As Boolean
        acc_qstr = Split(access_query, " ")
        wild_mask = "0.0.0.0"
        cmp_str = Split(comp_cmd_typed, " ")
        acc_list = New OleDbCommand("SELECT [" + rdevtble + "].[dev_no]  FROM " + rdevtble + " where [" + rdevtble + "].[dev_name] = '" + Replace(deviceused, "'", "''") + "' ", con)
        ref_drs = acc_list.ExecuteReader
        If ref_drs.HasRows Then
            ref_drs.Read()
            ref_dev = ref_drs(0)
        End If
        ref_drs.Close()
        If ((UBound(acc_qstr) = 4) And (acc_qstr(3) <> "host")) Then
            wild_mask = acc_qstr(4)
        ElseIf ((UBound(acc_qstr) = 4) And (acc_qstr(3) = "host")) Then
            wild_mask = "0.0.0.0"
            acc_qstr(3) = acc_qstr(4)
        End If
        ' deny is True only for the literal "deny"; any other action, permit included, leaves it
        ' False.
        If acc_qstr(2) = "deny" Then
            deny = True
        End If
        If (cmp_str(3) = "any") Then
            wild_mask = "255.255.255.255"
            stranyip = "0.0.0.0"
            acc_list = New OleDbCommand("INSERT INTO access_list (accesslist_num,ip,wildcard_mask,deny,ref_devce) VALUES (?,'" & stranyip & "','" & wild_mask & "'," & deny & "," & ref_dev & ")", con)
            ' OleDb binds ? markers by position, so parameters must be added in the order the
            ' markers appear; their names are not used for matching.
            acc_list.Parameters.AddWithValue("@accesslist_num", CInt(acc_qstr(1)))
            acc_list.ExecuteNonQuery()
        Else
            acc_list = New OleDbCommand("INSERT INTO access_list (accesslist_num,ip,wildcard_mask,deny,ref_devce) VALUES (?,?,?," & deny & "," & ref_dev & ")", con)
            acc_list.Parameters.AddWithValue("@accesslist_num", CInt(acc_qstr(1)))
            acc_list.Parameters.AddWithValue("@ip", acc_qstr(3))
            acc_list.Parameters.AddWithValue("@wildcard_mask", wild_mask)
            acc_list.ExecuteNonQuery()
        End If
    End Sub
End Module
