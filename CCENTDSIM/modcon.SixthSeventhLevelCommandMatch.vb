' Resolves the sixth and seventh words of a typed command against tblsublabcmds5 and
' tblsublabcmds6, where each row's ref must point at the row chosen one level up, back to a root
' row in tblsublabcmds whose ref equals dev_used_ind. The checkthecommand routines prefix-match
' one word. On a single match they store the word's text in scmds and its tbl_index in tblind,
' then either descend a level, apply the finished command, or mark it incomplete and look for an
' end_cmd row. Applying a command copies up to four values from the row into rvbles and hands
' them, with the joined words, to add_int_details or ConfigureDevice. It then restores prompt from
' prompttemp and clears the interface-type state. Everything runs through module-level state
' (scmds, tblind, cmdtypedsplit, rvbles, prompt and the cmdfnd, cmdstatus, incompcmd and ambcmd
' flags), so slots 0 to 4 of scmds and tblind must already be filled before either level runs.
Imports CCENTDSIM.dllfornetdes
Imports CiscoConfProfCCENTDemo
Imports AxAcroPDFLib
Imports AcroPDFLib


Imports System.Resources

Partial Module modcon

    ''' <summary>
    ''' Looks in tblsublabcmds5 for a row whose command is literally end_cmd beneath the node chain
    ''' tblind(0) to tblind(4); if one exists, the pending command is completed from that row
    ''' instead of being left incomplete.
    ''' </summary>
    Private Sub checkfor_endcmd_insixthlevel(ByVal prompttemp As String)
        Dim cmdend, cstream, sql As String
        Dim index As Integer
        Dim nor, norind As Integer
        Dim cmdend_end As String = "end_cmd"
        Dim cmd As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader
        ' Each nested IN narrows ref to the tbl_index chosen at the level above, and the innermost
        ' select anchors the chain to the current device through dev_used_ind, so a row only
        ' matches if every earlier choice lies on its path.
        sql = "SELECT * From tblsublabcmds5 WHERE tblsublabcmds5.command like " & "'" & cmdend_end & "' and ref in (SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like " & "'" & tblind(4) & "' and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like " & "'" & tblind(3) & "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like " & "'" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like " & "'" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like " & "'" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))))"
        cmd = New OleDb.OleDbCommand(sql, con)
        rs = cmd.ExecuteReader
        ' With no end_cmd row nothing is changed here, so incompcmd keeps whatever value the
        ' caller set.
        If rs.HasRows Then
            rs.Read()
            incompcmd = False
            ' Column 2 marks a row that carries configuration values; column 3 holds how many
            ' there are.
            If rs(2) = True Then
                nor = rs(3)
                ReDim rvbles(nor - 1)
                norind = 4
                index = 0
                ' Values come from columns 4, 5 and 6, and a fourth value comes from column 11,
                ' after which the loop stops. For example, nor = 2 fills rvbles(0) and rvbles(1)
                ' from columns 4 and 5. With nor = 5, slots 0 to 2 come from columns 4 to 6, slot
                ' 3 from column 11, and slot 4 stays Nothing. With nor = 0, ReDim gives an empty
                ' array and the loop does not run.
                For i As Integer = 0 To nor - 1
                    If norind > 6 Then
                        rvbles(index) = rs(11)
                        Exit For
                    Else
                        rvbles(index) = rs(norind)
                        index = index + 1
                        norind = norind + 1
                    End If
                Next
                ' The six stored words joined by single spaces form the command text passed on
                ' with the values.
                cmdend = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5)
                ' This test reads prompt before it is overwritten from prompttemp below, so it
                ' sees the mode the command was typed in.
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    Call add_int_details(rvbles, cmdend)
                Else
                    Call ConfigureDevice(rvbles, cmdend)
                End If
            End If
            ' prompt is restored only after the command has been applied, so the mode test above
            ' is not affected.
            prompt = prompttemp
            ' ifacetype is kept only while the restored prompt is an interface, line or
            ' subinterface mode; otherwise it is reset to "nill".
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If
            ' Slots 1 to 12 of ifacetype_range are cleared unless the prompt is interface-range
            ' mode; slot 0 is never touched here.
            If prompt <> "(config-if-range)#" Then
                For h As Integer = 1 To 12
                    ifacetype_range(h) = "nill"
                Next
            End If

        End If
        rs.Close()
    End Sub
    ''' <summary>
    ''' Matches cmdtyped, the sixth word, as a prefix of a command under tblind(4). Zero matches go
    ''' to the '&lt;' fallback, two or more set ambcmd, and exactly one is followed by descending,
    ''' applying or marking the command incomplete.
    ''' </summary>
    Private Sub checkthecommand_insixthlevel(ByVal cmdtyped As String, ByVal prompttemp As String)

        Dim cmdstat As Integer = 0
        Dim cmdtyped_neg As String = "<%"
        Dim cmdtyped1 As String = cmdtyped
        ' Doubling single quotes keeps a typed apostrophe from ending the SQL string literal; the
        ' trailing % turns the word into a prefix pattern, so "sh" matches "show".
        cmdtyped = Replace(cmdtyped, "'", "''")
        cmdtyped = cmdtyped & "%"
        cmdfnd = False
        Dim cstream, norind As Integer
        Dim nor, sql, sql_neg As String
        Dim cmd1 As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader
        Dim cmdend, cmdend_end As String
        sql = "SELECT * From tblsublabcmds5 WHERE tblsublabcmds5.command like " & "'" & cmdtyped & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like " & "'" & tblind(4) & "' " & " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like " & "'" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like " & "'" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like " & "'" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like " & "'" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))) "
        cmd1 = New OleDb.OleDbCommand(sql, con)
        rs = cmd1.ExecuteReader
        ' Rows are only counted here; the reader is closed and the query re-run below to read the
        ' single match.
        While (rs.Read())
            cmdstat = cmdstat + 1
        End While
        rs.Close()
        If cmdstat = 0 Then
            cmdfnd = False
            Dim sql_neginsixthlevel As String

            ' LIKE '<%' selects rows whose command begins with '<', under the same parent chain;
            ' the fallback routine decides what to do with them.
            sql_neginsixthlevel = "SELECT * From tblsublabcmds5 WHERE tblsublabcmds5.command like " & "'" & cmdtyped_neg & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like " & "'" & tblind(4) & "' " & " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like " & "'" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like " & "'" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like " & "'" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like " & "'" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))) "
            Call checkthecondwhen_iiszero_forsixthlevel(sql_neginsixthlevel, prompttemp)
        Else
            ' Two or more prefix matches make the word ambiguous. Exit Sub skips the final Close,
            ' which is harmless because the counting reader was already closed.
            If cmdstat >= 2 Then
                incompcmd = False
                cmdfnd = True
                cmdstatus = True
                ambcmd = True
                Exit Sub
            ElseIf cmdstat = 1 Then
                ' A fresh reader is needed because the counting reader was consumed and closed; rs
                ' stays open while any deeper routine runs.
                cmd1 = New OleDb.OleDbCommand(sql, con)
                rs = cmd1.ExecuteReader
                rs.Read()
                ' Column 1 is the matched command's full text and column 0 its tbl_index; both are
                ' recorded so that deeper levels and cmdend can use them.
                scmds(5) = rs(1)
                tblind(5) = rs(0)
                ' Column 7 marks a node that takes further words. With UBound above 5 a seventh
                ' word exists at cmdtypedsplit(6), and the match is delegated to the next level,
                ' which sets cmdfnd itself.
                If rs(7) = True And UBound(cmdtypedsplit) > 5 Then
                    cmdfnd = False
                    Call checkthecommand_inseventhlevel(cmdtypedsplit(6), prompttemp)
                ElseIf rs(7) = False And UBound(cmdtypedsplit) = 5 Then
                    ' IIf evaluates both arguments, which is harmless here because reading rs(8)
                    ' does not fail on DBNull; the null test only chooses between "" and the
                    ' value.
                    response = IIf(IsDBNull(rs(8)), "", rs(8))
                    If rs(2) = True Then
                        nor = rs(3)
                        ReDim rvbles(nor - 1)
                        norind = 4
                        cstream = 0
                        ' Same extraction as in checkfor_endcmd_insixthlevel: columns 4 to 6, then
                        ' column 11 as the fourth value.
                        For i As Double = 0 To nor - 1
                            If norind > 6 Then
                                rvbles(cstream) = rs(11)
                                Exit For
                            Else
                                rvbles(cstream) = rs(norind)
                                cstream = cstream + 1
                                norind = norind + 1
                            End If
                        Next
                        cmdend = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5)
                        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                            Call add_int_details(rvbles, cmdend)
                        Else
                            Call ConfigureDevice(rvbles, cmdend)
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
                        ' cmdstat is free to reuse as the loop counter because the match count is
                        ' no longer needed in this branch.
                        For cmdstat = 1 To 12
                            ifacetype_range(cmdstat) = "nill"
                        Next
                    End If
                ElseIf rs(7) = True And UBound(cmdtypedsplit) <= 5 Then
                    cmdfnd = True
                    cmdstatus = True
                    incompcmd = True
                    ' tblind(5) already holds this value from above; it must be set before the
                    ' end_cmd search, which filters on it.
                    tblind(5) = rs(0)
                    Call checkfor_endcmd_inseventhlevel(prompttemp)

                End If
            End If
        End If
        rs.Close()
    End Sub
    ''' <summary>
    ''' Seventh-level counterpart of checkfor_endcmd_insixthlevel: it searches tblsublabcmds6 under
    ''' the chain ending at tblind(5) and applies the command with seven joined words.
    ''' </summary>
    Private Sub checkfor_endcmd_inseventhlevel(ByVal prompttemp As String)
        Dim cmdend, cstream, sql As String
        Dim index As Integer
        Dim nor, norind As Integer
        Dim cmdend_end As String = "end_cmd"
        Dim cmd As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader
        ' The chain is one level deeper, so tblind(0) to tblind(5) must all hold indexes chosen
        ' earlier in this command.
        sql = "SELECT * From tblsublabcmds6 WHERE tblsublabcmds6.command like " & "'" & cmdend_end & "' and ref in (SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like " & "'" & tblind(5) & "' and ref in (SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like " & "'" & tblind(4) & "' and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like " & "'" & tblind(3) & "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like " & "'" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like " & "'" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like " & "'" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))))"
        cmd = New OleDb.OleDbCommand(sql, con)
        rs = cmd.ExecuteReader
        If rs.HasRows Then
            rs.Read()
            incompcmd = False
            ' Column meanings and the four-value limit match the sixth-level version: columns 4 to
            ' 6, then column 11.
            If rs(2) = True Then
                nor = rs(3)
                ReDim rvbles(nor - 1)
                norind = 4
                index = 0
                For i As Integer = 0 To nor - 1
                    If norind > 6 Then
                        rvbles(index) = rs(11)
                        Exit For
                    Else
                        rvbles(index) = rs(norind)
                        index = index + 1
                        norind = norind + 1
                    End If
                Next
                ' scmds(6) is joined as well, so it must hold the seventh word recorded by
                ' checkthecommand_inseventhlevel.
                cmdend = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6)
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    Call add_int_details(rvbles, cmdend)
                Else
                    Call ConfigureDevice(rvbles, cmdend)
                End If
            End If
            ' As above, prompt is restored only after the mode test has chosen between
            ' add_int_details and ConfigureDevice.
            prompt = prompttemp
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If
            If prompt <> "(config-if-range)#" Then
                For h As Integer = 1 To 12
                    ifacetype_range(h) = "nill"
                Next
            End If

        End If
        rs.Close()
    End Sub
    ''' <summary>
    ''' Handles the seventh word (cmdtypedsplit(6)) under tblind(5), with the same zero, ambiguous
    ''' and single-match outcomes as the sixth level, storing results in scmds(6) and tblind(6).
    ''' </summary>
    Private Sub checkthecommand_inseventhlevel(ByVal cmdtyped As String, ByVal prompttemp As String)

        Dim cmdstat As Integer = 0
        Dim cmdtyped_neg As String = "<%"
        Dim cmdtyped1 As String = cmdtyped
        cmdtyped = Replace(cmdtyped, "'", "''")
        cmdtyped = cmdtyped & "%"
        cmdfnd = False
        Dim cstream, norind As Integer
        Dim nor, sql, sql_neg As String
        Dim cmd1 As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader
        Dim cmdend, cmdend_end As String
        ' One more nested IN than the sixth-level query, so the match must lie under tblind(5) as
        ' well.
        sql = "SELECT * From tblsublabcmds6 WHERE tblsublabcmds6.command like " & "'" & cmdtyped & "' and ref in (SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like " & "'" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like " & "'" & tblind(4) & "' " & " and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like " & "'" & tblind(3) & "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like " & "'" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like " & "'" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like " & "'" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))))) "
        cmd1 = New OleDb.OleDbCommand(sql, con)
        rs = cmd1.ExecuteReader
        While (rs.Read())
            cmdstat = cmdstat + 1
        End While
        rs.Close()
        If cmdstat = 0 Then
            cmdfnd = False
            Dim sql_neginsevenlevel As String

            sql_neginsevenlevel = "SELECT * From tblsublabcmds6 WHERE tblsublabcmds6.command like " & "'" & cmdtyped_neg & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like " & "'" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like " & "'" & tblind(4) & "' " & " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like " & "'" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like " & "'" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like " & "'" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like " & "'" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))) "
            ' A zero-match result goes to the seventh-level fallback with the '<'-prefix query.
            Call checkthecondwhen_iiszero_forseventhlevel(sql_neginsevenlevel, prompttemp)
        Else
            If cmdstat >= 2 Then
                incompcmd = False
                cmdfnd = True
                cmdstatus = True
                ambcmd = True
                Exit Sub
            ElseIf cmdstat = 1 Then
                cmd1 = New OleDb.OleDbCommand(sql, con)
                rs = cmd1.ExecuteReader
                rs.Read()
                scmds(6) = rs(1)
                tblind(6) = rs(0)
                ' Column 7 again marks a node that takes further words; an eighth word at
                ' cmdtypedsplit(7) sends matching on to checkthecommand_ineighthlevel.
                If rs(7) = True And UBound(cmdtypedsplit) > 6 Then
                    cmdfnd = False
                    Call checkthecommand_ineighthlevel(cmdtypedsplit(7), prompttemp)
                ElseIf rs(7) = False And UBound(cmdtypedsplit) = 6 Then
                    response = IIf(IsDBNull(rs(8)), "", rs(8))
                    If rs(2) = True Then
                        nor = rs(3)
                        ReDim rvbles(nor - 1)
                        norind = 4
                        cstream = 0
                        For i As Double = 0 To nor - 1
                            If norind > 6 Then
                                rvbles(cstream) = rs(11)
                                Exit For
                            Else
                                rvbles(cstream) = rs(norind)
                                cstream = cstream + 1
                                norind = norind + 1
                            End If
                        Next
                        cmdend = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6)
                        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                            Call add_int_details(rvbles, cmdend)
                        Else
                            Call ConfigureDevice(rvbles, cmdend)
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
                        For cmdstat = 1 To 12
                            ifacetype_range(cmdstat) = "nill"
                        Next
                    End If
                ElseIf rs(7) = True And UBound(cmdtypedsplit) <= 6 Then
                    cmdfnd = True
                    cmdstatus = True
                    incompcmd = True
                    tblind(6) = rs(0)
                    Call checkfor_endcmd_ineighthlevel(prompttemp)

                End If
            End If
        End If
        ' Closes the reader opened for the single match; the ambiguous path has already returned
        ' after its own reader was closed.
        rs.Close()
    End Sub

End Module
