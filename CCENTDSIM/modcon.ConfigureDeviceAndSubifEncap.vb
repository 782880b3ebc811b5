' Records simulated network-device configuration commands in an OLE DB database, and keeps a
' console transcript in strconsoleres1. ConfigureDevice is the entry point. It first appends the
' typed command to the transcript, then prefixes each configuration-variable name with the current
' interface (ifacetype) and renames the vlan1 line, prot and shutdown variables. It then handles
' "ip address" and passes the command to exactly one update helper in an If/ElseIf chain. It
' finishes with the interface-range helpers and a hostname read-back. Every routine works through
' module-level state: con, deviceused, ifacetype, interface_type, subint_num, scmds, query_rec,
' ts2, ts3 and ifacetype_range. The frame-interface helpers match on ref and subint_num; the
' rvblestble helpers match on Config_Variable and then use a column named after the device.
Imports System.Data.OleDb
Imports System.Windows.Forms
Partial Module modcon
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'MODULE: modcon
    'COMMENTS:routines update_tablefor_encapis_dotlq, update_tablefor_encapis_framerelay,
    'update_tablefor_noshutdowncommand_insubif, update_tablefor_shutdowncommand_insubif,
    'fetch_indexfrom_frameiptable, find_devind_from_intdevicetable, ConfigureDevice
    ''' <summary>
    ''' Writes 'dot1q' into the column named by routvbles(0), and module-level routvalues(0) into
    ''' the column named by routvbles(1). Only the row for this ref and subinterface number is
    ''' changed. dev_index is not read.
    ''' </summary>
    Private Sub update_tablefor_encapis_dotlq(ByVal frame_ip_index As Integer, ByVal dev_index As Integer, ByVal routvbles() As String)
        ''''''''''''''' For the ENCAPSULATION DOT1Q command update the frameiptable with the new encapsulation attribute
        Dim mycom As OleDbCommand
        Dim i As Integer
        Dim routvble As String
        routvble = routvbles(0)
        ' The column name and ref are joined into the SQL text, so routvbles(0) must name a real
        ' column. Only subint_num is bound, and a Nothing subint_num is bound as "", so it then
        ' matches only rows whose subint_num is an empty string.
        mycom = New OleDbCommand("UPDATE " & frmaptble & " SET " & routvble & "  = 'dot1q' where ref = " & frame_ip_index & " and subint_num = ?", con)
        mycom.Parameters.AddWithValue("?", If(subint_num, ""))
        mycom.ExecuteNonQuery()
        routvble = routvbles(1)
        ' OleDb binds "?" markers by position, so the value must be added before subint_num.
        ' Swapping the two AddWithValue calls would write the subinterface number and filter on
        ' the value. A Nothing routvalues(0) is stored as "".
        mycom = New OleDbCommand("UPDATE " & frmaptble & " SET " & routvble & "  = ? where ref = " & frame_ip_index & " and subint_num = ?", con)
        mycom.Parameters.AddWithValue("?", If(routvalues(0), ""))
        mycom.Parameters.AddWithValue("?", If(subint_num, ""))
        mycom.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Sets the column routvbles(0) to 'framerelay' for the row with this ref and subinterface,
    ''' then sets the column routvbles(1) to either 'cisco' or the third command word. For example,
    ''' if scmds(2) is "ietf", then "ietf" is stored.
    ''' </summary>
    Private Sub update_tablefor_encapis_framerelay(ByVal frame_ip_index As Integer, ByVal dev_index As Integer, ByVal routvbles() As String)
        ''''''''''''''' For the ENCAPSULATION FRAMERELAY commands update the frameiptable with the new encapsulation attribute
        Dim mycom As OleDbCommand
        Dim i As Integer
        Dim routvble As String
        routvble = routvbles(0)
        mycom = New OleDbCommand("UPDATE " & frmaptble & " SET " & routvble & "  =  'framerelay' where ref = " & frame_ip_index & " and subint_num = ?", con)
        mycom.Parameters.AddWithValue("?", If(subint_num, ""))
        mycom.ExecuteNonQuery()
        ' In VB, Nothing = "" is True, so a missing third word also stores 'cisco'. The ElseIf is
        ' the exact complement of this test, so exactly one of the two updates runs.
        If (scmds(2) = "") Then
            routvble = routvbles(1)
            mycom = New OleDbCommand("UPDATE " & frmaptble & " SET " & routvble & "  = 'cisco' where ref = " & frame_ip_index & " and subint_num = ?", con)
            mycom.Parameters.AddWithValue("?", If(subint_num, ""))
            mycom.ExecuteNonQuery()
        ElseIf scmds(2) <> "" Then
            routvble = routvbles(1)
            mycom = New OleDbCommand("UPDATE " & frmaptble & " SET " & routvble & "  = ? where ref = " & frame_ip_index & " and subint_num = ?", con)
            mycom.Parameters.AddWithValue("?", scmds(2))
            mycom.Parameters.AddWithValue("?", If(subint_num, ""))
            mycom.ExecuteNonQuery()
        End If
        mycom.Dispose()
    End Sub
    ''' <summary>
    ''' For "no shutdown" on a subinterface, sets the frame table's shutdown column to yes and
    ''' int_status to yes in three interface tables. The interface name is interface_type &amp; "."
    ''' &amp; subint_num; for example, "serial0" and "1" give "serial0.1".
    ''' </summary>
    Private Sub update_tablefor_noshutdowncommand_insubif(ByVal frame_ip_index As Integer, ByVal dev_index As Integer)
        ''''''''''For the no shutdown command , update the frameiptable with the new shutdown attribute
        Dim mycom As OleDbCommand
        Dim ifacetype As String
        ifacetype = interface_type & "." & subint_num
        ' yes and no are written unquoted, so the SQL relies on Yes/No literals in the Access/Jet
        ' dialect.
        mycom = New OleDbCommand("UPDATE " & frmaptble & " SET  shutdown  = yes where ref = " & frame_ip_index & " and subint_num = ?", con)
        mycom.Parameters.AddWithValue("?", If(subint_num, ""))
        mycom.ExecuteNonQuery()
        ' int_name is bound, but dev_index is joined into the text and picks the device's rows.
        mycom = New OleDbCommand("UPDATE " & riptbl & " SET int_status = yes  where int_name = ? and ref = " & dev_index, con)
        mycom.Parameters.AddWithValue("?", ifacetype)
        mycom.ExecuteNonQuery()
        mycom = New OleDbCommand("UPDATE " & osiptbl & " SET int_status = yes  where int_name = ? and ref = " & dev_index, con)
        mycom.Parameters.AddWithValue("?", ifacetype)
        mycom.ExecuteNonQuery()
        mycom = New OleDbCommand("UPDATE " & eiiptbl & " SET int_status = yes  where int_name = ? and ref = " & dev_index, con)
        mycom.Parameters.AddWithValue("?", ifacetype)
        mycom.ExecuteNonQuery()
        mycom.Dispose()
        ' This handler appends a transcript line; the shutdown counterpart below does not.
        strconsoleres1 = strconsoleres1 & vbCrLf & deviceused & prompt & ifacetype & "#" & "no shutdown"
    End Sub
    ''' <summary>
    ''' Mirrors the no-shutdown handler but writes no to the frame shutdown column and to int_status
    ''' in the same three tables.
    ''' </summary>
    Private Sub update_tablefor_shutdowncommand_insubif(ByVal frame_ip_index As Integer, ByVal dev_index As Integer)
        ''''''''''For the shutdown command , update the frameiptable with the new shutdown attribute
        Dim mycom As OleDbCommand
        Dim ifacetype As String
        ifacetype = interface_type & "." & subint_num
        mycom = New OleDbCommand("UPDATE " & frmaptble & " SET  shutdown  = no where ref = " & frame_ip_index & " and subint_num = ?", con)
        mycom.Parameters.AddWithValue("?", If(subint_num, ""))
        mycom.ExecuteNonQuery()
        mycom = New OleDbCommand("UPDATE " & riptbl & " SET int_status = no  where int_name = ? and ref = " & dev_index, con)
        mycom.Parameters.AddWithValue("?", ifacetype)
        mycom.ExecuteNonQuery()
        mycom = New OleDbCommand("UPDATE " & osiptbl & " SET int_status = no  where int_name = ? and ref = " & dev_index, con)
        mycom.Parameters.AddWithValue("?", ifacetype)
        mycom.ExecuteNonQuery()
        mycom = New OleDbCommand("UPDATE " & eiiptbl & " SET int_status = no  where int_name = ? and ref = " & dev_index, con)
        mycom.Parameters.AddWithValue("?", ifacetype)
        mycom.ExecuteNonQuery()
        mycom.Dispose()
    End Sub
    ''' <summary>
    ''' Joins the device table to the frame interface table on dev_no = ref and filters by
    ''' deviceused and interface_type. It returns int_index, the second selected column, from the
    ''' first row only. If no row matches, the Integer default of 0 is returned.
    ''' </summary>
    Private Function fetch_indexfrom_frameiptable() As Integer
        Dim mycom As OleDbCommand
        Dim rs As OleDbDataReader
        Dim frame_ip_ind As Integer
        Dim getIndex As Integer
        mycom = New OleDbCommand("SELECT " & frdevtble & ".dev_name, " & friptble & ".int_index, " & friptble & ".int_name FROM " & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", con)
        mycom.Parameters.AddWithValue("?", If(deviceused, ""))
        mycom.Parameters.AddWithValue("?", If(interface_type, ""))
        rs = mycom.ExecuteReader
        If rs.HasRows Then
            rs.Read()
            frame_ip_ind = rs(1)
        End If
        rs.Close()
        getIndex = frame_ip_ind
        fetch_indexfrom_frameiptable = getIndex
    End Function
    ''' <summary>
    ''' Returns int_index from the first int_device row for deviceused, or 0 if there is none.
    ''' Unlike the other queries, this table name is fixed in the SQL text.
    ''' </summary>
    Private Function find_devind_from_intdevicetable() As Integer
        Dim mycom As OleDbCommand
        Dim dev_index As Integer
        mycom = New OleDbCommand("SELECT int_index from int_device where dev_name = ?  ", con)
        mycom.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim rs1 As OleDbDataReader
        rs1 = mycom.ExecuteReader()
        If rs1.HasRows Then
            rs1.Read()
            dev_index = rs1(0)
        End If
        rs1.Close()
        Dim getdevind As Integer
        getdevind = dev_index
        find_devind_from_intdevicetable = getdevind
    End Function
    Private Sub ConfigureDevice(ByVal routvbles As String(), ByVal strCmdTyped As String) ''-- Version 2 Added during the customization for Release1 , now used as Version3
        Dim rs1 As OleDbDataReader
        Dim rs2 As OleDbDataReader
        ''----May 16 2017
        If dev_used_ind = 3 And scmds(0) = "ip" And scmds(1) = "address" Then
            ifacetype = "ethernet0"
            interface_type = "ethernet0"
        End If
        ''---June22

        condtostore_usertypedcommands(strCmdTyped)
        Dim i As Integer
        Dim ip_addr As String
        Dim ipSubnetMask As String
        Dim redundant As Boolean
        Dim n As Integer
        Dim user_command() As String ''-----To store the commandtyped
        ' If routvbles is empty, n is -1 and both name loops are skipped.
        n = UBound(routvbles)
        Dim cmd_reply() As String
        ' cmd_reply holds the space-separated words of query_rec. The later uses of indices 1, 2
        ' and 3 assume that many words exist.
        cmd_reply = Split(query_rec)
        strCmdTyped = RTrim(strCmdTyped)
        ' user_command holds the words of the command itself, so UBound 1 means two words, such as
        ' "ip address".
        user_command = Split(strCmdTyped)
        Dim j As Integer
        ''----Update the ifacetype to routing variables for interface/subinterface/sub interface range commands
        If ifacetype <> "nill" Then
            For i = 0 To n
                If UBound(user_command) = 1 Then
                    If user_command(0) = "ip" And user_command(1) = "address" Then
                        If dev_used_ind = 2 Then
                            Exit For
                        Else
                            routvbles(i) = ifacetype & "_" & routvbles(i)
                        End If
                    Else
                        routvbles(i) = ifacetype & "_" & routvbles(i)
                    End If
                ElseIf UBound(user_command) > 1 Then
                    If user_command(0) = "no" And user_command(1) = "ip" And user_command(2) = "address" Then
                        If dev_used_ind = 2 Then
                            Exit For
                        Else
                            routvbles(i) = ifacetype & "_" & routvbles(i)
                        End If
                    Else
                        routvbles(i) = ifacetype & "_" & routvbles(i)
                    End If
                ElseIf UBound(user_command) = 0 Then
                    If user_command(0) = "description" Then
                        If dev_used_ind = 2 Then
                            Exit For
                        Else
                            routvbles(i) = ifacetype & "_" & routvbles(i)
                        End If
                    Else
                        routvbles(i) = ifacetype & "_" & routvbles(i)
                    End If
                Else
                    routvbles(i) = ifacetype & "_" & routvbles(i)
                End If
            Next
        End If
        ' These run after prefixing and receive only the command text.
        update_confvariable_trunkopmode(strCmdTyped)
        update_confvariable_trunkadmode(strCmdTyped)
        ' Runs after prefixing, so ifacetype "vlan1" and "line" give "vlan1_line", which is stored
        ' as "FastEthernet1_line". Only these three exact names are renamed.
        For i = 0 To n
            If routvbles(i) = "vlan1_line" Then
                routvbles(i) = "FastEthernet1_line"
            ElseIf routvbles(i) = "vlan1_prot" Then
                routvbles(i) = "FastEthernet1_prot"
            ElseIf routvbles(i) = "vlan1_shutdown" Then
                routvbles(i) = "FastEthernet1_shutdown"
            End If
        Next

        If UBound(user_command) = 1 Then
            If user_command(0) = "ip" And user_command(1) = "address" Then
                ip_addr = cmd_reply(2)
                ipSubnetMask = cmd_reply(3)
                redundant = check_iprepeat(ip_addr, deviceused, ifacetype)
                If redundant = True Then
                    response = "This address is already assigned.Please choose another Address"
                    Exit Sub
                Else
                    ' Only dev_used_ind 3 gets a rout_ipadd call; ip_swpc_populate runs for every
                    ' device type.
                    If dev_used_ind = 3 Then
                        rout_ipadd(ip_addr, ipSubnetMask, deviceused, ifacetype)
                    End If
                    ip_swpc_populate(ip_addr, ipSubnetMask)
                End If
            End If
        End If
        ' StrComp with CompareMethod.Text ignores case, but the whole trimmed command must match.
        If StrComp(strCmdTyped, "disconnect", CompareMethod.Text) = 0 Then
            update_confvariablefordisconnectcommand(strCmdTyped, n, routvbles, cmd_reply(1))
        End If
        ''---- This procedure updates the configuration variable for delete ipv6 unicast-routing command
        update_confvariableforipv6unicasting(strCmdTyped, routvbles)
        update_confvariablefor_ipcefcommand(strCmdTyped, routvbles)
        update_confvariablefor_noipaddressforloopbackinterface(strCmdTyped, n)
        ' Only the first matching branch runs; commands matching no branch go to the Else branch
        ' and update_otherconfiguredevicetable.
        If StrComp(strCmdTyped, "shutdown", CompareMethod.Text) = 0 Then
            update_confvariablefor_shutdown(strCmdTyped, n, routvbles)
        ElseIf StrComp(strCmdTyped, "no shutdown", CompareMethod.Text) = 0 Then
            update_confvariablefor_noshutdown(strCmdTyped, n, routvbles)
        ElseIf StrComp(strCmdTyped, "login", CompareMethod.Text) = 0 Or _
                StrComp(strCmdTyped, "ip routing", CompareMethod.Text) = 0 Or _
               StrComp(strCmdTyped, "ipx routing", CompareMethod.Text) = 0 Or _
               StrComp(strCmdTyped, "cdp run", CompareMethod.Text) = 0 Or _
                StrComp(strCmdTyped, "cdp advertise-v2", CompareMethod.Text) = 0 Or _
                StrComp(strCmdTyped, "vtp pruning", CompareMethod.Text) = 0 Or _
                StrComp(strCmdTyped, "snmp-server enable traps vtp", CompareMethod.Text) = 0 Or _
                StrComp(strCmdTyped, "switchport port-security", CompareMethod.Text) = 0 Or _
                StrComp(strCmdTyped, "interface loopback", CompareMethod.Text) = 0 Then
            update_confvariable_loginandothercommand(strCmdTyped, n, routvbles)
            ' "interface loopback" also gets the loopback-specific update after the shared one.
            If StrComp(strCmdTyped, "interface loopback", CompareMethod.Text) = 0 Then
                update_confvariablefor_loopbackinterface()
            End If
        ElseIf StrComp(strCmdTyped, "no switchport port-security", CompareMethod.Text) = 0 Then
            update_confvariablefor_noswitchportsecurity(routvbles)
        ElseIf StrComp(strCmdTyped, "no ip routing", CompareMethod.Text) = 0 Or _
                StrComp(strCmdTyped, "no ip domain-lookup", CompareMethod.Text) = 0 Or _
                StrComp(strCmdTyped, "no ipx routing", CompareMethod.Text) = 0 Or _
                StrComp(strCmdTyped, "no cdp run", CompareMethod.Text) = 0 Or _
                StrComp(strCmdTyped, "no cdp run", CompareMethod.Text) = 0 And ifacetype = "loopback0" Then
            update_confvariable_noiproutingandothercommand(n, routvbles)
        ElseIf StrComp(strCmdTyped, "no ip route", CompareMethod.Text) = 0 Or _
                StrComp(strCmdTyped, "no banner motd", CompareMethod.Text) = 0 Or _
                StrComp(strCmdTyped, "no ip address", CompareMethod.Text) = 0 Then
            update_confvariable_noiprouteandnobanner(n, routvbles, strCmdTyped)
        ElseIf StrComp(strCmdTyped, "switchport mode trunk", CompareMethod.Text) = 0 And ifacetype <> "nill" Then
            updateconfvariable_switchporttrunk(routvbles, n)
        ElseIf StrComp(strCmdTyped, "no switchport mode", CompareMethod.Text) = 0 And ifacetype <> "nill" Then
            ''----- Procedure for the configuration attribute updating for the 'no switchport mode' command
            updateconfvariable_noswitchportmode(routvbles, n)
        ElseIf StrComp(strCmdTyped, "switchport mode access", CompareMethod.Text) = 0 And ifacetype <> "nill" Then
            updateconfvariable_switchportmodeaccess(routvbles, n)
        Else
            ' cmd_reply(1) is the new name. A True result means the name is taken, and the routine
            ' returns before the generic update and the hostname read-back.
            If StrComp(strCmdTyped, "hostname", CompareMethod.Text) = 0 Then
                Dim rv As Boolean
                rv = update_hostname_configurevariable(cmd_reply(1))
                If rv = True Then
                    response = "this host name is already assigned"
                    Exit Sub
                End If
            End If
            ''-- Added while customizing V2 for Release1
            update_otherconfiguredevicetable(routvbles, n, strCmdTyped)
        End If
        ' These run after the chain for every command; the two range helpers check the command
        ' text themselves.
        updateconfvariablefor_switchportaccvlannum()
        updateconfvariablefor_switchportmodeaccess_intrange(strCmdTyped)
        updateconfvariablefor_switchportshutdown_intrange(strCmdTyped)

        ''We need to fetch the configured "hostname"for a device
        fetch_devicenamefor_assignedhostname(strCmdTyped)


    End Sub
    ''' <summary>
    ''' For "switchport mode access", visits each non-empty member ifacetype_range(ts2..ts3). For a
    ''' member such as "Fa0/1", it looks for the row "Fa0/1_trunk_admode". It sets that row and
    ''' "Fa0/1_trunk_opmode" to 'access' in the column whose name matches deviceused without regard
    ''' to case. The column name comes from the table schema, so the SQL uses the name as stored. If
    ''' ts2 &gt; ts3, nothing happens.
    ''' </summary>
    Private Sub updateconfvariablefor_switchportmodeaccess_intrange(ByVal strcmdtyped As String)
        Dim stradmodevble As String
        Dim stropmodevble As String
        Dim u As Integer
        Dim lname As String
        Dim mycom As OleDbCommand
        Dim da As OleDbDataAdapter
        Dim dt As DataTable = New DataTable()
        For u = ts2 To ts3
            If ifacetype_range(u) <> "" And StrComp(strcmdtyped, "switchport mode access", CompareMethod.Text) = 0 Then
                stradmodevble = ifacetype_range(u) & "_trunk_admode"
                stropmodevble = ifacetype_range(u) & "_trunk_opmode"
                da = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = ? ", con)
                da.SelectCommand.Parameters.AddWithValue("?", stradmodevble)
                ' Rows from earlier members are cleared before each Fill, so only this member's
                ' row can let the loop below run.
                dt.Rows.Clear()
                da.Fill(dt)
                For Each dr As DataRow In dt.Rows
                    For Each col As DataColumn In dt.Columns
                        If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            lname = col.ColumnName
                            mycom = New OleDbCommand("UPDATE  " & rvblestble & " SET " & lname & " = 'access' where Config_Variable = ? ", con)
                            mycom.Parameters.AddWithValue("?", stradmodevble)
                            mycom.ExecuteNonQuery()
                            mycom = New OleDbCommand("UPDATE  " & rvblestble & " SET " & lname & " = 'access' where Config_Variable = ? ", con)
                            mycom.Parameters.AddWithValue("?", stropmodevble)
                            mycom.ExecuteNonQuery()
                            Exit For
                        End If
                    Next
                    ' Only the first returned row is examined. If no column matches deviceused,
                    ' nothing is written for this member.
                    Exit For
                Next
            End If
        Next
        dt.Rows.Clear()
    End Sub
    ''' <summary>
    ''' For "no shutdown" on an interface range, sets each member's _line, _prot and _shutdown
    ''' variables to 'up' in the device's column. Only the _line row's existence is checked. An
    ''' UPDATE whose Config_Variable matches no row changes nothing.
    ''' </summary>
    Private Sub updateconfvariablefor_switchportshutdown_intrange(ByVal strcmdtyped As String)
        Dim rname As String
        Dim strlinevble As String
        Dim strprotvble As String
        Dim strshutdownvble As String
        Dim u As Integer
        Dim lname As String
        Dim mycom As OleDbCommand
        Dim da As OleDbDataAdapter
        Dim dt As DataTable = New DataTable()
        For u = ts2 To ts3
            If ifacetype_range(u) <> "" And StrComp(strcmdtyped, "no shutdown", CompareMethod.Text) = 0 Then
                strlinevble = ifacetype_range(u) & "_line"
                strprotvble = ifacetype_range(u) & "_prot"
                strshutdownvble = ifacetype_range(u) & "_shutdown"
                da = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = ? ", con)
                da.SelectCommand.Parameters.AddWithValue("?", strlinevble)
                ' Clears rows from the previous member so that this Fill alone decides whether the
                ' loop runs; the columns from the first Fill are kept.
                dt.Rows.Clear()
                da.Fill(dt)
                For Each dr As DataRow In dt.Rows
                    For Each col As DataColumn In dt.Columns
                        If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            lname = col.ColumnName
                            mycom = New OleDbCommand("UPDATE  " & rvblestble & " SET " & lname & " = 'up' where Config_Variable = ? ", con)
                            mycom.Parameters.AddWithValue("?", strlinevble)
                            mycom.ExecuteNonQuery()
                            mycom = New OleDbCommand("UPDATE  " & rvblestble & " SET " & lname & " = 'up' where Config_Variable = ? ", con)
                            mycom.Parameters.AddWithValue("?", strprotvble)
                            mycom.ExecuteNonQuery()
                            mycom = New OleDbCommand("UPDATE  " & rvblestble & " SET " & lname & " = 'up' where Config_Variable = ? ", con)
                            mycom.Parameters.AddWithValue("?", strshutdownvble)
                            mycom.ExecuteNonQuery()
                            Exit For
                        End If
                    Next
                    Exit For
                Next
            End If
        Next
        dt.Rows.Clear()
    End Sub
    ''' <summary>
    ''' Appends "&lt;deviceused&gt;&lt;prompt&gt;&lt;ifacetype&gt;#&lt;command&gt;" to the
    ''' transcript. For listed commands it adds arguments taken from query_rec: "speed 100" logs
    ''' "speed 100", "ip address" adds words 2 and 3, and the switchport forms add word 3, such as
    ''' the 10 in "switchport access vlan 10".
    ''' </summary>
    Private Sub condtostore_usertypedcommands(ByVal strcmdtyped As String)
        ''----this routine is to store the commandstyped by the user in a variable
        Dim cmd_reply() As String
        Dim cmd_typed As String
        cmd_reply = Split(query_rec)
        ' strcmdtyped is passed ByVal, so trimming here does not change the caller's copy.
        strcmdtyped = Trim(strcmdtyped)
        If strcmdtyped = "ip address" Then
            cmd_typed = strcmdtyped & " " & cmd_reply(2) & " " & cmd_reply(3)
            strconsoleres1 = strconsoleres1 & vbCrLf & deviceused & prompt & ifacetype & "#" & cmd_typed
        ElseIf strcmdtyped = "duplex" Then
            cmd_typed = strcmdtyped & " " & cmd_reply(1)
            strconsoleres1 = strconsoleres1 & vbCrLf & deviceused & prompt & ifacetype & "#" & cmd_typed
        ElseIf strcmdtyped = "speed" Then
            cmd_typed = strcmdtyped & " " & cmd_reply(1)
            strconsoleres1 = strconsoleres1 & vbCrLf & deviceused & prompt & ifacetype & "#" & cmd_typed
        ElseIf strcmdtyped = "switchport access vlan" Then
            cmd_typed = strcmdtyped & " " & cmd_reply(3)
            strconsoleres1 = strconsoleres1 & vbCrLf & deviceused & prompt & ifacetype & "#" & cmd_typed
        ElseIf strcmdtyped = "switchport port-security maximum" Then
            cmd_typed = strcmdtyped & " " & cmd_reply(3)
            strconsoleres1 = strconsoleres1 & vbCrLf & deviceused & prompt & ifacetype & "#" & cmd_typed
        ElseIf strcmdtyped = "switchport trunk encapsulation" Then
            cmd_typed = strcmdtyped & " " & cmd_reply(3)
            strconsoleres1 = strconsoleres1 & vbCrLf & deviceused & prompt & ifacetype & "#" & cmd_typed
        Else
            strconsoleres1 = strconsoleres1 & vbCrLf & deviceused & prompt & ifacetype & "#" & strcmdtyped
        End If
    End Sub
    ''' <summary>
    ''' After a hostname command, reads the 'hostname' variable row and copies the value in the
    ''' column matching deviceused into device. Only the first row is read, and device is left
    ''' unchanged when no row or column matches.
    ''' </summary>
    Private Sub fetch_devicenamefor_assignedhostname(ByVal strCmdTyped As String)
        Dim da As OleDbDataAdapter
        Dim dt As DataTable = New DataTable()
        If StrComp(strCmdTyped, "hostname", CompareMethod.Text) = 0 Then
            da = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'hostname' ", con)
            da.Fill(dt)
            For Each dr As DataRow In dt.Rows
                For Each col As DataColumn In dt.Columns
                    If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        device = dr(col)
                        Exit For
                    End If
                Next
                Exit For
            Next
        End If
        dt.Rows.Clear()
    End Sub
End Module
