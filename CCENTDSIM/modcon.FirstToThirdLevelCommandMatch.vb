Imports System.Data.OleDb

Partial Module modcon

    Private Sub checkthecommand_infirstlevel(ByVal cmdtyped As String, ByVal docmdpmt As String, ByVal strdocmd As String)
        Dim con1rec As OleDbDataReader
        Dim con1cmd As OleDbCommand
        Dim temp As Integer
        Dim encom As String
        Dim strsql As String
        Dim strf, strin As String
        Dim cmdpmt As String
        temp = 0
        encom = cmdtyped
        strf = ""
        ' The trailing % turns the typed word into a prefix match, so "conf" finds every
        ' first-level command starting with "conf"; encom keeps the bare word for the exact-match
        ' retry below.
        cmdtyped = cmdtyped & "%"
        'filters the records which conforms to the user command with the same command prompt and the device type
        If strdocmd = "do" And prompt <> "#" And prompt <> ">" Then 'if the command begins with do
            cmdpmt = docmdpmt
            strf = "SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? And ref = ?"
            strsql = "SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? And ref = ?"
            con1cmd = firstlevel_command(strsql, cmdtyped, cmdpmt)
            con1rec = con1cmd.ExecuteReader
        Else
            cmdpmt = prompt
            strf = "SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? And ref = ?"
            strsql = "SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? And ref = ?"
            con1cmd = firstlevel_command(strsql, cmdtyped, cmdpmt)
            con1rec = con1cmd.ExecuteReader
        End If
        'Checks the number of records retrieved for this command & for this context
        Do While (con1rec.Read)
            temp = temp + 1
        Loop
        con1rec.Close()
        'if there are no records
        If temp = 0 Then
            cmdfnd = False
        ElseIf temp >= 2 Then
            'For config-if level and config-line level
            If encom = "ip" Or encom = "dial" Or encom = "dialer" Then
                strsql = "SELECT * From tblsublabcmds WHERE command = ? and commandprompt = ? And ref = ?"
                con1cmd = firstlevel_command(strsql, encom, Trim(cmdpmt))
                con1rec = con1cmd.ExecuteReader
                If con1rec.HasRows Then
                    con1rec.Read()
                    ' Column 0 is the row index that the second level uses to find its children,
                    ' column 3 is the command word stored as scmds(0), and column 4 is the prompt
                    ' that becomes current once the command completes.
                    tblind(0) = con1rec(0)
                    strin = con1rec(4)
                    scmds(0) = con1rec(3)
                    con1rec.Close()
                    ' cmdtypedsplit(1) must exist, so a command reaching this point needs at least
                    ' two words or an index error is raised.
                    checkthecommand_inseclevel(cmdtypedsplit(1), tblind(0), strin, strdocmd, docmdpmt)
                    Exit Sub
                End If
                ' If the exact match finds nothing, the method ends with the flags unchanged and
                ' the second level is never checked.
                con1rec.Close()
            Else
                incompcmd = False
                cmdfnd = True
                ambcmd = True
                cmdstatus = True
                Exit Sub
            End If
        ElseIf temp = 1 Then
            ' strf holds the same LIKE query as strsql, so this rereads the single row that was
            ' counted above.
            con1cmd = firstlevel_command(strf, cmdtyped, cmdpmt)
            con1rec = con1cmd.ExecuteReader
            con1rec.Read()
            strin = con1rec(4)
            scmds(0) = con1rec(3)
            tblind(0) = con1rec(0)
            con1rec.Close()
            checkthecommand_inseclevel(cmdtypedsplit(1), tblind(0), strin, strdocmd, docmdpmt)
        End If
    End Sub
    ''' <summary>
    ''' OleDb binds "?" placeholders by position, not by name, so the three parameters must be added
    ''' in the order command, commandprompt, ref to match every query passed in. The current device
    ''' index dev_used_ind always fills ref.
    ''' </summary>
    Private Function firstlevel_command(ByVal strsql As String, ByVal cmdvalue As String, ByVal cmdpmt As String) As OleDbCommand
        Dim cmd As New OleDbCommand(strsql, modcon.con)
        cmd.Parameters.AddWithValue("@command", cmdvalue)
        cmd.Parameters.AddWithValue("@commandprompt", cmdpmt)
        cmd.Parameters.AddWithValue("@ref", dev_used_ind)
        Return cmd
    End Function
    Private Sub checkthecommand_inseclevel(ByVal cmdtyped As String, ByVal cmdind As Integer, ByVal prompttemp As String, ByVal strdocmd As String, ByVal docmdpmt As String)
        Dim encom As String
        Dim strinsql As String
        Dim con2cmd As OleDbCommand
        Dim con2rec As OleDbDataReader
        Dim temp As Integer
        Dim chck As String
        temp = 0
        encom = cmdtyped
        chck = "<%"
        Dim strf As String
        Dim command_final As String
        Dim strsql As String
        strf = ""
        command_final = cmdtyped
        ' The typed word is spliced into a quoted SQL literal, so each single quote is doubled
        ' before the % is appended.
        cmdtyped = Replace(cmdtyped, "'", "''") & "%"
        'filters the records which conforms to the user command with the same command prompt and the device type
        strsql = "select * from tblsublabcmds1 where command like '" & cmdtyped & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & cmdind & "' and tblsublabcmds.ref = " & dev_used_ind & ") order by tblsublabcmds1.command "
        con2cmd = New OleDbCommand(strsql, modcon.con)
        con2rec = con2cmd.ExecuteReader

        Do While (con2rec.Read)
            temp = temp + 1
        Loop
        con2rec.Close()
        'if there are no records
        If temp = 0 Then
            cmdfnd = False
            ' With no typed match, the child rows whose command starts with "<" under the same
            ' parent are passed on for further handling.
            strinsql = "SELECT * From tblsublabcmds1 WHERE command like '" & chck & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & cmdind & "' and tblsublabcmds.ref = " & dev_used_ind & ")"
            Call checkthecondwhen_iiszero_forseclevel(strinsql, prompttemp, strdocmd, docmdpmt)
        Else
            ' Several matches on "vlan" are accepted as found without setting ambcmd, and scmds(1)
            ' is fixed to "vlan".
            If temp >= 2 And Trim(command_final) = "vlan" Then
                incompcmd = False
                scmds(1) = "vlan"
                cmdfnd = True
                cmdstatus = True
            ElseIf temp >= 2 And Trim(command_final) <> "vlan" And scmds(0) <> "ipv6" Then
                incompcmd = False
                cmdfnd = True
                cmdstatus = True
                ambcmd = True
                Exit Sub
            ElseIf temp >= 2 And (encom = "route" Or encom = "router" And scmds(0) = "ipv6") Then
                strsql = "SELECT * From tblsublabcmds1 WHERE command = '" & encom & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like " & cmdind & " and tblsublabcmds.ref=" & dev_used_ind & ") order by tblsublabcmds1.command"
                con2cmd = New OleDbCommand(strsql, modcon.con)
                con2rec = con2cmd.ExecuteReader
                If con2rec.HasRows Then
                    con2rec.Read()
                    tblind(1) = con2rec(0)
                    prompt = prompttemp
                    scmds(1) = con2rec(1)
                    con2rec.Close()
                    ' More words go to the third level. Otherwise the command is marked incomplete
                    ' unless an end_cmd row completes it.
                    If UBound(cmdtypedsplit) > 1 Then
                        Call checkthecommand_inthirdlevel(cmdtypedsplit(2), prompttemp, strdocmd, docmdpmt)
                    Else
                        cmdfnd = True
                        cmdstatus = True
                        incompcmd = True
                        Call checkfor_endcmd_inthirdlevel(prompttemp)
                    End If
                    Exit Sub
                Else
                    con2rec.Close()
                    Exit Sub
                End If
            ElseIf temp = 1 Then
                ' Column 7 tells whether the command takes further words, column 8 holds the reply
                ' text, and column 2 tells whether the row carries configuration values. If column
                ' 7 is False but more words were typed, no branch is taken and cmdfnd stays False.
                cmdfnd = False
                con2cmd = New OleDbCommand(strsql, modcon.con)
                con2rec = con2cmd.ExecuteReader
                con2rec.Read()
                scmds(1) = con2rec(1)
                tblind(1) = con2rec(0)
                If con2rec.Item(7) = True And (UBound(cmdtypedsplit) > 1) Then
                    Call checkthecommand_inthirdlevel(cmdtypedsplit(2), prompttemp, strdocmd, docmdpmt)
                ElseIf con2rec.Item(7) = False And UBound(cmdtypedsplit) = 1 Then
                    ' IIf evaluates both arguments, and a DBNull reply is turned into an empty
                    ' string.
                    response = IIf(IsDBNull(con2rec.Item(8)), "", con2rec.Item(8))
                    If con2rec.Item(2) = True Then
                        Call ConfigureDevice_inseclevel(strsql, prompttemp)
                    End If
                    cmdfnd = True
                    incompcmd = False
                    cmdstatus = True
                    prompt = prompttemp
                    ' Leaving every interface-level prompt clears the current interface name.
                    ' Leaving range mode clears range slots 1 to 12, while slot 0 is not touched.
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    If prompt <> "(config-if-range)#" Then
                        For temp = 1 To 12
                            ifacetype_range(temp) = "nill"
                        Next
                    End If
                ElseIf (con2rec.Item(7) = True And UBound(cmdtypedsplit) <= 1) Then
                    cmdfnd = True
                    cmdstatus = True
                    incompcmd = True
                    tblind(1) = con2rec(0)
                    Call checkfor_endcmd_inthirdlevel(prompttemp)
                End If
            End If
        End If
        ' When an earlier branch has already closed the reader, closing it again does nothing.
        con2rec.Close()
    End Sub
    ''' <summary>
    ''' Looks for an "end_cmd" child under the chosen first- and second-level rows. Its presence
    ''' lets a command stop after two words, and it supplies the values to apply.
    ''' </summary>
    Private Sub checkfor_endcmd_inthirdlevel(ByVal prompttemp As String)
        Dim con20rec As OleDbDataReader
        Dim con20cmd As OleDbCommand
        Dim strsql As String
        Dim encom As String = "end_cmd"
        Dim i, l, j As Integer
        Dim denom As Integer
        Dim cmdtoexe As String
        strsql = "SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like '" & encom & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )) "
        con20cmd = New OleDbCommand(strsql, modcon.con)
        con20rec = con20cmd.ExecuteReader
        If con20rec.HasRows Then
            con20rec.Read()
            incompcmd = False
            ' Column 3 gives the value count. Columns 4 to 6 fill the first three slots and column
            ' 11 fills a fourth, after which the loop stops. For a count of 2, rvbles gets columns
            ' 4 and 5. For a count of 5, it gets columns 4, 5, 6 and 11, and the last slot stays
            ' empty.
            If con20rec(2) = True Then
                denom = con20rec(3)
                ' A count of 0 gives ReDim rvbles(-1), which is an empty array, and the loop does
                ' not run.
                ReDim rvbles(denom - 1)
                i = 4
                l = 0
                For j = 0 To denom - 1
                    If i > 6 Then
                        rvbles(l) = con20rec(11)
                        Exit For
                    Else
                        rvbles(l) = con20rec(i)
                        l = l + 1
                        i = i + 1
                    End If
                Next
                cmdtoexe = scmds(0) & " " & scmds(1) & "" & scmds(2)
                ' The prompt is tested before it is replaced by prompttemp below, so the choice
                ' between the two handlers depends on the prompt the command was typed at. Device
                ' index 2 always goes to ConfigureDevice.
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    Call add_int_details(rvbles, cmdtoexe)
                Else
                    Call ConfigureDevice(rvbles, cmdtoexe)
                End If
            End If
            prompt = prompttemp
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If
            If prompt <> "(config-if-range)#" Then
                For j = 1 To 12
                    ifacetype_range(j) = "nill"
                Next
            End If
        End If
        con20rec.Close()
    End Sub
    ''' <summary>
    ''' Reruns the second-level query and applies the values from its first row using the same
    ''' column layout as the end_cmd handlers. The command text is built from the first two stored
    ''' words only.
    ''' </summary>
    Private Sub ConfigureDevice_inseclevel(ByVal strtmpsql As String, ByVal prompttemp As String)
        Dim cmdtoexe As String
        Dim rec1cmd As OleDbCommand
        Dim rec1rec As OleDbDataReader
        Dim denom, i, l As Integer
        Dim j As Integer
        rec1cmd = New OleDbCommand(strtmpsql, modcon.con)
        rec1rec = rec1cmd.ExecuteReader
        ' The caller reaches this only after the same query returned exactly one row, so Read is
        ' expected to succeed.
        rec1rec.Read()
        denom = rec1rec(3)
        ReDim rvbles(denom - 1)
        i = 4
        l = 0
        For j = 0 To denom - 1
            If i > 6 Then
                rvbles(l) = rec1rec(11)
                Exit For
            Else
                rvbles(l) = rec1rec(i)
                l = l + 1
                i = i + 1
            End If
        Next
        cmdtoexe = scmds(0) & " " & scmds(1)
        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            Call add_int_details(rvbles, cmdtoexe)
        Else
            Call ConfigureDevice(rvbles, cmdtoexe)
        End If
        rec1rec.Close()
    End Sub
    Private Sub checkthecommand_inthirdlevel(ByVal cmdtyped As String, ByVal prompttemp As String, ByVal strdocmd As String, ByVal docmdpmt As String)
        Dim con3rec As OleDbDataReader
        Dim con3cmd As OleDbCommand
        Dim temp As Integer
        Dim k As Integer
        Dim chck As String
        Dim command_final As String
        Dim strsql As String
        Dim y As String
        k = 0
        chck = "<%"
        command_final = cmdtyped
        ' cmdfnd starts False so that every path below either sets it or leaves the command
        ' reported as not found.
        cmdfnd = False
        cmdtyped = Replace(cmdtyped, "'", "''") & "%"
        cmdfnd = False
        Dim strtmp As String
        Dim strf As String = ""
        Dim j As Double
        'filters the records which conforms to the user command with the same command prompt and the device type
        strsql = "SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like '" & cmdtyped & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like " & tblind(1) & " and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like " & tblind(0) & " and tblsublabcmds.ref = " & dev_used_ind & " ))"
        con3cmd = New OleDbCommand(strsql, modcon.con)
        con3rec = con3cmd.ExecuteReader
        Do While (con3rec.Read)
            k = k + 1
        Loop
        con3rec.Close()
        If k = 0 Then
            cmdfnd = False
            'NO RECORDS FETCHED FROM THE DATABASE TABLE:BUT THERE IS A POSSIBILITY OF THE COMMAND BEING REMOVED TO ANOTHER LEVEL
            strf = "SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like '" & chck & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )) order by tblsublabcmds2.command "
            Call checkthecondwhen_iiszero_forthirdlevel(strf, prompttemp)
        Else
            ' Several matches that are not "vlan" fall through every branch, leaving cmdfnd False
            ' and the other flags unchanged.
            If k >= 2 And Trim(command_final) = "vlan" Then
                incompcmd = False
                cmdfnd = True
                cmdstatus = True
                ambcmd = True
                Exit Sub
            ElseIf k = 1 Then
                'since there are no duplicate records,check if the user stops at this level&accepts the default configuration specified in the database or he wants to customize & go to the next level
                con3cmd = New OleDbCommand(strsql, modcon.con)
                con3rec = con3cmd.ExecuteReader
                con3rec.Read()
                scmds(2) = con3rec(1)
                tblind(2) = con3rec(0)
                ' A fourth word exists only when the upper bound exceeds 2. In that case cmdfnd is
                ' cleared and the fourth level decides the outcome.
                If con3rec.Item(7) = True And (UBound(cmdtypedsplit) > 2) Then
                    cmdstatus = True
                    incompcmd = False
                    cmdfnd = False
                    Call checkthecommand_infourthlevel(cmdtypedsplit(3), prompttemp)
                ElseIf con3rec.Item(7) = False And UBound(cmdtypedsplit) = 2 Then
                    response = IIf(IsDBNull(con3rec.Item(8)), "", con3rec.Item(8))
                    If con3rec.Item(2) = True Then
                        y = con3rec.Item(3)
                        ' The count is read as text and converted, so a non-numeric column 3
                        ' raises an error here. The fill follows the same 4, 5, 6, then 11 column
                        ' rule as the other handlers.
                        ReDim rvbles(CDbl(y) - 1)
                        k = 4
                        temp = 0
                        For j = 0 To CDbl(y) - 1
                            If k > 6 Then
                                rvbles(temp) = con3rec(11)
                                Exit For
                            Else
                                rvbles(temp) = con3rec(k)
                                temp = temp + 1
                                k = k + 1
                            End If
                        Next
                        ' All three matched words are joined with spaces to form the command text
                        ' that is passed on.
                        strtmp = scmds(0) & " " & scmds(1) & " " & scmds(2)
                        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                            Call add_int_details(rvbles, strtmp)
                        Else
                            Call ConfigureDevice(rvbles, strtmp)
                        End If
                    End If
                    cmdfnd = True
                    incompcmd = False
                    cmdstatus = True
                    prompt = prompttemp
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    If prompt <> "(config-if-range)#" Then
                        For k = 1 To 12
                            ifacetype_range(k) = "nill"
                        Next
                    End If
                ElseIf (con3rec.Item(7) = True And UBound(cmdtypedsplit) <= 2) Then
                    cmdfnd = True
                    cmdstatus = True
                    incompcmd = True
                    tblind(2) = con3rec(0)
                    Call checkfor_endcmd_infourthlevel(prompttemp)
                End If
            End If
        End If
        con3rec.Close()
    End Sub
    ''' <summary>
    ''' This is the three-level counterpart of checkfor_endcmd_inthirdlevel. tblind(2), tblind(1)
    ''' and tblind(0) must all be set by the earlier levels for the nested query to reach the right
    ''' row.
    ''' </summary>
    Private Sub checkfor_endcmd_infourthlevel(ByVal prompttemp As String)
        Dim con40rec As OleDbDataReader
        Dim con40cmd As OleDbCommand
        Dim strsql As String
        Dim encom As String = "end_cmd"
        Dim i, l, j As Integer
        Dim denom As Integer
        Dim cmdtoexe As String
        strsql = "SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like '" & encom & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))) "
        con40cmd = New OleDbCommand(strsql, modcon.con)
        'check if there are no records for this command with this ending command
        con40rec = con40cmd.ExecuteReader
        If con40rec.HasRows Then
            con40rec.Read()
            incompcmd = False
            If con40rec(2) = True Then
                denom = con40rec(3)
                ReDim rvbles(denom - 1)
                i = 4
                l = 0
                For j = 0 To denom - 1
                    If i > 6 Then
                        rvbles(l) = con40rec(11)
                        Exit For
                    Else
                        rvbles(l) = con40rec(i)
                        l = l + 1
                        i = i + 1

                    End If
                Next
                ' scmds(3) is never set in this method, so the fourth word comes from whatever
                ' value the array already holds.
                cmdtoexe = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3)
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    Call add_int_details(rvbles, cmdtoexe)
                Else
                    Call ConfigureDevice(rvbles, cmdtoexe)
                End If
            End If
            ' The new prompt is applied whether or not values were configured, so long as an
            ' end_cmd row exists. Without one, the prompt stays unchanged.
            prompt = prompttemp
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If
            If prompt <> "(config-if-range)#" Then
                For j = 1 To 12
                    ifacetype_range(j) = "nill"
                Next
            End If
        End If
        con40rec.Close()
    End Sub
End Module
