' Resolves the second through sixth words of a typed device command against a chain of command
' tables, one table per level, where each row's ref points to the tbl_index of its parent row one
' level up and the top table is tied to the device through dev_used_ind. Each level counts the
' rows whose command starts with the typed word. One match is recorded in scmds and tblind and may
' pass control to the next level, two or more report an ambiguous command, and none falls back to
' placeholder rows beginning with "<" that syntaxtblecheck must accept. The levels share module
' state rather than returning values: cmdtypedsplit supplies the words, tblind holds the chosen
' row index per level and must be filled in order because every deeper query filters on all
' earlier entries, and cmd_left receives the completion or an error text.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports System.Management
Partial Module modcon

    ''' <summary>
    ''' Matches the second typed word under the first-level row given by cmdindex. It descends to
    ''' the third level only when cmdlevels is at least 1, so the level handling word index k goes
    ''' deeper only when the count is at least k; each deeper method follows the same rule with its
    ''' own threshold.
    ''' </summary>
    Private Sub check_commandin_secondlevel(ByVal cmdtyped As String, ByVal cmdindex As Integer, ByVal cmdlevels As Integer)
        Dim cmdtyped1 As String
        Dim command As String
        Dim rs As OleDb.OleDbCommand
        Dim cmdtypedt As String
		Dim cmdtypedo As Object
        Dim reader, reader1, reader2, reader4 As OleDbDataReader
        Dim cmd_count As Integer
        ' The second word is read straight from cmdtypedsplit, so the ipv6 route test below sees
        ' the raw word, before quotes are doubled and the wildcard is added.
        Dim cmdtypeds As String = cmdtypedsplit(1)
        ' Single quotes are doubled because the word is pasted into a quoted SQL literal; "it's"
        ' becomes "it''s".
        cmdtyped = Replace(cmdtyped, "'", "''")
        cmdtypedt = cmdtyped
        ' Appending % turns the match into a prefix search, so "rou" becomes "rou%" and matches
        ' both "route" and "router".
        cmdtyped = cmdtyped & "%"
        ' Pattern for placeholder rows: any command text that begins with "<".
        cmdtyped1 = "<%"
        ' This first query only decides which branch applies; the branch that needs the matching
        ' row fetches it again with an identical query.
        rs = New Data.OleDb.OleDbCommand("select * from tblsublabcmds1 where command like '" & cmdtyped & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" _
                                              & cmdindex & "' and tblsublabcmds.ref = " & dev_used_ind & ") order by tblsublabcmds1.command ", con)
        reader = rs.ExecuteReader
        cmd_count = 0
        ' Rows are counted by reading through them because the reader gives no row count up front.
        Do While reader.Read
            cmd_count += 1
        Loop
        reader.Close()
        '.............................................................................
        If cmd_count = 0 Then
            ' Cleared first so that, if no placeholder row accepts the word, the caller sees an
            ' empty completion.
            cmd_left = ""
            ' This placeholder lookup filters the parent by tblind(0) rather than by cmdindex, so
            ' it expects tblind(0) to already hold the first-level index.
            rs = New OleDb.OleDbCommand("SELECT * From tblsublabcmds1 WHERE command like '" & cmdtyped1 & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" _
                                             & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ) order by tblsublabcmds1.command ", con)
            reader4 = rs.ExecuteReader
            Do While reader4.Read
                command = CStr(reader4.Item(1))
                ' Reloaded on every pass so each candidate row is checked against the original
                ' word even if syntaxtblecheck changes its argument.
                cmdtypedo = cmdtypedt
                rval = 0
                ' tblind(1) is set before the check, so when no row accepts the word it is left
                ' holding the index of the last row tried.
                tblind(1) = CInt(reader4.Item(0))
                If syntaxtblecheck(command, cmdtypedo) = True Then
                    ' Column 7 is read as a boolean; the search continues to the third word only
                    ' when it is True and the level count allows. A placeholder match does not
                    ' write scmds(1).
                    If (reader4.Item(7) = True) And cmdlevels >= 1 Then
                        reader4.Close()
                        check_commandin_thirdlevel((cmdtypedsplit(2)), cmdlevels)
                    End If
                    ' The first accepted placeholder wins; later rows, in command order, are not
                    ' tried.
                    Exit Do
                End If
            Loop
            reader4.Close()
            '.............................................................................
        ElseIf cmd_count >= 2 Then
            ' With "ipv6" as the first word, "route" or "router" is not reported as ambiguous; the
            ' first row in command order is taken instead. For rows "route" and "router" matching
            ' "route%", "route" sorts first and is chosen.
            If (cmdtypeds = "route" Or cmdtypeds = "router") And scmds(0) = "ipv6" Then
                    rs = New Data.OleDb.OleDbCommand("select * from tblsublabcmds1 where command like '" & cmdtyped & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" _
                                              & cmdindex & "' and tblsublabcmds.ref = " & dev_used_ind & ") order by tblsublabcmds1.command ", con)
                    reader2 = rs.ExecuteReader
                    reader2.Read()
                scmds(1) = reader2.Item(1)
                tblind(1) = reader2.Item(0)
                reader2.Close()
                If cmdlevels >= 1 Then
                    check_commandin_thirdlevel(cmdtypedsplit(2), cmdlevels)
                End If
            Else
                ' Any other multiple match stops resolution here; the Exit Sub below also skips
                ' the final rval reset.
                cmd_left = "Ambigiuos Command"
            End If
            Exit Sub
            '.............................................................................
        ElseIf cmd_count = 1 Then
            ' Same text as the count query, run again to read the single matching row.
            rs = New Data.OleDb.OleDbCommand("select * from tblsublabcmds1 where command like '" & cmdtyped & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" _
                                             & cmdindex & "' and tblsublabcmds.ref = " & dev_used_ind & ") order by tblsublabcmds1.command ", con)
            reader1 = rs.ExecuteReader
            reader1.Read()
            command = CStr(reader1.Item(1))
            scmds(1) = reader1.Item(1)
            tblind(1) = CInt(reader1.Item(0))
            ' If cmdlevels is 0, cmd_left gets the full command name whatever column 7 holds. With
            ' a higher count and column 7 False, nothing is set.
            If (reader1.Item(7) = True) And cmdlevels >= 1 Then
                reader1.Close()
                check_commandin_thirdlevel(cmdtypedsplit(2), cmdlevels)
            ElseIf (reader1.Item(7) = True) And cmdlevels >= 0 Then
                cmd_left = command
            ElseIf reader1.Item(7) = False And cmdlevels = 0 Then
                cmd_left = command
            End If
            reader1.Close()
        End If
        '.............................................................................
        rval = 0
        '.............................................................................
    End Sub
    ''' <summary>
    ''' Third-level match for the word in cmdtyped, scoped by tblind(1) and tblind(0), so the second
    ''' level must have set tblind(1) first. It descends when column 7 is True and cmdlvl is at
    ''' least 2, and it has no exception for multiple matches.
    ''' </summary>
    Private Sub check_commandin_thirdlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)
        Dim cmdtyped1, cmdtypedt As String
        Dim tblwc As String
        Dim command As String
        Dim rs As OleDb.OleDbCommand
		Dim cmdtypedo As Object
        Dim reader, reader1 As OleDbDataReader
        Dim cmd_count As Integer
        cmdtyped1 = "<%"
        cmdtyped = Replace(cmdtyped, "'", "''")
        cmdtypedt = cmdtyped
        cmdtyped = cmdtyped & "%"
        ' The statement is kept in tblwc so that the single-match branch can run exactly the same
        ' text again.
        tblwc = "SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like '" & cmdtyped & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" _
                                              & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )) order by tblsublabcmds2.command "
        rs = New Data.OleDb.OleDbCommand(tblwc, con)
        reader = rs.ExecuteReader
        cmd_count = 0
        Do While reader.Read
            cmd_count += 1
        Loop
        reader.Close()
        '.............................................................................
        If cmd_count = 0 Then
            cmd_left = ""
            rs = New OleDb.OleDbCommand("SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like '" & cmdtyped1 & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" _
                                              & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )) order by tblsublabcmds2.command ",
                                             con)
            reader1 = rs.ExecuteReader
            Do While reader1.Read
                command = CStr(reader1.Item(1))
                cmdtypedo = cmdtypedt
                rval = 0
                ' As at level two, tblind(2) ends up as the last row tried when no row is
                ' accepted.
                tblind(2) = CInt(reader1.Item(0))
                If syntaxtblecheck(command, cmdtypedo) = True Then
                    If reader1.Item(7) = True And cmdlvl >= 2 Then
                        reader1.Close()
                        check_commandin_fourthlevel((cmdtypedsplit(3)), cmdlvl)
                    End If
                    Exit Do
                End If
            Loop
            reader1.Close()
            '.............................................................................
        ElseIf cmd_count >= 2 Then
            ' Two or more prefix matches end here, leaving scmds(2) and tblind(2) unchanged.
            cmd_left = "Ambigiuos Command"
            Exit Sub
            '.............................................................................
        ElseIf cmd_count = 1 Then
            rs = New OleDb.OleDbCommand(tblwc, con)
            reader = rs.ExecuteReader
            reader.Read()
            command = CStr(reader.Item(1))
            scmds(2) = reader.Item(1)
            tblind(2) = CInt(reader.Item(0))
            ' With cmdlvl 1, coming from level two, the threshold of 2 fails and cmd_left gets the
            ' matched command whether column 7 is True or False. With cmdlvl 2 and column 7 False,
            ' nothing is set.
            If (reader.Item(7) = True) And cmdlvl >= 2 Then
                reader.Close()
                check_commandin_fourthlevel((cmdtypedsplit(3)), cmdlvl)
            ElseIf reader.Item(7) = True And cmdlvl >= 1 Then
                cmd_left = command
            ElseIf reader.Item(7) = False And cmdlvl = 1 Then
                cmd_left = command
            End If
            reader.Close()
            '.............................................................................
        End If
        ' Reached only from the zero-match and one-match branches; the ambiguous branch exits
        ' earlier.
        rval = 0
        '.............................................................................
    End Sub
    ''' <summary>
    ''' Fourth-level match, scoped by tblind(0) through tblind(2). The typed word is passed as an
    ''' OleDb parameter instead of being pasted into the SQL, so its quotes are not doubled here.
    ''' </summary>
    Private Sub check_commandin_fourthlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)
        Dim cmdtyped1, command, cmdtypedt As String
        Dim tblwc As String
		Dim cmdtypedo As Object
        Dim rs As OleDb.OleDbCommand
        Dim reader, reader1 As OleDbDataReader
        Dim cmd_count As Integer
        cmdtypedt = cmdtyped
        cmdtyped1 = "<%"
        cmdtyped = cmdtyped & "%"
        ' OleDb binds the ? placeholder by position, so the "@command" name given below only
        ' labels it.
        tblwc = "SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like ? and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" _
                                              & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "))) order by tblsublabcmds3.command"
        cmd_count = 0
        rs = New Data.OleDb.OleDbCommand(tblwc, con)
        rs.Parameters.AddWithValue("@command", cmdtyped)
        reader = rs.ExecuteReader
        Do While reader.Read
            cmd_count += 1
        Loop
        reader.Close()
        '.............................................................................
        If cmd_count = 0 Then
            ' Stays empty unless a placeholder row accepts the word. The placeholder query embeds
            ' the fixed "<%" pattern as a literal.
            cmd_left = ""
            rs = New OleDb.OleDbCommand("SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like '" & cmdtyped1 & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" _
                                              & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))) order by tblsublabcmds3.command",
                                            con)
            reader1 = rs.ExecuteReader
            Do While reader1.Read
                command = CStr(reader1.Item(1))
                cmdtypedo = cmdtypedt
                rval = 0
                tblind(3) = CInt(reader1.Item(0))
                If syntaxtblecheck(command, cmdtypedo) = True Then
                    If reader1.Item(7) = True And cmdlvl >= 3 Then
                        reader1.Close()
                        check_commandin_fifthlevel((cmdtypedsplit(4)), cmdlvl)
                    End If
                    Exit Do
                End If
            Loop
            reader1.Close()
        ElseIf cmd_count >= 2 Then
            ' An ambiguous result skips the rval reset at the end, as on the levels above.
            cmd_left = "Ambigiuos Command"
            Exit Sub
            '.............................................................................
        ElseIf cmd_count = 1 Then
            ' The parameter is added again because this is a new command object built from the
            ' same text.
            rs = New OleDb.OleDbCommand(tblwc, con)
            rs.Parameters.AddWithValue("@command", cmdtyped)
            reader = rs.ExecuteReader
            reader.Read()
            command = CStr(reader.Item(1))
            scmds(3) = reader.Item(1)
            tblind(3) = CInt(reader.Item(0))
            If reader.Item(7) = True And cmdlvl >= 3 Then
                reader.Close()
                check_commandin_fifthlevel((cmdtypedsplit(4)), cmdlvl)
            ElseIf (reader.Item(7) = True) And cmdlvl >= 2 Then
                ' A matched row named "end_cmd" yields an empty completion instead of its name;
                ' levels five and six map it the same way.
                If command = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = command
                End If
            ElseIf reader.Item(7) = False And cmdlvl = 2 Then
                If command = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = command
                End If
            End If
            reader.Close()
            '.............................................................................
        End If
        rval = 0
        '.............................................................................
    End Sub
    ''' <summary>
    ''' Fifth-level match under tblind(0) through tblind(3). It descends to the sixth level when
    ''' column 7 is True and cmdlvl is at least 4. Its branches mirror the fourth level with every
    ''' index shifted by one.
    ''' </summary>
    Private Sub check_commandin_fifthlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)
        Dim cmdtyped1, cmdtypedt As String
        Dim tblwc As String
        Dim command As String
        Dim rs As OleDb.OleDbCommand
		Dim cmdtypedo As Object
        Dim reader, reader1 As OleDbDataReader
        Dim cmd_count As Integer = 0
        cmdtypedt = cmdtyped
        cmdtyped1 = "<%"
        cmdtyped = cmdtyped & "%"
        ' Each deeper level adds one more nested IN subquery, so this statement checks the whole
        ' path from the device down to tblind(3).
        tblwc = "SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.command like ? and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" _
                                              & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))) order by tblsublabcmds4.command"
        rs = New Data.OleDb.OleDbCommand(tblwc, con)
        rs.Parameters.AddWithValue("@command", cmdtyped)
        reader = rs.ExecuteReader
        Do While reader.Read
            cmd_count += 1
        Loop
        reader.Close()
        '.............................................................................
        If cmd_count = 0 Then
            cmd_left = ""
            rs = New OleDb.OleDbCommand("SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.command like '" & cmdtyped1 & "' and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" _
                                              & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))) order by tblsublabcmds4.command ", con)
            reader1 = rs.ExecuteReader
            Do While reader1.Read
                command = CStr(reader1.Item(1))
                cmdtypedo = cmdtypedt
                rval = 0
                ' The candidate's index is recorded before the check, so if no row is accepted
                ' tblind(4) holds the last row read.
                tblind(4) = CInt(reader1.Item(0))
                If syntaxtblecheck(command, cmdtypedo) = True Then
                    If reader1.Item(7) = True And cmdlvl >= 4 Then
                        reader1.Close()
                        check_commandin_sixthlevel((cmdtypedsplit(5)), cmdlvl)
                    End If
                    Exit Do
                End If
            Loop
            reader1.Close()
            '.............................................................................
        ElseIf cmd_count >= 2 Then
            cmd_left = "Ambigiuos Command"
            Exit Sub
            '.............................................................................
        ElseIf cmd_count = 1 Then
            rs = New OleDb.OleDbCommand(tblwc, con)
            rs.Parameters.AddWithValue("@command", cmdtyped)
            reader = rs.ExecuteReader
            reader.Read()
            scmds(4) = reader.Item(1)
            command = CStr(reader.Item(1))
            tblind(4) = CInt(reader.Item(0))
            ' With cmdlvl 3 the threshold of 4 fails. cmd_left then receives the command name, or
            ' an empty string for "end_cmd", whatever column 7 holds.
            If reader.Item(7) = True And cmdlvl >= 4 Then
                reader.Close()
                check_commandin_sixthlevel((cmdtypedsplit(5)), cmdlvl)
            ElseIf (reader.Item(7) = True) And cmdlvl >= 3 Then
                If command = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = command
                End If
            ElseIf reader.Item(7) = False And cmdlvl = 3 Then
                If command = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = command
                End If
            End If
            reader.Close()
            '.............................................................................
        End If
        rval = 0
        '.............................................................................
    End Sub

    ''' <summary>
    ''' Sixth-level match under tblind(0) through tblind(4). It hands the word at index 6 to
    ''' check_commandin_seventhlevel when column 7 is True and cmdlvl is at least 5.
    ''' </summary>
    Private Sub check_commandin_sixthlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)
        Dim cmdtyped1, cmdtypedt As String
        Dim tblwc As String
        Dim command As String
        Dim rs As OleDb.OleDbCommand
		Dim cmdtypedo As Object
        Dim reader, reader1 As OleDbDataReader
        Dim cmd_count As Integer = 0
        cmdtypedt = cmdtyped
        cmdtyped1 = "<%"
        cmdtyped = cmdtyped & "%"
        ' Unlike the shallower levels, this query has no ORDER BY. Rows, including the placeholder
        ' candidates below, come back in whatever order the provider returns them.
        tblwc = "SELECT * From tblsublabcmds5 WHERE tblsublabcmds5.command like ? and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " _
                                          & " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" _
                                              & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))) "
        rs = New Data.OleDb.OleDbCommand(tblwc, con)
        rs.Parameters.AddWithValue("@command", cmdtyped)
        reader = rs.ExecuteReader
        Do While reader.Read
            cmd_count += 1
        Loop
        reader.Close()

        '.............................................................................
        If cmd_count = 0 Then
            cmd_left = ""
            rs = New OleDb.OleDbCommand("SELECT * From tblsublabcmds5 WHERE tblsublabcmds5.command like '" & cmdtyped1 & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " _
                                          & " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" _
                                              & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))) ", con)
            reader1 = rs.ExecuteReader
            Do While reader1.Read
                command = CStr(reader1.Item(1))
                cmdtypedo = cmdtypedt
                rval = 0
                tblind(5) = CInt(reader1.Item(0))
                If syntaxtblecheck(command, cmdtypedo) = True Then
                    ' The first placeholder that syntaxtblecheck accepts in that unordered result
                    ' decides tblind(5) and whether the search continues.
                    If reader1.Item(7) = True And cmdlvl >= 5 Then
                        reader1.Close()
                        check_commandin_seventhlevel((cmdtypedsplit(6)), cmdlvl)
                    End If
                    Exit Do
                End If
            Loop
            reader1.Close()
            '.............................................................................
        ElseIf cmd_count >= 2 Then
            cmd_left = "Ambigiuos Command"
            Exit Sub
            '.............................................................................
        ElseIf cmd_count = 1 Then
            rs = New OleDb.OleDbCommand(tblwc, con)
            rs.Parameters.AddWithValue("@command", cmdtyped)
            reader = rs.ExecuteReader
            reader.Read()
            command = CStr(reader.Item(1))
            tblind(5) = CInt(reader.Item(0))
            scmds(5) = reader.Item(1)
            ' scmds(5) is filled only in this branch, so a placeholder match leaves it unchanged.
            ' With cmdlvl 4 the completion is the command name, or empty for "end_cmd".
            If reader.Item(7) = True And cmdlvl >= 5 Then
                reader.Close()
                check_commandin_seventhlevel((cmdtypedsplit(6)), cmdlvl)
            ElseIf (reader.Item(7) = True) And cmdlvl >= 4 Then
                If command = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = command
                End If
            ElseIf reader.Item(7) = False And cmdlvl = 4 Then
                If command = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = command
                End If
            End If
            reader.Close()
            '.............................................................................
        End If
        ' Left at 0 whenever this level finishes without reporting ambiguity.
        rval = 0
        '.............................................................................
    End Sub

End Module
