' Builds the sw_riplist table of devices reachable by following next hops from routing entries,
' and produces the help listing for a partly typed command by matching it one word at a time
' against a chain of command tables. add_sw_riplist seeds a worklist from insert_swriplisttable,
' then keeps following next hops and inserting each new (master device, master interface, sub
' device) row until nothing new turns up. proctolist_availablecmds1 resolves the first word
' against tblsublabcmds and hands the next words down through check_ambigouscommandin_seclevel and
' checkinlevel3 to checkinlevel7. Those routines share module state: cmds and cmdlevel from the
' split input, tblind holding the row key matched at each depth, and outputdisp, cmd_help and
' cont_help1, which are set by the level that stops descending.
Imports System.Data.OleDb
Imports CiscoConfProfCCENTDemo.Connection_Class
Partial Module modcon

    ''' <summary>
    ''' For each route entry whose own device gets id 1 from fetch_deviceid (0 counts as 1) and
    ''' whose next hop gets some other id, records every device reachable from that next hop under
    ''' the entry's device, interface and ip.
    ''' </summary>
    Sub add_sw_riplist()
        Dim cmd As OleDbCommand
        Dim redevname, subdevname As String
        Dim inser As Boolean
        Dim indx As Integer
        indx = 0
        Dim rs1, rs2, rs3 As OleDbDataReader
        Dim mas_dev, mast_int, mast_ip As String
        'the following code is used is to search for non Router/common Interface w/c have hosts(PC,Laptops)
        'connected, because bulk of the time is spent iterating and iterating in those interfaces.
        Dim priority() As String
        Dim ctr As Integer = 0
        ' priority always ends with one empty slot, so its filled entries run from 0 to UBound -
        ' 1.
        ReDim priority(0)
        Dim fv1 As String
        ' The outer reader rs2 stays open while the inner queries and inserts run, and its current
        ' row supplies the master values for every insert in the inner loop.
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name],[" & riptbl & "].[int_name], [" & riptbl & "].[ip], [" &
                               riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname] FROM " & rdevtble &
                               " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref]", con)
        rs2 = cmd.ExecuteReader
        While rs2.Read
            redevname = rs2(0)
            mas_dev = rs2(0)
            mast_int = rs2(1)
            mast_ip = rs2(2)
            indx = fetch_deviceid(redevname)
            ' A zero id is folded into 1, so unknown devices are treated like id-1 devices and are
            ' never expanded.
            If indx = 0 Then indx = 1
            If indx = 1 Then
                subdevname = rs2(3) 'get the next hop dev
                indx = fetch_deviceid(subdevname)
                If indx = 0 Then indx = 1
                ' Only a next hop with an id other than 1 seeds the worklist.
                If indx <> 1 Then
                    priority = insert_swriplisttable(subdevname, mast_ip, mast_int, mas_dev)
                    ' Points ctr at the last filled entry. For example, a result of {"B", "C", ""}
                    ' gives UBound 2 and ctr 1, so C is processed first. A result of {""} gives
                    ' ctr -1, and the loop is skipped.
                    ctr = UBound(priority) - 1
                    Do While (ctr >= 0)
                        fv1 = priority(ctr)
                        inser = False
                        ' The second parameter takes whatever subdevname holds when it is bound.
                        ' On the first pass that is the seed next hop. Later it is the last next
                        ' hop read from rs3.
                        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name],[" & riptbl &
                                               "].[int_name], [" & riptbl & "].[ip], [" & riptbl & "].[next_hop_devname],[" &
                                               riptbl & "].[next_hop_intname] FROM " & rdevtble & " INNER JOIN " & riptbl &
                                               " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble &
                                               "].[dev_name] = ? and [" & riptbl & "].[next_hop_devname] <> ? ", con)   'the next hop should be connected always otherwise what ip route will it use?
                        cmd.Parameters.AddWithValue("?", fv1)
                        cmd.Parameters.AddWithValue("?", subdevname)
                        rs3 = cmd.ExecuteReader
                        While rs3.Read
                            subdevname = rs3(3) 'device name of next hop
                            indx = fetch_deviceid(subdevname)
                            If indx = 0 Then indx = 1
                            If indx <> 1 Then
                                ' Checks whether this master/interface/sub-device combination is
                                ' already recorded. Only rows that are not yet present are
                                ' inserted and queued, which is what lets the worklist run out.
                                cmd = New OleDbCommand("select * from sw_riplist where mast_dev = ? And mast_int = ? and sub_dev = ? ", con)
                                cmd.Parameters.AddWithValue("?", mas_dev)
                                cmd.Parameters.AddWithValue("?", mast_int)
                                cmd.Parameters.AddWithValue("?", subdevname)
                                rs1 = cmd.ExecuteReader
                                If Not rs1.HasRows Then
                                    rs1.Read()
                                    ' The name "UA" is never inserted or queued.
                                    If subdevname <> "UA" Then
                                        inser = True
                                        cmd = New OleDbCommand(
                                            "INSERT INTO sw_riplist (sub_dev,mast_ip,mast_int,mast_dev) VALUES (?,?,?,?)", con)
                                        cmd.Parameters.AddWithValue("?", subdevname)
                                        ' These are the outer row's ip, interface and device name,
                                        ' the same values held in mast_ip, mast_int and mas_dev.
                                        cmd.Parameters.AddWithValue("?", rs2(2))
                                        cmd.Parameters.AddWithValue("?", rs2(1))
                                        cmd.Parameters.AddWithValue("?", rs2(0))
                                        cmd.ExecuteNonQuery()
                                        ' Appends the new device and restores the trailing empty
                                        ' slot, then moves ctr to the new device so it is expanded
                                        ' next.
                                        priority(UBound(priority)) = subdevname
                                        ReDim Preserve priority(UBound(priority) + 1)
                                        ctr = UBound(priority) - 1
                                    End If
                                End If
                                rs1.Close()
                            End If
                        End While
                        rs3.Close()

                        ' Steps back one entry only when this pass added nothing. For example,
                        ' with {B, C, D, ""}, if D adds nothing, ctr drops to 1 and C is queried
                        ' again. The duplicate check then keeps C from re-inserting, so ctr falls
                        ' to 0 and then to -1.
                        If inser = False Then ctr = ctr - 1
                    Loop
                End If
            End If
        End While
        rs2.Close()
    End Sub

    ''' <summary>
    ''' Inserts dev_name under the given master and then each qualifying next hop of dev_name. It
    ''' returns those next hops, not dev_name itself, in an array that always has a trailing empty
    ''' slot.
    ''' </summary>
    Private Function insert_swriplisttable(dev_name As String, master_ip As String, master_int As String,
                                           master_dev As String) As String()
        Dim cmd As OleDbCommand
        Dim tblindex As Integer
        Dim rs3 As OleDbDataReader
        Dim pattern(0) As String
        ' This insert and the one below do not check for an existing row. Only the calling loop
        ' deduplicates.
        If dev_name <> "UA" Then
            cmd = New OleDbCommand(
                "INSERT INTO sw_riplist (sub_dev,mast_ip,mast_int,mast_dev) VALUES (?,?,?,?)", con)
            cmd.Parameters.AddWithValue("?", dev_name)
            cmd.Parameters.AddWithValue("?", master_ip)
            cmd.Parameters.AddWithValue("?", master_int)
            cmd.Parameters.AddWithValue("?", master_dev)
            cmd.ExecuteNonQuery()

        End If
        ' Selects every route entry belonging to dev_name, whose next-hop column becomes the
        ' candidate for each row.
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_name],[" & riptbl & "].[int_name], [" & riptbl & "].[ip], [" &
                               riptbl & "].[next_hop_devname],[" & riptbl & "].[next_hop_intname] FROM " & rdevtble &
                               " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] where [" &
                               rdevtble & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("?", dev_name)
        rs3 = cmd.ExecuteReader
        ReDim pattern(0)
        While rs3.Read
            dev_name = rs3(3)
            ' Overwritten at once by fetch_deviceid. As in the caller, 0 is folded into 1 and only
            ' ids other than 1 are recorded.
            tblindex = 1

            tblindex = fetch_deviceid(dev_name)
            If tblindex = 0 Then tblindex = 1

            If tblindex <> 1 Then
                If dev_name <> "UA" Then
                    cmd = New OleDbCommand(
                        "INSERT INTO sw_riplist (sub_dev,mast_ip,mast_int,mast_dev) VALUES (?,?,?,?)", con)
                    cmd.Parameters.AddWithValue("?", dev_name)
                    cmd.Parameters.AddWithValue("?", master_ip)
                    cmd.Parameters.AddWithValue("?", master_int)
                    cmd.Parameters.AddWithValue("?", master_dev)
                    cmd.ExecuteNonQuery()
                    ' Fills the trailing empty slot and then grows the array by one, so an empty
                    ' result is a one-element array holding an empty slot.
                    pattern(UBound(pattern)) = dev_name
                    ReDim Preserve pattern(UBound(pattern) + 1)
                End If
            End If
        End While
        rs3.Close()

        ' The caller reads UBound - 1 as the index of the last device found.
        insert_swriplisttable = pattern
    End Function


    ''' <summary>
    ''' Resolves the first word of the typed command at the current prompt for device dev_used_ind
    ''' and records its row key in tblind(0). It descends to the next word only when the first word
    ''' picks out a single row.
    ''' </summary>
    Sub proctolist_availablecmds1(cmdtyped As String)
        Dim cmd As OleDbCommand
        Dim rsds As OleDbDataReader
        Dim cmdlabel As String
        Dim blchk As Boolean
        Dim ctrblind As Integer
        Dim tmpi, tmpj As Integer
        ' Clears the results of any earlier call. tblind must have at least ten elements, indexes
        ' 0 through 9.
        For tmpi = 0 To UBound(scmds)
            scmds(tmpi) = ""
        Next
        For tmpi = 0 To 9
            tblind(tmpi) = 0
        Next
        cmds = Split(cmdtyped, " ")
        cmds = Split(cmdtyped, " ")
        tmpj = UBound(cmds)
        ' cmdlevel is the word count minus two. For example, "ip route 10" splits into three
        ' words, so cmdlevel is 1. A trailing space adds an empty last word, which becomes the
        ' prefix "%" and lists every entry at that level.
        cmdlevel = UBound(cmds) - 1
        ' Matches the first word as a prefix, so an abbreviation such as "int" counts every
        ' command beginning with it.
        cmdlabel = cmds(0) & "%"
        cmd = New OleDbCommand(
            "SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? and ref = " & dev_used_ind &
            " order by command ", con)
        cmd.Parameters.AddWithValue("?", cmdlabel)
        ' A Nothing prompt is sent as an empty string.
        cmd.Parameters.AddWithValue("?", If(prompt, ""))
        rsds = cmd.ExecuteReader
        ' Counts the prefix matches. When no row matches, nothing below runs and no help output is
        ' set.
        ctrblind = 0
        While rsds.Read
            ctrblind = ctrblind + 1
        End While
        rsds.Close()
        If ctrblind <> 0 Then
            ' With two or more prefix matches, only the exact words ip, dial and dialer are
            ' resolved. Any other ambiguous prefix ends the call with no output.
            If ctrblind >= 2 Then
                If (cmds(0) = "ip" Or cmds(0) = "dial" Or cmds(0) = "dialer") Then
                    blchk = True
                    cmd = New OleDbCommand(
                        "SELECT * From tblsublabcmds WHERE command = ? and commandprompt = ? and ref = " & dev_used_ind &
                        " order by command ", con)
                    ' Exact match on the whole first word, so "ip" is resolved even when other
                    ' commands share its prefix. Only the first row returned is used.
                    cmd.Parameters.AddWithValue("?", cmds(0))
                    cmd.Parameters.AddWithValue("?", If(prompt, ""))
                    rsds = cmd.ExecuteReader
                    rsds.Read()
                    ' Column 0 is the row key that the deeper queries match against, and column 3
                    ' is stored as the resolved command text.
                    tblind(0) = rsds(0)
                    scmds(0) = rsds(3)
                    rsds.Close()

                    ' cmdlevel >= 0 means at least two words, so cmds(1) exists for the next
                    ' level.
                    If cmdlevel >= 0 Then
                        check_ambigouscommandin_seclevel()
                    End If
                End If
            ElseIf ctrblind = 1 Then
                cmd = New OleDbCommand(
                    "SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? and ref = " & dev_used_ind &
                    " order by command ", con)
                ' The same prefix as the count above, so an abbreviated first word finds its row.
                cmd.Parameters.AddWithValue("?", cmdlabel)
                cmd.Parameters.AddWithValue("?", If(prompt, ""))
                rsds = cmd.ExecuteReader
                rsds.Read()
                blchk = True
                scmds(0) = rsds(3)
                tblind(0) = rsds(0)
                ' Column 13 decides whether an uniquely matched first word takes further words. If
                ' it is False, no help output is set here.
                If rsds(13) = True And cmdlevel >= 0 Then
                    check_ambigouscommandin_seclevel()
                End If
                rsds.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lists level-2 entries under tblind(0) whose name starts with cmds(1). Rows are ordered by
    ''' command and tblind(1) and blnmorewords keep the last row's values, so only the alphabetically last
    ''' match decides whether to descend.
    ''' </summary>
    Private Sub check_ambigouscommandin_seclevel()
        Dim ss As OleDbDataReader
        Dim qry, commandname1 As String
        Dim ignoreword As String
        Dim blnmorewords As Boolean
        Dim cmd As OleDbCommand
        Dim check As String
        ' Present because the caller only descends when cmdlevel >= 0.
        check = cmds(1)
        Dim label As String
        label = "Possible completions"
        commandname1 = check & "%"
        Dim description As String
        description = "<%"
        ' Restricts the candidates to children of the level-1 row recorded in tblind(0) for the
        ' current device. The LIKE on tbl_index has no wildcard, so it compares against that
        ' single key.
        cmd = New OleDbCommand(
            "SELECT * From tblsublabcmds1 WHERE tblsublabcmds1.command like ? and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" &
            tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & ") order by tblsublabcmds1.command ", con)
        cmd.Parameters.AddWithValue("?", commandname1)
        ss = cmd.ExecuteReader
        While ss.Read()
            qry = ss(1)

            ' A null description in column 9 becomes an empty string in the listing.
            ignoreword = IIf(IsDBNull(ss(9)), "", ss(9))
            blnmorewords = ss(7)
            tblind(1) = ss(0)
            ' The end_cmd entry, the marker for "nothing more to type", is shown as carriage
            ' return.
            If qry = "end_cmd" Then
                qry = "carriage return"
            End If
            ' Pads the name to 40 characters so descriptions line up; an 8-character name gets 32
            ' spaces, and a name of 40 characters or more one space.
            label = label & vbNewLine & qry & Space(Math.Max(1, 40 - Len(qry))) & ignoreword
        End While
        ss.Close()
        ' With no matching rows blnmorewords stays False and the help shows only the heading.
        If blnmorewords = True And cmdlevel >= 1 Then
            ' When it descends, the label built here is discarded, and the deeper level produces
            ' the listing.
            checkinlevel3()
        Else
            ' These three module flags hand the finished listing back. This level sets them only
            ' when it does not descend.
            outputdisp = True
            cmd_help = label
            cont_help1 = True
        End If
    End Sub

    ''' <summary>
    ''' Third-word level. It works like the second level but checks cmds(2) against tblsublabcmds2
    ''' and accepts only children of tblind(1), whose parent must in turn be tblind(0) on the
    ''' current device.
    ''' </summary>
    Private Sub checkinlevel3()
        Dim blnmorewords As Boolean
        Dim ss As OleDbDataReader
        Dim qry, commandname1 As String
        Dim ignoreword, check As String
        Dim cmd As OleDbCommand
        ' Reached only when cmdlevel >= 1, so cmds(2) exists.
        check = cmds(2)
        Dim label As String
        label = "Possible completions"
        commandname1 = check & "%"
        ' The nested IN clauses require the whole chain of recorded keys, tblind(1) and then
        ' tblind(0), to match back to a root row of dev_used_ind.
        cmd = New OleDbCommand(
            "SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like ? and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" &
            tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" &
            tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )) order by tblsublabcmds2.command ", con)
        cmd.Parameters.AddWithValue("?", commandname1)
        ss = cmd.ExecuteReader
        While ss.Read()
            qry = ss(1)
            ignoreword = IIf(IsDBNull(ss(9)), "", ss(9))
            ' As at the other levels, only the value from the alphabetically last matching row
            ' survives the loop.
            blnmorewords = ss(7)
            tblind(2) = ss(0)
            If qry = "end_cmd" Then
                qry = "carriage return"
            End If
            label = label & vbNewLine & qry & Space(Math.Max(1, 40 - Len(qry))) & ignoreword
        End While
        ss.Close()
        If blnmorewords = True And cmdlevel >= 2 Then  'operating condition
            checkinlevel4()
        Else
            ' For example, "ip route 10" gives cmdlevel 1, so the listing of level-3 entries
            ' starting with "10" is shown here.
            outputdisp = True
            cmd_help = label
            cont_help1 = True
        End If
    End Sub

    ''' <summary>
    ''' Fourth-word level, matching cmds(3) against tblsublabcmds3 under the chain tblind(2),
    ''' tblind(1), tblind(0).
    ''' </summary>
    Private Sub checkinlevel4()
        Dim blnmorewords As Boolean

        Dim ss As OleDbDataReader
        Dim qry, commandname1 As String
        Dim ignoreword, check As String
        Dim cmd As OleDbCommand
        ' Safe to index because the caller descends only when cmdlevel >= 2.
        check = cmds(3)
        Dim label As String
        label = "Possible completions"
        commandname1 = check & "%"
        ' Each added nesting ties the candidate to one more recorded ancestor key, from tblind(2)
        ' up to the root on the current device.
        cmd = New OleDbCommand(
            "SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like ? and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" &
            tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" &
            tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" &
            tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))) order by tblsublabcmds3.command ", con)
        cmd.Parameters.AddWithValue("?", commandname1)
        ss = cmd.ExecuteReader
        While ss.Read
            qry = ss(1)
            ignoreword = IIf(IsDBNull(ss(9)), "", ss(9))
            blnmorewords = ss(7)
            tblind(3) = ss(0)
            If qry = "end_cmd" Then qry = "carriage return"
            label = label & vbNewLine & qry & Space(Math.Max(1, 40 - Len(qry))) & ignoreword
        End While
        ss.Close()
        ' Descending needs cmdlevel >= 3, which guarantees that cmds(4) exists for the next level.
        If blnmorewords = True And cmdlevel >= 3 Then
            checkinlevel5()
        Else
            outputdisp = True
            cmd_help = label
            cont_help1 = True
        End If
    End Sub

    ''' <summary>
    ''' Fifth-word level, matching cmds(4) against tblsublabcmds4 under the chain from tblind(3) to
    ''' tblind(0).
    ''' </summary>
    Private Sub checkinlevel5()
        Dim blnmorewords As Boolean
        Dim ss As OleDbDataReader
        Dim qry, commandname1 As String
        Dim ignoreword, check As String
        Dim cmd As OleDbCommand
        check = cmds(4)
        Dim label As String
        label = "Possible completions"
        commandname1 = check & "%"
        ' Five nested tables, one per ancestor key recorded by the earlier levels.
        cmd = New OleDbCommand(
            "SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.command like ? and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" &
            tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" &
            tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" &
            tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" &
            tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))) order by tblsublabcmds4.command ", con)
        cmd.Parameters.AddWithValue("?", commandname1)
        ss = cmd.ExecuteReader
        While ss.Read
            qry = ss(1)
            ignoreword = IIf(IsDBNull(ss(9)), "", ss(9))
            blnmorewords = ss(7)
            tblind(4) = ss(0)
            If qry = "end_cmd" Then
                qry = "carriage return"
            End If
            label = label & vbNewLine & qry & Space(Math.Max(1, 40 - Len(qry))) & ignoreword
        End While
        ss.Close()

        ' Otherwise this level's listing becomes the help output.
        If blnmorewords = True And cmdlevel >= 4 Then
            checkinlevel6()
        Else
            outputdisp = True
            cmd_help = label
            cont_help1 = True
        End If
    End Sub

    ''' <summary>
    ''' Sixth-word level, matching cmds(5) against tblsublabcmds5 under the chain from tblind(4) to
    ''' tblind(0).
    ''' </summary>
    Private Sub checkinlevel6()
        Dim blnmorewords As Boolean
        Dim ss As OleDbDataReader
        Dim qry, commandname1 As String
        Dim ignoreword, check As String
        Dim cmd As OleDbCommand
        check = cmds(5)
        Dim label As String
        label = "Possible completions"
        commandname1 = check & "%"
        cmd = New OleDbCommand(
            "SELECT * From tblsublabcmds5 WHERE tblsublabcmds5.command like ? and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" &
            tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" &
            tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" &
            tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" &
            tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" &
            tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))) order by tblsublabcmds5.command ", con)
        cmd.Parameters.AddWithValue("?", commandname1)
        ss = cmd.ExecuteReader
        While ss.Read
            qry = ss(1)
            ignoreword = IIf(IsDBNull(ss(9)), "", ss(9))
            blnmorewords = ss(7)
            tblind(5) = ss(0)
            If qry = "end_cmd" Then
                qry = "carriage return"
            End If
            label = label & vbNewLine & qry & Space(Math.Max(1, 40 - Len(qry))) & ignoreword
        End While
        ss.Close()
        ' Goes deeper only when the last matching row allows more words and a seventh word exists,
        ' since cmdlevel >= 5 implies cmds(6).
        If blnmorewords = True And cmdlevel >= 5 Then
            checkinlevel7()
        Else
            outputdisp = True
            cmd_help = label
            cont_help1 = True
        End If
    End Sub


    ''' <summary>
    ''' Seventh-word level, matching cmds(6) against tblsublabcmds6 under the chain from tblind(5)
    ''' to tblind(0). It records its key in tblind(6).
    ''' </summary>
    Private Sub checkinlevel7()
        Dim blnmorewords As Boolean
        Dim ss As OleDbDataReader
        Dim qry, commandname1 As String
        Dim ignoreword, check As String
        Dim cmd As OleDbCommand
        check = cmds(6)
        Dim label As String
        label = "Possible completions"
        commandname1 = check & "%"
        cmd = New OleDbCommand(
            "SELECT * From tblsublabcmds6 WHERE tblsublabcmds6.command like ? and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" &
            tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" &
            tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" &
            tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" &
            tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" &
            tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" &
            tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))) order by tblsublabcmds6.command ", con)
        cmd.Parameters.AddWithValue("?", commandname1)
        ss = cmd.ExecuteReader
        While ss.Read
            qry = ss(1)
            ignoreword = IIf(IsDBNull(ss(9)), "", ss(9))
            blnmorewords = ss(7)
            tblind(6) = ss(0)
            If qry = "end_cmd" Then
                qry = "carriage return"
            End If
            label = label & vbNewLine & qry & Space(Math.Max(1, 40 - Len(qry))) & ignoreword
        End While
        ss.Close()
        ' Passes on to checkinlevel8 only when an eighth word exists, since cmdlevel >= 6 implies
        ' cmds(7). Otherwise this listing is shown.
        If blnmorewords = True And cmdlevel >= 6 Then
            checkinlevel8()
        Else
            outputdisp = True
            cmd_help = label
            cont_help1 = True
        End If
    End Sub
End Module
