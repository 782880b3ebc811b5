' Removes a subinterface's stored records and clears the peer's references to it, decides whether
' an interface is configured enough, reads a device's VTP mode, and builds the reply text for IPv6
' ping and MPLS ping. All routines share the module's open connection con and module-level state
' such as deviceused, interface_type, subint_num, query_rec, des_ip, response and ping_success.
' The MPLS ping runs in a fixed order: checkforipv4_mplsping takes des_ip from the query and fills
' source_dev_int. It then resets all_paths before find_src_dev_category and path_find run, and
' mplsenabled_forallpaths reads the resulting all_paths. The condtocheck routines call a check
' function first and only then write response from its result and des_ip.
Imports System.IO
Imports System.Management
Imports System.Data.OleDb
Imports System.Math
Imports AxAcroPDFLib

Partial Module modcon
#Region "frame_subinterface"
    ''' <summary>
    ''' Deletes the subinterface named by interface_type and subint_num on deviceused. It removes
    ''' the map entry and the address rows in three tables, then resets the peer interface's
    ''' next-hop fields to 'UA', and it leaves subint_num at -1.
    ''' </summary>
    Public Sub frame_subint_insert()

        Dim cmdnoofreprecEIverbles As OleDbCommand
        Dim Drnoofreprecddiworkflow As OleDbDataReader
        Dim devno As Integer
        Dim strbatchcmdforfrnoen4 As String
        Dim refno As Integer
        Dim batchcmdforcheckmap As String
        Dim sqlcmdforcheckmap As String

        Dim next_hopintname As String = ""
        Dim next_hopdevname As String = ""
        Dim str_inter As String

        ' Column 0 of the device row is read as its dev_no, which the address tables use as their
        ' ref. If no row matches, devno keeps its default of 0.
        cmdnoofreprecEIverbles = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmdnoofreprecEIverbles.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        Drnoofreprecddiworkflow = cmdnoofreprecEIverbles.ExecuteReader()
        If Drnoofreprecddiworkflow.HasRows = True Then
            Drnoofreprecddiworkflow.Read()
            devno = Drnoofreprecddiworkflow(0)
        End If
        Drnoofreprecddiworkflow.Close()

        ' Column 1 of this join is int_index, which map rows use as their ref, so refno limits the
        ' map delete below to this interface.
        strbatchcmdforfrnoen4 = "SELECT " & frdevtble & ".dev_name, " & friptble & ".int_index, " & friptble & ".int_name " & _
                                "FROM " & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref " & _
                                "where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? "

        cmdnoofreprecEIverbles = New OleDbCommand(strbatchcmdforfrnoen4, con)
        cmdnoofreprecEIverbles.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        cmdnoofreprecEIverbles.Parameters.AddWithValue("@int_name", If(interface_type, ""))
        Drnoofreprecddiworkflow = cmdnoofreprecEIverbles.ExecuteReader()
        If Drnoofreprecddiworkflow.HasRows = True Then
            Drnoofreprecddiworkflow.Read()
            refno = Drnoofreprecddiworkflow(1)
        End If
        Drnoofreprecddiworkflow.Close()

        ' Built before subint_num is reset below. For example, interface_type "Serial0/0" and
        ' subint_num 2 give "Serial0/0.2", the name the address tables store for the subinterface.
        str_inter = interface_type & "." & subint_num

        sqlcmdforcheckmap = "DELETE * from " & frmaptble & " where subint_num = ? and ref = " & refno
        cmdnoofreprecEIverbles = New OleDbCommand(sqlcmdforcheckmap, con)
        cmdnoofreprecEIverbles.Parameters.AddWithValue("@subint_num", If(subint_num, ""))
        cmdnoofreprecEIverbles.ExecuteNonQuery()

        ' The reset comes after the map delete, which still needed the original number.
        subint_num = -1

        ' Columns 5 and 6 are read as the next-hop device and interface names. They must be
        ' captured here, because the deletes that follow remove this row and the names are needed
        ' to clear the peer's back-link.
        sqlcmdforcheckmap = "SELECT * from " & riptbl & " where int_name = ? and ref = " & devno
        cmdnoofreprecEIverbles = New OleDbCommand(sqlcmdforcheckmap, con)
        cmdnoofreprecEIverbles.Parameters.AddWithValue("@int_name", str_inter)
        Drnoofreprecddiworkflow = cmdnoofreprecEIverbles.ExecuteReader()
        If Drnoofreprecddiworkflow.HasRows = True Then
            Drnoofreprecddiworkflow.Read()
            next_hopdevname = Drnoofreprecddiworkflow(5)
            next_hopintname = Drnoofreprecddiworkflow(6)
        End If
        Drnoofreprecddiworkflow.Close()

        ' The same interface name and device are removed from all three address tables, riptbl,
        ' osiptbl and eiiptbl.
        batchcmdforcheckmap = "DELETE * from " & riptbl & " where int_name = ? and ref = " & devno
        cmdnoofreprecEIverbles = New OleDbCommand(batchcmdforcheckmap, con)
        cmdnoofreprecEIverbles.Parameters.AddWithValue("@int_name", str_inter)
        cmdnoofreprecEIverbles.ExecuteNonQuery()

        batchcmdforcheckmap = "DELETE * from " & osiptbl & " where int_name = ? and ref = " & devno
        cmdnoofreprecEIverbles = New OleDbCommand(batchcmdforcheckmap, con)
        cmdnoofreprecEIverbles.Parameters.AddWithValue("@int_name", str_inter)
        cmdnoofreprecEIverbles.ExecuteNonQuery()

        batchcmdforcheckmap = "DELETE * from " & eiiptbl & " where int_name = ? and ref = " & devno
        cmdnoofreprecEIverbles = New OleDbCommand(batchcmdforcheckmap, con)
        cmdnoofreprecEIverbles.Parameters.AddWithValue("@int_name", str_inter)
        cmdnoofreprecEIverbles.ExecuteNonQuery()

        ' "UA" marks an unassigned value, so a subinterface with no next hop recorded has no peer
        ' to update.
        If ((next_hopdevname <> "") And (next_hopdevname <> "UA")) Then

            ' From here on devno holds the peer's dev_no. If the peer device has no row,
            ' next_hopintname is blanked so the updates below are skipped.
            sqlcmdforcheckmap = "SELECT * from " & rdevtble & " where dev_name = ? "
            cmdnoofreprecEIverbles = New OleDbCommand(sqlcmdforcheckmap, con)
            cmdnoofreprecEIverbles.Parameters.AddWithValue("@dev_name", next_hopdevname)
            Drnoofreprecddiworkflow = cmdnoofreprecEIverbles.ExecuteReader()
            If Drnoofreprecddiworkflow.Read() Then
                devno = Drnoofreprecddiworkflow(0)
            Else
                next_hopintname = ""
            End If

            If ((next_hopintname <> "") And (next_hopintname <> "UA")) Then
                ' Sets every next-hop column of the peer interface to 'UA' in each of the three
                ' address tables, so no peer row keeps pointing at the removed subinterface.
                sqlcmdforcheckmap = "UPDATE " & riptbl & _
                              " SET  next_hop_devname = 'UA',next_hop_intname = 'UA', next_hopip  = 'UA' ,next_hopmask  = 'UA' where int_name = ? and ref = " & devno
                cmdnoofreprecEIverbles = New OleDbCommand(sqlcmdforcheckmap, con)
                cmdnoofreprecEIverbles.Parameters.AddWithValue("@int_name", next_hopintname)
                cmdnoofreprecEIverbles.ExecuteNonQuery()

                sqlcmdforcheckmap = "UPDATE " & osiptbl & _
                              " SET  next_hop_devname = 'UA',next_hop_intname = 'UA', next_hopip  = 'UA' ,next_hopmask  = 'UA' where int_name = ? and ref = " & devno
                cmdnoofreprecEIverbles = New OleDbCommand(sqlcmdforcheckmap, con)
                cmdnoofreprecEIverbles.Parameters.AddWithValue("@int_name", next_hopintname)
                cmdnoofreprecEIverbles.ExecuteNonQuery()

                sqlcmdforcheckmap = "UPDATE " & eiiptbl & _
                                              " SET  next_hop_devname = 'UA',next_hop_intname = 'UA', next_hopip  = 'UA' ,next_hopmask  = 'UA' where int_name = ? and ref = " & devno
                cmdnoofreprecEIverbles = New OleDbCommand(sqlcmdforcheckmap, con)
                cmdnoofreprecEIverbles.Parameters.AddWithValue("@int_name", next_hopintname)
                cmdnoofreprecEIverbles.ExecuteNonQuery()
            End If
            Drnoofreprecddiworkflow.Close()
        End If
    End Sub
#End Region
#Region "Check Configurations"

    ''**function call for int config check
    Public Function int_config_check() As Boolean
        ' Returns True when the selected interface has an IP other than "UA", or when any map
        ' entry for it has subint_num -1. It returns False when neither holds, including when the
        ' interface row is absent.
        Dim int_condition As Boolean
        Dim int_sufficient_config As Boolean
        Dim subint_condition As Boolean
        Dim cmd_int As OleDbCommand
        Dim int_dr As OleDbDataReader

        cmd_int = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[int_name], [" & riptbl & "].[ip] " & _
                                   "FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] " & _
                                   "where [" & rdevtble & "].[dev_name] = ? and [" & riptbl & "].[int_name] = ? ", con)
        cmd_int.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        cmd_int.Parameters.AddWithValue("@int_name", If(interface_type, ""))
        int_dr = cmd_int.ExecuteReader
        ' Only the first matching row is read. With no row, int_condition keeps its default of
        ' False.
        If int_dr.HasRows Then
            int_dr.Read()
            If int_dr(2) <> "UA" Then
                int_condition = True
            Else
                int_condition = False
            End If
        End If
        int_dr.Close()

        subint_condition = False

        ' Map entries are joined through int_index, the same key frame_subint_insert deletes by.
        cmd_int = New OleDbCommand("SELECT [" & frmaptble & "].[subint_num] " & _
                                   "FROM (" & frdevtble & " INNER JOIN " & friptble & " ON [" & frdevtble & "].[dev_no]=[" & friptble & "].[ref]) INNER JOIN " & frmaptble & " ON [" & friptble & "].[int_index]=[" & frmaptble & "].[ref] " & _
                                   "where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", con)
        cmd_int.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        cmd_int.Parameters.AddWithValue("@int_name", If(interface_type, ""))
        int_dr = cmd_int.ExecuteReader
        While int_dr.Read()
            ' A single entry of -1 is enough, so the scan stops at the first one.
            If int_dr(0) = -1 Then
                subint_condition = True
                Exit While
            End If
        End While
        int_dr.Close()
        If int_condition = True Or subint_condition = True Then
            int_sufficient_config = True
        Else
            int_sufficient_config = False
        End If
        Return int_sufficient_config

    End Function
    ''**private function to find vtp mode of device
    ''**input: device name
    ''**output: vtp mode
    Private Function findvtpmode(ByVal strdevname As String) As String
        ' Each device has its own column in the variables table, and the value sits in the
        ' vtp_mode row. The column name is matched against strdevname ignoring case.
        Dim da_vtpresult As DataTable
        Dim dr_vtpresult As DataRow
        Dim column_vtp As DataColumn
        Dim column_name As String
        Dim vtpmode As String
        da_vtpresult = New DataTable
        column_name = ""
        Dim dascrpt As OleDbDataAdapter

        dascrpt = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'vtp_mode' ", con)
        dascrpt.Fill(da_vtpresult)
        For Each dr_vtpresult In da_vtpresult.Rows
            For Each column_vtp In da_vtpresult.Columns
                column_name = column_vtp.ColumnName
                If StrComp(column_name, strdevname, CompareMethod.Text) = 0 Then
                    vtpmode = dr_vtpresult(column_vtp)
                    Exit For
                End If
            Next
            ' Only the first vtp_mode row is examined. With no rows, or no matching column,
            ' vtpmode is returned unassigned (Nothing).
            Exit For
        Next
        Return vtpmode
    End Function

    ''This method checks configuration for ping command
    Private Sub condtocheck_pingsucforipv6addr()
        ' The reply depends only on ping_success from checkforipv6_ping and on des_ip.
        ping_success = checkforipv6_ping()
        If (ping_success = False) Then
            If (des_ip <> "") Then
                response = "Trying " & des_ip & vbCrLf & "% Destination unreachable; gateway or host down"
            Else
                ' When des_ip is empty, the third word of the command, scmds(2), is echoed
                ' instead.
                response = "Trying " & scmds(2) & vbCrLf & "% Destination unreachable; gateway or host down"
            End If
        ElseIf (ping_success = True And _
                des_ip <> "::1" And des_ip <> "0000:0000:0000:0000:0000:0000:0000:0001" And des_ip <> "0:0:0:0:0:0:0:1") Then
            response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Sending 5,100-byte ICMP Echos to  " & des_ip & " ," & vbCrLf & _
                                                                        "Timeout is 2 seconds:" & vbCrLf & " !!!!! " & vbCrLf & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
        ElseIf (ping_success = True) And (des_ip = "::1" Or des_ip = "0000:0000:0000:0000:0000:0000:0000:0001" Or des_ip = "0:0:0:0:0:0:0:1") Then
            ' The loopback is recognised only by these three exact strings; another form such as
            ' "0::1" gets the five-echo reply above.
            response = vbCrLf & "64 bytes from ::1 icmp_seq=1 tt1=64 time=0.026 ms"
        End If
    End Sub
    ''This subroutine is called to find out the successful MPLS-ping configuration
    Private Sub condtocheck_mplsping()
        ' checkforipv4_mplsping sets des_ip to the fourth word of the query. The "Trying" branch
        ' with scmds(2) is therefore reached only when that word is empty, for example after a
        ' double space.
        ping_success = checkforipv4_mplsping()
        If (ping_success = False) Then
            If (des_ip <> "") Then
                response = "Trying " & des_ip & vbCrLf & "% Destination unreachable; gateway or host down"
            Else
                response = "Trying " & scmds(2) & vbCrLf & "% Destination unreachable; gateway or host down"
            End If
        ElseIf (ping_success = True) Then
            ' Writes the same text that checkforipv4_mplsping may already have placed in response
            ' on its direct-success path.
            response = vbCrLf & "Sending 5, 100-byte MPLS Echos to " & des_ip & " ," & vbCrLf & _
                       "timeout is 2 seconds, send interval is 0 msec:" & vbCrLf & vbCrLf & _
                       "Codes '!' - success, 'Q' - request not sent, '.' - timeout," & vbCrLf & vbCrLf & _
                       "'L' - labeled output interface, 'B' - unlabeled output interface," & vbCrLf & _
                       "'D' - DS Map mismatch, 'F' - no FEC mapping, 'f' - FEC mismatch," & vbCrLf & _
                       "'M' - malformed request, 'm' - unsupported tlvs, 'N' - no label entry," & vbCrLf & _
                       "'P' - no rx intf label prot, 'p' - premature termination of LSP," & vbCrLf & _
                       "'R' - transit router, 'I' - unknown upstream index," & vbCrLf & _
                       "'X' - unknown return code, 'x' - return code 0" & vbCrLf & vbCrLf & _
                       "Type escape sequence to abort." & vbCrLf & "!!!!!!" & vbCrLf & _
                       "Success rate is 100 percent (5/5)"
        End If
    End Sub
    
#Region "trace mpls"
    ''**This function returns the status of success for TRACE MPLS ,ping mpls IPv4 simulation
    Private Function checkforipv4_mplsping() As Boolean
        ' Succeeds at once when the destination is one of the current device's own addresses and
        ' check_ipcefenabled passes. Otherwise it builds paths and requires at least two entries
        ' in all_paths, with every resolvable hop MPLS-enabled.
        checkforipv4_mplsping = False
        Dim query_split As String()
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim int_config As Boolean
        query_split = Split(query_rec, " ")

        des_ip = query_split(3)
        start_dev = deviceused
        src_dev = deviceused

        ' int_config gates only the local-address shortcut below; the path check does not use it.
        int_config = check_ipcefenabled(deviceused)
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_status] " & _
                                 "FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        dr = cmd.ExecuteReader
        While dr.Read()
            If (dr(1) = des_ip And dr(0) = start_dev And dr(1) <> "UA" And int_config = True) Then
                response = vbCrLf & "Sending 5, 100-byte MPLS Echos to " & des_ip & " ," & vbCrLf & _
                                    "timeout is 2 seconds, send interval is 0 msec:" & vbCrLf & vbCrLf & _
                                     "Codes '!' - success, 'Q' - request not sent, '.' - timeout," & vbCrLf & vbCrLf & _
                                     "'L' - labeled output interface, 'B' - unlabeled output interface," & vbCrLf & _
                                     "'D' - DS Map mismatch, 'F' - no FEC mapping, 'f' - FEC mismatch," & vbCrLf & _
                                     "'M' - malformed request, 'm' - unsupported tlvs, 'N' - no label entry," & vbCrLf & _
                                     "'P' - no rx intf label prot, 'p' - premature termination of LSP," & vbCrLf & _
                                     "'R' - transit router, 'I' - unknown upstream index," & vbCrLf & _
                                     "'X' - unknown return code, 'x' - return code 0" & vbCrLf & vbCrLf & _
                                     "Type escape sequence to abort." & vbCrLf & "!!!!!!" & vbCrLf & "Success rate is 100 percent (5/5)"
                checkforipv4_mplsping = True
                ' The reader is closed here because Exit Function skips the Close after the loop.
                dr.Close()
                Exit Function
            End If
        End While
        dr.Close()
        ' A counting pass sizes source_dev_int, and a second identical query fills it with this
        ' device's addresses that are neither "UA" nor empty. With zero such addresses the array
        ' is not resized and nothing is written to it.
        Dim int_num As Integer
        int_num = 0
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_status] " & _
                                  "FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        dr = cmd.ExecuteReader
        While dr.Read()
            If (dr(0) = src_dev And (dr(1) <> "UA" And dr(1) <> "")) Then
                int_num = int_num + 1
            End If
        End While
        dr.Close()
        If (int_num > 0) Then
            ReDim source_dev_int(0 To int_num - 1)
        End If
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip],[" & riptbl & "].[int_status] " & _
                                  "FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        dr = cmd.ExecuteReader
        int_num = 0
        While dr.Read()
            If (dr(0) = src_dev And (dr(1) <> "UA" And dr(1) <> "")) Then
                source_dev_int(int_num) = dr(1)
                int_num = int_num + 1
            End If
        End While
        dr.Close()
        Dim no_of_paths As Integer

        no_of_paths = 0
        ' all_paths_ind and all_paths are reset to one-element arrays before find_src_dev_category
        ' and path_find run, so earlier results do not carry over.
        ReDim all_paths_ind(no_of_paths)
        all_paths_ind(no_of_paths) = 0
        ReDim all_paths(0)
        find_src_dev_category()
        path_find()

        If (mplsenabled_forallpaths() = True) Then
            ' UBound greater than 0 means all_paths has at least two elements; a single element
            ' counts as no path.
            If (UBound(all_paths) <= 0) Then
                checkforipv4_mplsping = False
            Else
                checkforipv4_mplsping = True
            End If
        Else
            checkforipv4_mplsping = False
        End If
        ' The hop cursors are cleared so the next ping starts from empty values.
        ip_next = ""
        ip_prev = ""
        ip_current = ""
    End Function
    ''**private function to check on all path whether mpls is enabled 
    ''**or not input: none output: true or false
    Private Function mplsenabled_forallpaths() As Boolean
        ' Checks entries 0 to UBound-1 of all_paths, so the last element is never checked. Each IP
        ' is resolved to its interface and device, and the first hop that fails checkmplsenabled
        ' makes the result False. IPs with no row are skipped, and if nothing is checked the
        ' result stays False. For example, with UBound 2, entries 0 and 1 are checked; if entry 0
        ' has no row and entry 1 passes, the result is True.
        mplsenabled_forallpaths = False
        Dim int_name As String
        Dim dev_id As Integer
        Dim dev_name As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        For i = 0 To UBound(all_paths) - 1
            cmd = New OleDbCommand("select int_name,ref from " & riptbl & " where ip=?", con)
            ' An entry that is Nothing is looked up as an empty string.
            cmd.Parameters.AddWithValue("@ip", If(all_paths(i), ""))
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                int_name = dr(0)
                dev_id = dr(1)
                dev_name = fetchdevnamefor_devid(dev_id)
                If (checkmplsenabled(int_name, dev_id, dev_name) = True) Then
                    mplsenabled_forallpaths = True
                Else
                    mplsenabled_forallpaths = False
                    ' The reader is closed before Exit For, because the Close at the loop's end is
                    ' skipped.
                    dr.Close()
                    Exit For
                End If
            End If
            dr.Close()
        Next
    End Function

    ''****This subroutine is used to find dev_name when the device id is supplied
    ''****Inputs: dev_id (device_id)
    ''****outputs: dev_name(device_name)
    Private Function fetchdevnamefor_devid(ByVal dev_id As Integer) As String
        ' dev_id is an Integer concatenated into the SQL text. Returns "" when no device has that
        ' number.
        Dim drfrstchk As OleDbDataReader
        Dim cmdfrstchk As OleDbCommand
        Dim dev_name As String
        dev_name = ""
        cmdfrstchk = New OleDbCommand("select dev_name from " & rdevtble & " where dev_no=" & dev_id, con)
        drfrstchk = cmdfrstchk.ExecuteReader
        If drfrstchk.HasRows Then
            drfrstchk.Read()
            dev_name = drfrstchk(0)
        End If
        drfrstchk.Close()
        fetchdevnamefor_devid = dev_name
    End Function

    ''**This subroutine is used to determine next hop IP addresses for the "ROUTER" 
    ''****Inputs: for every device sendingping for "ROUTER" category
    '            source next hip ip address
    '            source device name, source interface name, next hop ip addr,next hop device name, next hop interface name
    ''****Output: For every device which receives the ping...
    '               sending device name,interface name,next_hop_ip,next_hop_dev_name,next_hop_int_name	
    Private Sub pathfind_foripv4mpls()
        ' Collects src_dev's assigned addresses in two passes, then tries each one as the first
        ' hop. The first address for which fetch_nexthopdev_detail_formpls returns True gets
        ' calculatepath, and the sub ends there. If no address succeeds, the sub returns without
        ' calling calculatepath.
        Dim incr_vlou As Integer
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim ass_var As Boolean
        Dim int_count As Integer
        Dim src_ints(0) As String
        Dim next_hop_ip As String
        Dim no_of_currdev As Integer
        Dim no_of_path As Integer
        Dim curr_ints() As String
        Dim loop_check As Integer
        int_count = 0
        ' Replaces source_dev_int with a single empty slot, so entries filled earlier by
        ' checkforipv4_mplsping are discarded.
        ReDim current_dev_int(0)
        ReDim source_dev_int(0)

        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip]," & _
                               "[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status] " & _
                               "FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        dr = cmd.ExecuteReader
        int_count = 0
        While dr.Read()
            If (dr(0) = src_dev And (dr(1) <> "" And dr(1) <> "UA")) Then
                int_count = int_count + 1
            End If
        End While
        dr.Close()
        ' With no matching address, src_ints stays a single empty element and the loop below is
        ' skipped.
        If (int_count > 0) Then
            ReDim src_ints(0 To int_count - 1)
        End If
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hopip]," & _
                               "[" & riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname],[" & riptbl & "].[int_status] " & _
                               "FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        dr = cmd.ExecuteReader
        int_count = 0
        While dr.Read()
            If (dr(0) = src_dev And (dr(1) <> "" And dr(1) <> "UA")) Then
                src_ints(int_count) = dr(1)
                int_count = int_count + 1
            End If
        End While
        dr.Close()
        If (int_count > 0) Then
            For incr_vlou = 0 To UBound(src_ints)
                next_hop_ip = src_ints(incr_vlou)
                ' curr_ints grows with Preserve, so addresses already tried remain available for
                ' the duplicate check. path is recreated without Preserve, so each attempt starts
                ' empty.
                ReDim Preserve curr_ints(0 To no_of_currdev)
                ReDim path(0 To no_of_path)
                ass_var = False
                ' An address already recorded in curr_ints is not tried again.
                For loop_check = 0 To UBound(curr_ints)
                    If (next_hop_ip = curr_ints(loop_check)) Then
                        ass_var = True
                        Exit For
                    End If
                Next
                If (ass_var = False) Then
                    curr_ints(no_of_currdev) = next_hop_ip
                    path(no_of_path) = next_hop_ip
                    ' The arrays and counters are handed to fetch_nexthopdev_detail_formpls, whose
                    ' result alone decides whether calculatepath runs.
                    If (fetch_nexthopdev_detail_formpls(next_hop_ip, src_ints, no_of_currdev, no_of_path, curr_ints) = True) Then
                        calculatepath()
                        Return
                    End If
                End If
            Next
        End If
    End Sub
#End Region
#End Region
End Module
