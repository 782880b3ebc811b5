' Resolves the seventh through tenth words of a typed command against a chain of lookup tables,
' tblsublabcmds6 to tblsublabcmds9, where a row's ref must lead back through every parent level's
' tbl_index, as held in tblind, to a root row whose ref equals dev_used_ind. Each level counts
' prefix matches for its word. Two or more give an ambiguity message, one is taken directly, and
' none makes it try rows whose command begins with "<" through syntaxtblecheck. An accepted word
' stores its row index in tblind and may call the next level with the next element of
' cmdtypedsplit, so tblind must already be filled for every lower level. The outcome is left in
' the shared cmd_left string.
Imports System.Data.OleDb
Partial Module modcon

    ''' <summary>
    ''' Works on tblsublabcmds6, reached from the row stored in tblind(5); cmdlvl decides whether to
    ''' resolve the next word or stop and report the matched text.
    ''' </summary>
    Private Sub check_commandin_seventhlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)
        Dim str As String
        Dim cmdtypedtemp As String
        Dim cmd6, sql6, cmd6_6 As String
        Dim var6 As Object
        ' str keeps the word without the wildcard, because cmdtyped is padded next and
        ' syntaxtblecheck must see the word as typed.
        str = cmdtyped
        cmd6 = "<%"
        ' Appending "%" makes the LIKE a prefix match: typing "sh" gives "sh%", which matches both
        ' "show" and "shutdown" (count 2, ambiguous), while "sho" matches only "show" (count 1).
        cmdtyped = cmdtyped & "%"
        Dim cmd7_num As Integer = 0
        Dim dr As OleDbDataReader
        ' The nested IN subqueries keep only children of the exact rows chosen at levels 0 to 5,
        ' so the same word can resolve differently under different parents.
        sql6 = "SELECT * From tblsublabcmds6 WHERE tblsublabcmds6.command like ? and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))))) "
        Dim cmd As New OleDbCommand(sql6, con)
        ' OleDb binds ? placeholders by position, so the name given here has no effect and only
        ' the order of AddWithValue calls matters.
        cmd.Parameters.AddWithValue("@command", cmdtyped)
        dr = cmd.ExecuteReader
        ' The reader is forward-only, so rows are only counted here, and the query is run again
        ' below when the single match must be read.
        While dr.Read
            cmd7_num = cmd7_num + 1
        End While
        dr.Close()
        If cmd7_num = 0 Then
            cmd_left = ""
            ' With no prefix match, every row at this level whose command starts with "<" becomes
            ' a candidate, and the word is tested against each by syntaxtblecheck instead of by
            ' its text.
            sql6 = "SELECT * From tblsublabcmds6 WHERE tblsublabcmds6.command like '" & cmd6 & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))))) "
            cmd = New OleDbCommand(sql6, con)
            dr = cmd.ExecuteReader
            While dr.Read
                cmd6_6 = dr(1)
                cmdtypedtemp = str
                ' The unpadded word is reloaded from str on every pass, so each candidate is
                ' checked against the same input.
                var6 = cmdtypedtemp
                rval = 0
                ' tblind(6) is written before the check, so if no candidate passes it holds the
                ' index of the last row read, and scmds(6) is not written on this path.
                tblind(6) = dr(0)
                If syntaxtblecheck(cmd6_6, var6) Then
                    ' The first passing candidate ends the loop. The search goes deeper only when
                    ' that row's column 7 flag is True and cmdlvl is at least 6, otherwise
                    ' cmd_left stays empty.
                    If dr(7) = True And cmdlvl >= 6 Then
                        ' The reader is closed before the recursive call so that the next level
                        ' can run its own command on the same connection.
                        dr.Close()
                        check_commandin_eigthlevel(cmdtypedsplit(7), cmdlvl)
                        Exit While
                    Else
                        Exit While
                    End If
                End If
            End While
            dr.Close()
        ElseIf cmd7_num >= 2 Then
            ' Two or more prefix matches stop resolution here: tblind(6) and scmds(6) are left
            ' unchanged, no deeper level runs, and rval is not reset.
            cmd_left = "Ambigiuos Command"
            Exit Sub
        ElseIf cmd7_num = 1 Then
            ' sql6 still holds the parameterised prefix query, because only the zero-match branch
            ' replaced it, so this fetches the same single row counted above.
            cmd = New OleDbCommand(sql6, con)
            cmd.Parameters.AddWithValue("@command", cmdtyped)
            dr = cmd.ExecuteReader
            dr.Read()
            cmd6_6 = dr(1)
            tblind(6) = dr(0)
            scmds(6) = dr(1)
            ' Branches are tried in order. With the flag True and cmdlvl 6 or more, the next word
            ' is resolved. The second branch is reached only when cmdlvl is exactly 5, and so is
            ' the third, so at cmdlvl 5 the matched text becomes cmd_left whatever the flag. With
            ' the flag False and cmdlvl above 5, cmd_left keeps its earlier value.
            If dr(7) = True And cmdlvl >= 6 Then
                dr.Close()
                check_commandin_eigthlevel(cmdtypedsplit(7), cmdlvl)
            ElseIf dr(7) = True And cmdlvl >= 5 Then
                ' A row whose text is "end_cmd" yields an empty cmd_left instead of its own text.
                If cmd6_6 = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = cmd6_6
                End If
            ElseIf dr(7) = False And cmdlvl = 5 Then
                If cmd6_6 = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = cmd6_6
                End If
            End If
            dr.Close()
        End If
        rval = 0
    End Sub

    ''' <summary>
    ''' Same steps one level down, on tblsublabcmds7, with tblind(6) added to the parent chain. The
    ''' thresholds move up by one, so descending needs cmdlvl of at least 7 and reporting happens
    ''' only at cmdlvl 6.
    ''' </summary>
    Private Sub check_commandin_eigthlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)
        Dim str As String
        Dim cmdtypedtemp As String
        Dim cmd7, sql7, cmd7_7 As String
        Dim var7 As Object
        str = cmdtyped
        cmd7 = "<%"
        cmdtyped = cmdtyped & "%"
        Dim cmd8_num As Integer = 0
        Dim dr As OleDbDataReader
        ' The subquery chain now covers levels 0 to 6, closing with seven parentheses.
        sql7 = "SELECT * From tblsublabcmds7 WHERE tblsublabcmds7.command like ? and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))) "
        Dim cmd As New OleDbCommand(sql7, con)
        cmd.Parameters.AddWithValue("@command", cmdtyped)
        dr = cmd.ExecuteReader
        While dr.Read
            cmd8_num = cmd8_num + 1
        End While
        dr.Close()
        If cmd8_num = 0 Then
            cmd_left = ""
            sql7 = "SELECT * From tblsublabcmds7 WHERE tblsublabcmds7.command like '" & cmd7 & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))) "
            cmd = New OleDbCommand(sql7, con)
            dr = cmd.ExecuteReader
            While dr.Read
                cmd7_7 = dr(1)
                cmdtypedtemp = str
                var7 = cmdtypedtemp
                rval = 0
                ' tblind(7) is set per candidate, so after an unsuccessful loop it holds the last
                ' row read, and scmds(7) is left as it was.
                tblind(7) = dr(0)
                If syntaxtblecheck(cmd7_7, var7) = True Then
                    ' Descending needs the passing row's flag True and cmdlvl of at least 7; any
                    ' other passing row just ends the search with cmd_left empty.
                    If dr(7) = True And cmdlvl >= 7 Then
                        dr.Close()
                        ' The ninth-level call receives cmdtypedsplit(8), keeping the word index
                        ' one ahead of the table number.
                        check_commandin_ninthlevel(cmdtypedsplit(8), cmdlvl)
                        Exit While
                    Else
                        Exit While
                    End If
                End If

            End While
            dr.Close()
        ElseIf cmd8_num >= 2 Then
            ' An ambiguity here also ends every deeper level; the callers above simply return.
            cmd_left = "Ambigiuos Command"
            Exit Sub
        ElseIf cmd8_num = 1 Then
            ' sql7 still holds the parameterised query on this path, so the same single row is
            ' read again.
            cmd = New OleDbCommand(sql7, con)
            cmd.Parameters.AddWithValue("@command", cmdtyped)
            dr = cmd.ExecuteReader
            dr.Read()
            cmd7_7 = dr(1)
            scmds(7) = dr(1)
            tblind(7) = dr(0)
            ' The second branch is reachable only with cmdlvl exactly 6, the same value the third
            ' branch tests; with the flag False and cmdlvl above 6, cmd_left is left unchanged.
            If dr(7) = True And cmdlvl >= 7 Then
                dr.Close()
                check_commandin_ninthlevel(cmdtypedsplit(8), cmdlvl)
            ElseIf dr(7) = True And cmdlvl >= 6 Then
                If cmd7_7 = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = cmd7_7
                End If
            ElseIf dr(7) = False And cmdlvl = 6 Then
                If cmd7_7 = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = cmd7_7
                End If
            End If
            dr.Close()
        End If
        rval = 0
    End Sub

    ''' <summary>
    ''' Resolves the ninth word against tblsublabcmds8, filtered through tblind(0) to tblind(7).
    ''' Descending needs cmdlvl of at least 8, and reporting happens at cmdlvl 7.
    ''' </summary>
    Private Sub check_commandin_ninthlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)
        Dim str As String
        Dim cmdtypedtemp As String
        Dim cmd8, sql8, cmd8_8 As String
        Dim var8 As Object
        str = cmdtyped
        cmd8 = "<%"
        cmdtyped = cmdtyped & "%"
        Dim cmd9_num As Integer = 0
        Dim dr As OleDbDataReader
        sql8 = "SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command like ? and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))))) "
        Dim cmd As New OleDbCommand(sql8, con)
        cmd.Parameters.AddWithValue("@command", cmdtyped)
        dr = cmd.ExecuteReader
        While dr.Read
            cmd9_num = cmd9_num + 1
        End While
        dr.Close()
        If cmd9_num = 0 Then
            cmd_left = ""
            ' Fallback candidates are again the rows starting with "<", limited to children of the
            ' row in tblind(7).
            sql8 = "SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command like '" & cmd8 & "' and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))))) "
            cmd = New OleDbCommand(sql8, con)
            dr = cmd.ExecuteReader
            While dr.Read
                cmd8_8 = dr(1)
                cmdtypedtemp = str
                var8 = cmdtypedtemp
                rval = 0
                ' As at the levels above, tblind(8) keeps the last candidate read when none
                ' passes.
                tblind(8) = dr(0)
                If syntaxtblecheck(cmd8_8, var8) = True Then
                    If dr(7) = True And cmdlvl >= 8 Then
                        dr.Close()
                        ' The tenth level receives cmdtypedsplit(9).
                        check_commandin_tenthlevel(cmdtypedsplit(9), cmdlvl)
                        Exit While
                    Else
                        Exit While
                    End If
                End If

            End While
            dr.Close()
        ElseIf cmd9_num >= 2 Then
            ' This message is the only output; tblind(8) and scmds(8) keep their earlier values.
            cmd_left = "Ambigiuos Command"
            Exit Sub
        ElseIf cmd9_num = 1 Then
            cmd = New OleDbCommand(sql8, con)
            cmd.Parameters.AddWithValue("@command", cmdtyped)
            dr = cmd.ExecuteReader
            dr.Read()
            cmd8_8 = dr(1)
            scmds(8) = dr(1)
            tblind(8) = dr(0)
            ' Same branch order as above, shifted: descend at cmdlvl 8 or more with the flag True,
            ' report the text at cmdlvl 7.
            If dr(7) = True And cmdlvl >= 8 Then
                dr.Close()
                check_commandin_tenthlevel(cmdtypedsplit(9), cmdlvl)
            ElseIf dr(7) = True And cmdlvl >= 7 Then
                If cmd8_8 = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = cmd8_8
                End If
            ElseIf dr(7) = False And cmdlvl = 7 Then
                If cmd8_8 = "end_cmd" Then
                    cmd_left = ""
                Else
                    cmd_left = cmd8_8
                End If
            End If
            dr.Close()
        End If
        rval = 0
    End Sub

    ''' <summary>
    ''' Last level of the chain, on tblsublabcmds9. It never calls further and ignores both cmdlvl
    ''' and the flag column, so a single prefix match always ends with cmd_left set.
    ''' </summary>
    Private Sub check_commandin_tenthlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)
        Dim str As String
        Dim cmdtypedtemp As String
        Dim cmd9, sql9, cmd9_9 As String
        Dim var9 As Object
        str = cmdtyped
        cmd9 = "<%"
        cmdtyped = cmdtyped & "%"
        Dim cmd10_num As Integer = 0
        Dim dr As OleDbDataReader
        ' The filter runs through all nine parent levels, tblind(0) to tblind(8), closing with
        ' nine parentheses.
        sql9 = "SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like ? and ref in(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & tblind(8) & "' and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))))) "
        Dim cmd As New OleDbCommand(sql9, con)
        cmd.Parameters.AddWithValue("@command", cmdtyped)
        dr = cmd.ExecuteReader
        While dr.Read
            cmd10_num = cmd10_num + 1
        End While
        dr.Close()
        If cmd10_num = 0 Then
            cmd_left = ""
            sql9 = "SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like '" & cmd9 & "' and ref in(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & tblind(8) & "' and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))))) "
            cmd = New OleDbCommand(sql9, con)
            dr = cmd.ExecuteReader
            While dr.Read
                cmd9_9 = dr(1)
                cmdtypedtemp = str
                var9 = cmdtypedtemp
                rval = 0
                ' A passing candidate only stops the loop. tblind(9) and scmds(9) are not written
                ' on this path, so cmd_left stays empty.
                If syntaxtblecheck(cmd9_9, var9) = True Then
                    Exit While
                End If
            End While
            dr.Close()

        ElseIf cmd10_num >= 2 Then
            ' The ambiguous case returns early here too, skipping the rval reset at the end.
            cmd_left = "Ambigiuos Command"
            Exit Sub
        ElseIf cmd10_num = 1 Then
            cmd = New OleDbCommand(sql9, con)
            cmd.Parameters.AddWithValue("@command", cmdtyped)
            dr = cmd.ExecuteReader
            dr.Read()
            cmd9_9 = dr(1)
            ' tblind(9) and scmds(9) are filled only for a direct single match, since no deeper
            ' level reads them from this method.
            tblind(9) = dr(0)
            scmds(9) = dr(1)
            ' As at the other levels, "end_cmd" yields an empty cmd_left instead of its own text.
            If cmd9_9 = "end_cmd" Then
                cmd_left = ""
            Else
                cmd_left = cmd9_9
            End If
            dr.Close()
        End If
        rval = 0
    End Sub

End Module
