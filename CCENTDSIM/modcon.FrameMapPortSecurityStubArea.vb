' Turns tokenized configuration commands typed into a simulated device prompt into SQL statements
' on the shared OleDb connection `con`, keeping frame map, port security, static MAC and OSPF area
' settings in database tables. Each routine reads module-level state set by the command parser
' (`deviceused`, `prompt`, `scmds`, `query_rec`, `int_port`, `subint_num`) and reports user-facing
' errors by assigning `response` rather than by throwing. The database commands use OleDb `?`
' placeholders, which bind by position, so the order of `AddWithValue` calls must match the order
' of the placeholders; the `@` names are only labels. Settings rows are tied to their device or
' interface through a numeric `ref` column that each routine looks up or receives first.
Imports System.Data.OleDb

Partial Friend Module modcon

    ''' <summary>
    ''' Saves one frame map command either as an update to the current subinterface's row or as a
    ''' new row for the physical interface, depending on the prompt. The interface index is resolved
    ''' first because every statement below keys on it.
    ''' </summary>
    Private Sub frame_map_insert(ByVal frame_query As String)
        Dim frref As Integer
        Dim reader As OleDbDataReader

        Dim frame_map_string() As String
        Dim frame_map_sel_Query, frame_map_insert_Query As String
        Dim frame_map_subcom As OleDbCommand

        ' Joins device rows to interface rows to find the index of the named interface on the
        ' current device.
        frame_map_sel_Query = "SELECT " + frdevtble + ".dev_name, " +
                  friptble + ".int_index, " + friptble + ".int_name " +
                  "FROM " + frdevtble + " INNER JOIN " + friptble + " ON " +
                  frdevtble + ".dev_no = " + friptble + ".ref where " +
                  frdevtble + ".dev_name = ? and " +
                  friptble + ".int_name = ? "

        frame_map_subcom = New OleDbCommand(frame_map_sel_Query, con)
        ' `If(x, "")` binds an empty string instead of Nothing when the shared name has not been
        ' set.
        frame_map_subcom.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        frame_map_subcom.Parameters.AddWithValue("@int_name", If(interface_type, ""))
        reader = frame_map_subcom.ExecuteReader()
        ' When no interface matches, `frref` keeps its default of 0, and the statements below then
        ' target `ref = 0`.
        If reader.HasRows Then
            reader.read()
            ' Column 1 of the SELECT list is `int_index`, which becomes the `ref` of the map rows.
            frref = reader.Item(1)
        End If
        reader.Close()


        Dim count_end, dlci_num As Integer
        ' `Split` with no delimiter breaks on spaces. Token 2 is the protocol, token 3 the
        ' destination address, token 4 the DLCI, and any later tokens are options.
        frame_map_string = Split(frame_query)
        ' `count_end` is the highest index, so a five-token command gives 4 and each extra option
        ' adds 1.
        count_end = UBound(frame_map_string)
        ' `CInt` throws if token 4 is not numeric, and the index throws with fewer than five
        ' tokens; both happen before the prompt is checked.
        dlci_num = CInt(frame_map_string(4))
        ' Only these two prompts do anything; at any other prompt the command is silently ignored.
        If prompt = "(config-subif)#" Then
            If subint_num = "" Then
                response = "Please create the suninterface fiirst"
            Else
                ' Counts other than 4, 5 or 6 fall through with no update and no message.
                If count_end = 4 Then
                    ' The DLCI is written as a quoted literal, so the column receives text. The
                    ' row is found by interface index and subinterface number, not inserted.
                    frame_map_insert_Query = "UPDATE " + frmaptble + " SET protocol_name = ?, dest_ipadd = ?" +
                                             ",dlci_num = '" + CStr(dlci_num) + "',broadcast = 0 " +
                                             ",frame_type = 'NA' where ref = " + CStr(frref) +
                                             " and subint_num = " + "? "
                    frame_map_subcom = New OleDbCommand(frame_map_insert_Query, con)
                    frame_map_subcom.Parameters.AddWithValue("@protocol_name", frame_map_string(2))
                    frame_map_subcom.Parameters.AddWithValue("@dest_ipadd", frame_map_string(3))
                    frame_map_subcom.Parameters.AddWithValue("@subint_num", subint_num)
                    frame_map_subcom.ExecuteNonQuery()
                ElseIf count_end = 5 Then
                    ' The option tokens are read from `scmds` rather than `frame_map_string`, so
                    ' `scmds` must hold the same command split the same way. For example, six
                    ' tokens ending in "broadcast" give `count_end` 5 and a broadcast flag of 1.
                    If scmds(5) = "broadcast" Then
                        frame_map_insert_Query = "UPDATE " + frmaptble + " SET protocol_name = ?, dest_ipadd = ?" +
                                                 ",dlci_num = '" + CStr(dlci_num) + "',broadcast = 1 " +
                                                 ",frame_type = 'NA' where ref = " + CStr(frref) +
                                                 " and subint_num = " + "? "
                        frame_map_subcom = New OleDbCommand(frame_map_insert_Query, con)
                        frame_map_subcom.Parameters.AddWithValue("@protocol_name", frame_map_string(2))
                        frame_map_subcom.Parameters.AddWithValue("@dest_ipadd", frame_map_string(3))
                        frame_map_subcom.Parameters.AddWithValue("@subint_num", subint_num)
                        frame_map_subcom.ExecuteNonQuery()
                    Else
                        ' A single option that is not "broadcast" is treated as the frame type,
                        ' with the broadcast flag cleared.
                        frame_map_insert_Query = "UPDATE " + frmaptble + " SET protocol_name = ?, dest_ipadd = ?" +
                                                 ",dlci_num = '" + CStr(dlci_num) + "',broadcast = 0 " +
                                                 ",frame_type = ? where ref = " + CStr(frref) +
                                                 " and subint_num = " + "? "
                        frame_map_subcom = New OleDbCommand(frame_map_insert_Query, con)
                        frame_map_subcom.Parameters.AddWithValue("@protocol_name", frame_map_string(2))
                        frame_map_subcom.Parameters.AddWithValue("@dest_ipadd", frame_map_string(3))
                        frame_map_subcom.Parameters.AddWithValue("@frame_type", scmds(5))
                        frame_map_subcom.Parameters.AddWithValue("@subint_num", subint_num)
                        frame_map_subcom.ExecuteNonQuery()
                    End If
                ElseIf count_end = 6 Then
                    ' With seven tokens, token 5 is taken as the broadcast option without checking
                    ' its text, and token 6 becomes the frame type.
                    frame_map_insert_Query = "UPDATE " + frmaptble + " SET protocol_name = ?, dest_ipadd = ?" +
                                             ",dlci_num = '" + CStr(dlci_num) + "',broadcast = 1 " +
                                             ",frame_type = ? where ref = " + CStr(frref) +
                                             " and subint_num = " + "? "
                    frame_map_subcom = New OleDbCommand(frame_map_insert_Query, con)
                    frame_map_subcom.Parameters.AddWithValue("@protocol_name", frame_map_string(2))
                    frame_map_subcom.Parameters.AddWithValue("@dest_ipadd", frame_map_string(3))
                    frame_map_subcom.Parameters.AddWithValue("@frame_type", scmds(6))
                    frame_map_subcom.Parameters.AddWithValue("@subint_num", subint_num)
                    frame_map_subcom.ExecuteNonQuery()
                End If
            End If
        ElseIf prompt = "(config-if)#" Then
            ' Lists the DLCIs already mapped on this interface so that a duplicate can be refused
            ' before inserting.
            frame_map_sel_Query = "SELECT " + frmaptble + ".dlci_num FROM (" +
                     frdevtble + " INNER JOIN " + friptble + " ON " +
                     frdevtble + ".dev_no = " + friptble + ".ref) INNER JOIN " + frmaptble + " ON " + friptble +
                      ".int_index = " + frmaptble + ".ref where " +
                     frdevtble + ".dev_name = ? and " +
                    friptble + ".int_name = ? "

            frame_map_subcom = New OleDbCommand(frame_map_sel_Query, con)
            frame_map_subcom.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            ' This filter uses `ifacetype`, while `frref` above was resolved from
            ' `interface_type`.
            frame_map_subcom.Parameters.AddWithValue("@int_name", If(ifacetype, ""))
            reader = frame_map_subcom.ExecuteReader()
            While reader.Read()
                ' The stored DLCI text is compared with the integer through Visual Basic's loose
                ' comparison, so a stored "102" matches 102.
                If reader.Item(0) = dlci_num Then
                    response = "This DLCI number has been assigned,Please choose another DLCI number"
                    ' The reader is closed before leaving early because an open reader keeps the
                    ' connection busy for the next command.
                    reader.Close()
                    Exit Sub
                End If
            End While
            reader.Close()
            If count_end = 4 Then
                ' Interface-level maps use -1 and 'NA' for the subinterface fields. The `ref`
                ' value is inserted as a quoted literal.
                frame_map_insert_Query = "INSERT INTO " + frmaptble +
                                         " (subint_num,subint_ip,subint_mask,protocol_name,dest_ipadd,dlci_num,broadcast,frame_type,ref)"
                frame_map_insert_Query = frame_map_insert_Query + " VALUES (-1,'NA','NA', ?, ?,'" +
                                         CStr(dlci_num) + "',0,'NA','" + CStr(frref) + "')"

                frame_map_subcom = New OleDbCommand(frame_map_insert_Query, con)
                frame_map_subcom.Parameters.AddWithValue("@protocol_name", frame_map_string(2))
                frame_map_subcom.Parameters.AddWithValue("@dest_ipadd", frame_map_string(3))
                frame_map_subcom.ExecuteNonQuery()
            ElseIf count_end = 5 Then
                ' The same option rules as in the subinterface branch apply here, with an INSERT
                ' in place of an UPDATE.
                If scmds(5) = "broadcast" Then
                    frame_map_insert_Query = "INSERT INTO " + frmaptble +
                                           " (subint_num,subint_ip,subint_mask,protocol_name,dest_ipadd,dlci_num,broadcast,frame_type,ref)"
                    frame_map_insert_Query = frame_map_insert_Query + " VALUES (-1,'NA','NA', ?, ?,'" +
                                             CStr(dlci_num) + "',1,'NA','" + CStr(frref) + "')"

                    frame_map_subcom = New OleDbCommand(frame_map_insert_Query, con)
                    frame_map_subcom.Parameters.AddWithValue("@protocol_name", frame_map_string(2))
                    frame_map_subcom.Parameters.AddWithValue("@dest_ipadd", frame_map_string(3))
                    frame_map_subcom.ExecuteNonQuery()
                Else
                    frame_map_insert_Query = "INSERT INTO " + frmaptble +
                                           " (subint_num,subint_ip,subint_mask,protocol_name,dest_ipadd,dlci_num,broadcast,frame_type,ref)"
                    frame_map_insert_Query = frame_map_insert_Query + " VALUES (-1,'NA','NA', ?, ?,'" +
                                             CStr(dlci_num) + "',0,?,'" + CStr(frref) + "')"

                    frame_map_subcom = New OleDbCommand(frame_map_insert_Query, con)
                    frame_map_subcom.Parameters.AddWithValue("@protocol_name", frame_map_string(2))
                    frame_map_subcom.Parameters.AddWithValue("@dest_ipadd", frame_map_string(3))
                    frame_map_subcom.Parameters.AddWithValue("@frame_type", scmds(5))
                    frame_map_subcom.ExecuteNonQuery()
                End If
            ElseIf count_end = 6 Then
                frame_map_insert_Query = "INSERT INTO " + frmaptble +
                                         " (subint_num,subint_ip,subint_mask,protocol_name,dest_ipadd,dlci_num,broadcast,frame_type,ref)"
                frame_map_insert_Query = frame_map_insert_Query + " VALUES (-1,'NA','NA', ?, ?,'" +
                                             CStr(dlci_num) + "',1,?,'" + CStr(frref) + "')"

                frame_map_subcom = New OleDbCommand(frame_map_insert_Query, con)
                frame_map_subcom.Parameters.AddWithValue("@protocol_name", frame_map_string(2))
                frame_map_subcom.Parameters.AddWithValue("@dest_ipadd", frame_map_string(3))
                frame_map_subcom.Parameters.AddWithValue("@frame_type", scmds(6))
                frame_map_subcom.ExecuteNonQuery()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Records one port security setting for the current switch port. Each recognised command form
    ''' writes a single column, inserting the row if none exists for this device and port, or
    ''' updating it otherwise. Unmatched forms do nothing.
    ''' </summary>
    Public Sub portsec_mac_add(ByVal maccmd As String)
        Dim maccmds() As String
        Dim insertcmd, updatecmd As String
        Dim macinsertcmd_port_security1 As OleDbCommand

        Dim devnum As Integer
        Dim t_portnum As String
        ' The device number becomes the `ref` that groups rows by switch, and it is concatenated
        ' into every statement below.
        devnum = functoret_switchdevind()

        maccmds = Split(maccmd, " ")
        ' The port is taken from module state, not from the command text.
        t_portnum = int_port
        ' The two-token form enables port security; the longer forms below set individual options.
        If maccmds(0) = "switchport" And maccmds(1) = "port-security" And UBound(maccmds) = 1 Then
            ' This check and the branches below look up the same device and port pair, so a port
            ' ends with one row whose columns are filled in over several commands.
            If check_portsecuritydetails_exists(devnum) = False Then
                ' `CStr(True)` puts the literal text `True` into the SQL as the boolean value.
                insertcmd = "INSERT INTO port_security (port,port_security,ref) VALUES (?," +
                                       CStr(True) + "," + CStr(devnum) + ")"
                macinsertcmd_port_security1 = New OleDbCommand(insertcmd, con)
                macinsertcmd_port_security1.Parameters.AddWithValue("@port", If(t_portnum, ""))
                macinsertcmd_port_security1.ExecuteNonQuery()
            Else
                ' The port is bound twice, once for SET and once for WHERE, and the parameters
                ' must be added in that order.
                updatecmd = "update port_security set port=?" +
                    ",port_security=True where ref=" + CStr(devnum) + " and port=?"
                macinsertcmd_port_security1 = New OleDbCommand(updatecmd, con)
                macinsertcmd_port_security1.Parameters.AddWithValue("@port", If(t_portnum, ""))
                macinsertcmd_port_security1.Parameters.AddWithValue("@port_key", If(t_portnum, ""))
                macinsertcmd_port_security1.ExecuteNonQuery()
            End If
        ElseIf maccmds(0) = "switchport" And maccmds(1) = "port-security" And maccmds(2) = "violation" And UBound(maccmds) = 3 Then
            If check_portsecuritydetails_exists(devnum) = False Then
                insertcmd = "INSERT INTO port_security (port,violation_mode,ref) VALUES (?,?," +
                                       CStr(devnum) + ")"
                macinsertcmd_port_security1 = New OleDbCommand(insertcmd, con)
                macinsertcmd_port_security1.Parameters.AddWithValue("@port", If(t_portnum, ""))
                macinsertcmd_port_security1.Parameters.AddWithValue("@violation_mode", maccmds(3))
                macinsertcmd_port_security1.ExecuteNonQuery()
            Else
                updatecmd = "update port_security set port=?" +
                    ",violation_mode=? where ref=" + CStr(devnum) + " and port=?"
                macinsertcmd_port_security1 = New OleDbCommand(updatecmd, con)
                macinsertcmd_port_security1.Parameters.AddWithValue("@port", If(t_portnum, ""))
                macinsertcmd_port_security1.Parameters.AddWithValue("@violation_mode", maccmds(3))
                macinsertcmd_port_security1.Parameters.AddWithValue("@port_key", If(t_portnum, ""))
                macinsertcmd_port_security1.ExecuteNonQuery()
            End If
        ElseIf maccmds(0) = "switchport" And maccmds(1) = "port-security" And maccmds(2) = "mac-address" And UBound(maccmds) = 3 Then
            If check_portsecuritydetails_exists(devnum) = False Then
                insertcmd = "INSERT INTO port_security (port,mac_addr,ref) VALUES (?,?," +
                                       CStr(devnum) + ")"
                macinsertcmd_port_security1 = New OleDbCommand(insertcmd, con)
                macinsertcmd_port_security1.Parameters.AddWithValue("@port", If(t_portnum, ""))
                macinsertcmd_port_security1.Parameters.AddWithValue("@mac_addr", maccmds(3))
                macinsertcmd_port_security1.ExecuteNonQuery()
            Else
                updatecmd = "update port_security set port=?" +
                    ",mac_addr=? where ref=" + CStr(devnum) + " and port=?"
                macinsertcmd_port_security1 = New OleDbCommand(updatecmd, con)
                macinsertcmd_port_security1.Parameters.AddWithValue("@port", If(t_portnum, ""))
                macinsertcmd_port_security1.Parameters.AddWithValue("@mac_addr", maccmds(3))
                macinsertcmd_port_security1.Parameters.AddWithValue("@port_key", If(t_portnum, ""))
                macinsertcmd_port_security1.ExecuteNonQuery()
            End If
        ElseIf maccmds(0) = "switchport" And maccmds(1) = "port-security" And maccmds(2) = "maximum" And UBound(maccmds) = 3 Then
            If check_portsecuritydetails_exists(devnum) = False Then
                insertcmd = "INSERT INTO port_security (port,max_macaddr,ref) VALUES (?,?," +
                                       CStr(devnum) + ")"
                macinsertcmd_port_security1 = New OleDbCommand(insertcmd, con)
                macinsertcmd_port_security1.Parameters.AddWithValue("@port", If(t_portnum, ""))
                macinsertcmd_port_security1.Parameters.AddWithValue("@max_macaddr", maccmds(3))
                macinsertcmd_port_security1.ExecuteNonQuery()
            Else
                updatecmd = "update port_security set port=?" +
                    ",max_macaddr=? where ref=" + CStr(devnum) + " and port=?"
                macinsertcmd_port_security1 = New OleDbCommand(updatecmd, con)
                macinsertcmd_port_security1.Parameters.AddWithValue("@port", If(t_portnum, ""))
                macinsertcmd_port_security1.Parameters.AddWithValue("@max_macaddr", maccmds(3))
                macinsertcmd_port_security1.Parameters.AddWithValue("@port_key", If(t_portnum, ""))
                macinsertcmd_port_security1.ExecuteNonQuery()
            End If
        ElseIf maccmds(0) = "switchport" And maccmds(1) = "port-security" And maccmds(2) = "mac-address" AndAlso UBound(maccmds) = 4 AndAlso maccmds(3) = "sticky" Then
            If check_portsecuritydetails_exists(devnum) = False Then
                insertcmd = "INSERT INTO port_security (port,sticky_macaddr,ref) VALUES (?,?," +
                                       CStr(devnum) + ")"
                macinsertcmd_port_security1 = New OleDbCommand(insertcmd, con)
                macinsertcmd_port_security1.Parameters.AddWithValue("@port", If(t_portnum, ""))
                macinsertcmd_port_security1.Parameters.AddWithValue("@sticky_macaddr", maccmds(4))
                macinsertcmd_port_security1.ExecuteNonQuery()
            Else
                updatecmd = "update port_security set port=?" +
                    ",sticky_macaddr=? where ref=" + CStr(devnum) + " and port=?"
                macinsertcmd_port_security1 = New OleDbCommand(updatecmd, con)
                macinsertcmd_port_security1.Parameters.AddWithValue("@port", If(t_portnum, ""))
                macinsertcmd_port_security1.Parameters.AddWithValue("@sticky_macaddr", maccmds(4))
                macinsertcmd_port_security1.Parameters.AddWithValue("@port_key", If(t_portnum, ""))
                macinsertcmd_port_security1.ExecuteNonQuery()
            End If
        ElseIf maccmds(0) = "switchport" And maccmds(1) = "port-security" And maccmds(2) = "aging" AndAlso UBound(maccmds) = 4 AndAlso maccmds(3) = "time" Then
            If check_portsecuritydetails_exists(devnum) = False Then
                insertcmd = "INSERT INTO port_security (port,aging_time,ref) VALUES (?,?," +
                                       CStr(devnum) + ")"
                macinsertcmd_port_security1 = New OleDbCommand(insertcmd, con)
                macinsertcmd_port_security1.Parameters.AddWithValue("@port", If(t_portnum, ""))
                macinsertcmd_port_security1.Parameters.AddWithValue("@aging_time", maccmds(4))
                macinsertcmd_port_security1.ExecuteNonQuery()
            Else
                updatecmd = "update port_security set port=?" +
                    ",aging_time =? where ref=" + CStr(devnum) + " and port=?"
                macinsertcmd_port_security1 = New OleDbCommand(updatecmd, con)
                macinsertcmd_port_security1.Parameters.AddWithValue("@port", If(t_portnum, ""))
                macinsertcmd_port_security1.Parameters.AddWithValue("@aging_time", maccmds(4))
                macinsertcmd_port_security1.Parameters.AddWithValue("@port_key", If(t_portnum, ""))
                macinsertcmd_port_security1.ExecuteNonQuery()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True when a `port_security` row exists for this device number and the module-level
    ''' `int_port`. The callers rely on this to choose INSERT or UPDATE.
    ''' </summary>
    Private Function check_portsecuritydetails_exists(ByVal intdevnum As Integer) As Boolean
        Dim check_portsec_select_query As String
        Dim reader As OleDbDataReader
        Dim check_portsec_command As OleDbCommand

        check_portsec_select_query = "select * from port_security where ref=" & intdevnum & " and port =?"
        check_portsec_command = New OleDbCommand(check_portsec_select_query, con)
        check_portsec_command.Parameters.AddWithValue("@port", If(int_port, ""))
        reader = check_portsec_command.ExecuteReader
        ' Only whether rows exist matters; the columns are never read.
        If reader.HasRows Then
            check_portsecuritydetails_exists = True
        Else
            check_portsecuritydetails_exists = False
        End If
        reader.Close()
    End Function

    ''' <summary>
    ''' Adds one static MAC entry by token position: token 2 is the address, token 4 the VLAN, and
    ''' token 7 the port. The command therefore needs at least eight tokens, or the indexing throws.
    ''' </summary>
    Private Sub mac_add(ByVal maccmd As String)
        Dim maccmds() As String
        Dim vlanmacid As Integer
        Dim macaddr As String
        Dim ports As String
        Dim macinsertcmd As OleDbCommand

        maccmds = Split(maccmd, " ")
        macaddr = maccmds(2)
        ' `CInt` throws on a non-numeric VLAN token. For example, a token 4 of "10" stores VLAN
        ' 10.
        vlanmacid = CInt(maccmds(4))
        ports = maccmds(7)

        Dim sql_query_string As String
        ' The VLAN is concatenated as an already-converted Integer, while the address and port are
        ' bound, in that order.
        sql_query_string = "INSERT INTO mac_addr (vla_num,mac_addr,type,ports) VALUES (" & vlanmacid & ", ?,'static',?)"
        macinsertcmd = New OleDbCommand(sql_query_string, con)
        macinsertcmd.Parameters.AddWithValue("@mac_addr", macaddr)
        macinsertcmd.Parameters.AddWithValue("@ports", ports)
        macinsertcmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Dispatches on the second token: erase, memory or terminal. Any other word does nothing.
    ''' </summary>
    Private Sub condfor_writecommand()
        Dim config_write_mod_com As String
        If scmds(1) = "erase" Then
            ' The erase routine is given the fixed target name rather than the typed token.
            config_write_mod_com = "startup-config"
            fnerase(config_write_mod_com)
        ElseIf scmds(1) = "memory" Then
            ' The device category is set from the device index before the copy runs. Indexes other
            ' than 1 and 2 leave the previous category in place.
            If dev_used_ind = 1 Then
                device_cat = "Router"
            ElseIf dev_used_ind = 2 Then
                device_cat = "Switch"
            End If
            fncopy()
        ElseIf scmds(1) = "terminal" Then
            ' The first two tokens are rejoined with a single space and passed on as a show
            ' command.
            config_write_mod_com = scmds(0) + " " + scmds(1)
            showcmddisplay(config_write_mod_com)
        End If
    End Sub
    ''' <summary>
    ''' Handles area commands: a virtual link or a stub setting for the area number in token 1. The
    ''' result message goes into `response`.
    ''' </summary>
    Private Sub condfor_areacommand()
        Dim area_cmds() As String
        Dim dev_area_id As Integer
        ' Parses `query_rec` but tests keywords in `scmds`, so both must hold the same command
        ' with the same token positions.
        area_cmds = Split(query_rec, " ")

        ' This assigns the module-level `area_id`, so the value stays visible after this call.
        ' `CInt` throws on a non-numeric area.
        area_id = CInt(area_cmds(1))
        If scmds(2) = "virtual-link" Then
            ' The fourth token is the router id, an address, and is passed on as typed.
            response = virtual_link_check(area_id, area_cmds(3))
        ElseIf scmds(2) = "stub" Then
            ' With exactly three tokens the area becomes plain stub ("S"). A fourth token of
            ' "no-summary" gives "T", and any other fourth token changes nothing.
            If UBound(area_cmds) = 2 Then
                response = stub_area_enable(area_id, "S")
            ElseIf scmds(3) = "no-summary" Then
                response = stub_area_enable(area_id, "T")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Marks an OSPF area as stub type, both on this device's own interface rows and on rows where
    ''' this device is named as the next hop. The backbone area is refused with a message.
    ''' </summary>
    Private Function stub_area_enable(ByVal area_id As Integer, ByVal area_type As String) As String
        Dim stub_update_query As String
        Dim stub_update_specque, stub_update_next_hop_query As String
        Dim stub_subcom As OleDbCommand
        Dim int_dev_no As Integer
        Dim reader As OleDbDataReader

        ' For example, `area 0 stub` returns the refusal text and leaves the table unchanged.
        If area_id = 0 Then
            stub_area_enable = "Backbone area(Area 0) cannot be set as stub type"
        Else
            stub_update_query = "SELECT [" + rdevtble + "].[dev_no] FROM " & rdevtble & " where [" + rdevtble + "].[dev_name] = ? "
            stub_subcom = New OleDbCommand(stub_update_query, con)
            stub_subcom.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            reader = stub_subcom.ExecuteReader()

            ' If the device name is not found, `int_dev_no` stays 0 and the first update then
            ' matches rows with `ref = 0`.
            If reader.HasRows Then
                reader.Read()
                int_dev_no = reader.Item(0)
            End If
            reader.Close()

            ' `area_type` and the area number are concatenated directly. The only callers shown
            ' pass "S" or "T" and an Integer.
            stub_update_specque = "UPDATE " + osiptbl + " SET  int_area_type  = '" + area_type + "' where int_area_num = " + CStr(area_id) + " and ref = " + CStr(int_dev_no)
            stub_subcom = New OleDbCommand(stub_update_specque, con)
            stub_subcom.ExecuteNonQuery()

            ' Neighbour rows are matched by device name rather than by `dev_no`, so the lookup
            ' above does not affect this update.
            stub_update_next_hop_query = "UPDATE " + osiptbl + " SET  nxt_int_area_type  = '" + area_type + "' where nxt_int_area_num = " + CStr(area_id) + " and next_hop_devname = ?"
            stub_subcom = New OleDbCommand(stub_update_next_hop_query, con)
            stub_subcom.Parameters.AddWithValue("@next_hop_devname", If(deviceused, ""))
            ' After a successful update no return value is assigned, so the function returns
            ' Nothing and the caller's `response` becomes Nothing.
            stub_subcom.ExecuteNonQuery()
        End If
    End Function
End Module
