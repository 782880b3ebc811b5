' Matches the eighth word of a typed command against nested command tables, in which each row's
' ref column points to the chosen row of the table one level up, starting from the device's root
' row. The indexes of rows already matched are kept in tblind and their text in scmds, shared with
' the other level handlers; each handler fills its own slot before it moves to the next level or
' checks for an end_cmd marker. The outcome is reported through the shared flags cmdfnd,
' cmdstatus, incompcmd and ambcmd. A completed command is passed with its variables to
' add_int_details or ConfigureDevice. The fifth-level path used when the typed word matches only
' placeholder rows is also here.
Partial Module modcon
    ''' <summary>
    ''' Requires tblind(0) to tblind(6) to hold the indexes already matched for the first seven
    ''' words; cmdtyped is the eighth word and prompttemp the prompt to show once the command
    ''' completes.
    ''' </summary>
    Private Sub checkthecommand_ineighthlevel(ByVal cmdtyped As String, ByVal prompttemp As String)
        Dim ques As String = "<%"
        Dim com, cmdsql As String
        Dim cmdread As OleDb.OleDbCommand
        Dim readcmd As OleDb.OleDbDataReader
        Dim count As Integer = 0
        com = cmdtyped
        ' The trailing % makes the LIKE a prefix match, so an abbreviation such as "sh" matches
        ' every row whose command starts with those letters.
        cmdtyped = cmdtyped & "%"
        cmdfnd = False
        Dim str As String = ""
        ' The nested IN clauses limit the candidates to children of the rows already chosen at
        ' levels 0 to 6, under the root row whose ref is dev_used_ind.
        cmdsql = "SELECT * From tblsublabcmds7 WHERE " & "tblsublabcmds7.command like ? and ref in(" & _
                        "SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref " & _
                        "in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(" & _
                        "SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " & _
                        " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref " & _
                        "in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(" & _
                        "SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(" & _
                        "SELECT tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))) "


        cmdread = New OleDb.OleDbCommand(cmdsql, con)
        ' OleDb binds ? parameters by position, so this single value fills the one placeholder in
        ' the LIKE.
        cmdread.Parameters.AddWithValue("?", cmdtyped)
        readcmd = cmdread.ExecuteReader
        ' Only the number of matching rows is needed here; the row data is read later by running
        ' the same query again.
        While readcmd.Read()
            count = count + 1
        End While
        readcmd.Close()
        If count = 0 Then
            cmdfnd = False
            ' With no literal match, rows whose command text starts with "<" are fetched instead,
            ' and the handler tests the typed word against each of them.
            cmdsql = "SELECT * From tblsublabcmds7 WHERE " & "tblsublabcmds7.command like '" & ques & "' and ref in(" & _
          "SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref " & _
          "in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(" & _
          "SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " & _
          " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref " & _
          "in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(" & _
          "SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(" & _
          "select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))) "
            checkthecondwhen_iiszero_foreighthlevel(cmdsql, prompttemp)
        ElseIf count >= 2 Then

            ' Two or more prefix matches make the abbreviation ambiguous; the flags record that,
            ' and nothing is stored for this level.
            incompcmd = False
            cmdfnd = True
            cmdstatus = True
            ambcmd = True
            Exit Sub
        ElseIf count = 1 Then
            ' The same query runs again to read the single match, because the first reader was
            ' already closed after counting.
            cmdread = New OleDb.OleDbCommand(cmdsql, con)
            cmdread.Parameters.AddWithValue("?", cmdtyped)
            readcmd = cmdread.ExecuteReader
            readcmd.Read()
            ' Column 1 holds the command text and column 0 the row's index, which later queries
            ' use to find its children.
            scmds(7) = readcmd(1)
            tblind(7) = readcmd(0)
            ' Column 7 marks a row with child commands. A UBound greater than 7 means a ninth word
            ' was typed, so matching moves on to the next level with it.
            If readcmd(7) = True And UBound(cmdtypedsplit) > 7 Then
                cmdfnd = False
                checkthecommand_inninethlevel(cmdtypedsplit(8), prompttemp)
            ElseIf readcmd(7) = False And UBound(cmdtypedsplit) = 7 Then
                ' Response text comes from column 8, with a database null turned into an empty
                ' string.
                response = IIf(IsDBNull(readcmd(8)) = True, "", readcmd(8))
                ' Column 2 flags a row that carries variables, and column 3 gives how many.
                If readcmd(2) = True Then
                    Dim num_rvbles As String
                    Dim j, ctr As Integer
                    Dim i As Double
                    num_rvbles = readcmd(3)
                    ReDim rvbles(num_rvbles - 1)
                    ' Variables come from columns 4 to 6, and the fourth from column 11, after
                    ' which the loop stops. For example, 2 variables read columns 4 and 5; 4
                    ' variables read 4, 5, 6 and 11; with 5 the last slot stays empty.
                    j = 4
                    ctr = 0
                    For i = 0 To num_rvbles - 1 Step 1
                        If j > 6 Then
                            rvbles(ctr) = readcmd(11)
                            Exit For
                        Else
                            rvbles(ctr) = readcmd(j)
                        End If
                        ctr += 1
                        j += 1
                    Next
                    ' The full command line is rebuilt from the eight matched words, separated by
                    ' single spaces, for the configuration routine.
                    str = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6) & " " & _
     scmds(7)
                    ' The prompt tested here is still the current mode, not prompttemp; interface
                    ' and subinterface modes go to add_int_details unless dev_used_ind is 2.
                    If ((prompt = "(config-if)#") Or (prompt = "(config-subif)#")) And dev_used_ind <> 2 Then
                        add_int_details(rvbles, str)
                    Else
                        ConfigureDevice(rvbles, str)
                    End If
                End If
                cmdfnd = True
                incompcmd = False
                cmdstatus = True
                ' Switching to prompttemp only after configuring keeps the check above tied to the
                ' mode the command was typed in.
                prompt = prompttemp
                ' Leaving interface, line and subinterface modes clears the remembered interface
                ' type.
                If prompt <> "(config-if)#" And (prompt <> "(config-line)#" And prompt <> "(config-subif)#") Then
                    ifacetype = "nill"
                End If
                If prompt <> "(config-if-range)#" Then
                    ' count is reused as the loop index, since the row count is no longer needed
                    ' once this branch was chosen. Each of the 12 range entries is cleared unless
                    ' the prompt is range mode.
                    For count = 1 To 12

                        ifacetype_range(count) = "nill"
                    Next
                End If
            ElseIf readcmd(7) = True And UBound(cmdtypedsplit) <= 7 Then
                ' A row with children but no further word typed: the command is incomplete unless
                ' an end_cmd row below it allows it to stand alone.
                cmdfnd = True
                cmdstatus = True
                incompcmd = True
                tblind(7) = readcmd(0)
                checkfor_endcmd_inninethlevel(prompttemp)
            End If

        End If
        ' Closes the reader opened in the single-match branch; in the zero-match branch it was
        ' already closed after counting, and closing it again has no effect.
        readcmd.Close()

    End Sub
    ''' <summary>
    ''' Called when the eighth word matched a row with children but nothing followed it. Looks in
    ''' the ninth-level table for an end_cmd child of tblind(7); finding one means the command may
    ''' end here.
    ''' </summary>
    Private Sub checkfor_endcmd_inninethlevel(ByVal prompttemp As String)
        Dim read As OleDb.OleDbCommand
        Dim str As String
        Dim readcmd As OleDb.OleDbDataReader
        Dim sqlcmd As String
        Dim temp1, p1 As Integer
        Dim num_rvbles As Integer
        Dim i, j As Integer
        Dim cmdend As String = "end_cmd"
        sqlcmd = "SELECT * From tblsublabcmds8 WHERE " & "tblsublabcmds8.command like '" & cmdend & "' and ref in (" & _
                     "SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in (" & _
                     "SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in (" & _
                     "SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in (" & _
                     "SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' and ref in (" & _
                     "SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in (" & _
                     "SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in (" & _
                     "SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (" & _
                     "select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))))))) "

        read = New OleDb.OleDbCommand(sqlcmd, con)
        readcmd = read.ExecuteReader
        If (readcmd.HasRows) Then
            readcmd.Read()
            ' The caller set incompcmd; finding end_cmd clears it, and if no such row exists it
            ' stays set.
            incompcmd = False
            If readcmd(2) = True Then
                num_rvbles = readcmd(3)
                ReDim rvbles(num_rvbles - 1)
                ' Same column scheme as the eighth level: columns 4 to 6, then 11, for at most
                ' four variables.
                p1 = 4
                temp1 = 0
                For i = 0 To num_rvbles - 1 Step 1
                    If p1 > 6 Then
                        rvbles(temp1) = readcmd(11)
                        Exit For
                    Else
                        rvbles(temp1) = readcmd(p1)
                    End If
                    temp1 = temp1 + 1
                    p1 = p1 + 1
                Next
                ' Unlike the eighth level, scmds(8) is appended too, so the line carries whatever
                ' that slot holds at this point.
                str = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6) & " " & _
     scmds(7) & " " & scmds(8)
                If ((prompt = "(config-if)#") Or (prompt = "(config-subif)#")) And dev_used_ind <> 2 Then
                    add_int_details(rvbles, str)
                Else
                    ConfigureDevice(rvbles, str)
                End If
            End If
            ' Prompt and interface state are updated only when an end_cmd row exists.
            prompt = prompttemp
            If prompt <> "(config-if)#" And (prompt <> "(config-line)#" And prompt <> "(config-subif)#") Then
                ifacetype = "nill"
            End If
            If prompt <> "(config-if-range)#" Then
                For j = 1 To 12

                    ifacetype_range(j) = "nill"
                Next
            End If
        End If
        readcmd.Close()
    End Sub
    ''' <summary>
    ''' Handles a fifth word that matched no literal command: strsql should select the placeholder
    ''' rows at that level, and each is tested with syntaxtblecheck against cmdtypedsplit(4) until
    ''' one accepts it. The first accepted row decides the outcome and ends the loop.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forfifthlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim cmdendcmd As String = "end_cmd"
        Dim scmd As OleDb.OleDbCommand
        Dim temp As String = ""
        Dim i As Integer = 0
        Dim ssql As String

        scmd = New OleDb.OleDbCommand(strsql, con)
        Dim rdcmd As OleDb.OleDbDataReader
        rdcmd = scmd.ExecuteReader

        While (rdcmd.Read)
            cmd = rdcmd(1)
            cmdval = cmdtypedsplit(4)
            ' Rows whose syntax rejects the word are skipped; if none accepts it, the flags stay
            ' as the caller left them.
            If syntaxtblecheck(cmd, cmdval) = True Then
                cmdstatus = True
                ' Has children and no sixth word: incomplete, unless the fifth-level table holds
                ' an end_cmd child, which condtocheck_endcommand checks with the five words joined
                ' in ssql.
                If rdcmd(7) = True And UBound(cmdtypedsplit) <= 4 Then
                    cmdfnd = True
                    cmdstatus = True
                    incompcmd = True
                    tblind(4) = rdcmd(0)
                    temp = "SELECT * From tblsublabcmds5 WHERE " & "tblsublabcmds5.command like '" & cmdendcmd & "' and ref in(" & _
                         "SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " & _
                        " and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in (" & _
                        "SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in (" & _
                        "SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (" & _
                        "select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))) "
                    ssql = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4)

                    condtocheck_endcommand(temp, prompttemp, ssql)
                    Exit While
                ElseIf rdcmd(7) = False And UBound(cmdtypedsplit) >= 5 Then
                    Exit While
                ElseIf rdcmd(7) = False And UBound(cmdtypedsplit) = 4 And rdcmd(2) = False Then


                    ' Leaf row, exactly five words, no variables: a complete command, so only the
                    ' response and prompt state are set.
                    incompcmd = False
                    prompt = prompttemp
                    cmdfnd = True
                    response = IIf(IsDBNull(rdcmd(8)) = True, "", rdcmd(8))
                    If prompt <> "(config-if)#" And (prompt <> "(config-line)#" And prompt <> "(config-subif)#") Then
                        ifacetype = "nill"
                    End If
                    If prompt <> "(config-if-range)#" Then
                        For i = 1 To 12

                            ifacetype_range(i) = "nill"
                        Next
                    End If
                    Exit While
                ElseIf rdcmd(7) = True And UBound(cmdtypedsplit) > 4 Then
                    ' Only flags the match; the descent to the child level happens below.
                    cmdfnd = True
                End If

                ' Reached by a leaf row with variables and exactly five words, since the first
                ' branch exits and the third needs column 2 false;
                ' checkfor_incompcommand_infifthlevel receives the original query.
                If rdcmd(2) = True And UBound(cmdtypedsplit) = 4 Then
                    incompcmd = False
                    cmdfnd = True

                    checkfor_incompcommand_infifthlevel(strsql, prompttemp)
                    Exit While

                End If
                ' Reached when the row has children and a sixth word exists; tblind(4) is set
                ' before descending so the sixth-level query can find this row's children.
                If rdcmd(7) = True Then
                    tblind(4) = rdcmd(0)
                    checkthecommand_insixthlevel(cmdtypedsplit(5), prompttemp)
                    Exit While
                End If
            End If
        End While
        rdcmd.Close()

    End Sub
End Module
