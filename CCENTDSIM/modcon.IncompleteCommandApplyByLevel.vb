' Matches the fourth and fifth words of a typed device command against nested command tables, and
' applies commands that take values at levels four through ten. Each lookup joins tblsublabcmds4
' back through tblsublabcmds to the row indexes already chosen in tblind and to the active device
' in dev_used_ind, so tblind(0) to tblind(3) must be set first. In a matched row, column 7 true
' lets the walk descend to the next typed word, column 2 true marks a row whose values are copied
' into rvbles and applied, column 3 gives the value count and column 8 holds the reply text.
' Results pass through shared module state (cmdfnd, cmdstatus, incompcmd, ambcmd, response,
' prompt, scmds, tblind, rvbles), not return values. The checkfor_incompcommand_in*level routines
' differ only in how many scmds words they join into the command text.
Imports System.Data.OleDb

Partial Module modcon



    ''' <summary>
    ''' Reads the rows that strsql selects and decides the fourth word's outcome from the first row
    ''' that passes syntaxtblecheck. Every path after a pass leaves the loop, so later rows are
    ''' never looked at.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forfourthlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim constrcmd As OleDbCommand
        Dim constrreader As OleDbDataReader
        Dim i As Integer
        Dim tempsrt As String
        Dim StrSql_endcmd As String
        Dim tblcmd As String

        ' Matched against the command column to find the terminating row under the chosen
        ' fourth-level entry.
        tempsrt = "end_cmd"
        StrSql_endcmd = ""
        i = 0

        constrcmd = New OleDbCommand(strsql, con)
        constrreader = constrcmd.ExecuteReader()

        While constrreader.Read()
            cmd = constrreader(1)
            ' cmdval is the fourth typed word, so cmdtypedsplit needs at least four entries or
            ' this line throws.
            cmdval = cmdtypedsplit(3)
            If syntaxtblecheck(cmd, cmdval) Then
                cmdstatus = True
                ' Column 7 true with only four words typed means the command is incomplete, so
                ' condtocheck_endcommand is given the end_cmd row under this entry.
                If constrreader(7) = True And UBound(cmdtypedsplit) <= 3 Then
                    cmdfnd = True
                    cmdstatus = True
                    incompcmd = True
                    tblind(3) = constrreader(0)

                    ' Same nested ref chain as the other lookups, with tblind(3) pinned to the row
                    ' just matched, so only its end_cmd child is selected.
                    StrSql_endcmd = "SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.command like '" & tempsrt & "' and ref in " & _
                    "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in " & _
                                           "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index " & _
                                            " like '" & tblind(2) & "' and ref in " & _
                                    "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in " & _
                                    "(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))) "

                    ' scmds holds the command column of each matched row, in the same way scmds(4)
                    ' is filled in the fifth-level routine, joined with single spaces.
                    tblcmd = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3)

                    condtocheck_endcommand(StrSql_endcmd, prompttemp, tblcmd)
                    Exit While
                ElseIf constrreader(7) = False And UBound(cmdtypedsplit) >= 4 Then
                    ' More words typed than this row can take, since column 7 is false: stop
                    ' without touching the found flags.
                    Exit While

                ElseIf constrreader(7) = False And UBound(cmdtypedsplit) = 3 And constrreader(2) = False Then
                    ' A row with no deeper level and no values, with exactly four words typed, is
                    ' a complete command, so its reply is stored and prompt becomes prompttemp.
                    incompcmd = False
                    prompt = prompttemp
                    cmdfnd = True
                    ' A null reply column becomes an empty string.
                    response = IIf(IsDBNull(constrreader(8)), "", constrreader(8))

                    ' Outside interface, line and subinterface modes the selected interface is
                    ' cleared.
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    ' In range mode the twelve ifacetype_range slots are kept; in every other mode
                    ' they are reset below.
                    If prompt = "(config-if-range)#" Then
                        Exit While
                    End If
                    For i = 1 To 12
                        ifacetype_range(i) = "nill"
                    Next

                    Exit While
                End If

                ' Reached only when column 7 is true and more than four words are typed; the block
                ' at 78 then descends.
                If constrreader(7) = True And UBound(cmdtypedsplit) > 3 Then
                    cmdfnd = True
                End If

                ' A value-taking row with exactly four words typed;
                ' checkfor_incompcommand_infourthlevel runs strsql again and applies the first row
                ' it returns.
                If constrreader(2) = True And UBound(cmdtypedsplit) = 3 Then
                    incompcmd = False
                    cmdfnd = True
                    checkfor_incompcommand_infourthlevel(strsql, prompttemp)
                    Exit While
                End If

                ' Recording this row's index in tblind(3) makes the fifth-level query join under
                ' it before the fifth word is matched.
                If constrreader(7) = True Then
                    tblind(3) = constrreader(0)
                    checkthecommand_infifthlevel(cmdtypedsplit(4), prompttemp)
                    Exit While
                End If
            End If
        End While
        constrreader.Close()
    End Sub

    ''' <summary>
    ''' Runs strsql, reads its first row and applies that row's values with the first four scmds
    ''' words as the command text.
    ''' </summary>
    Private Sub checkfor_incompcommand_infourthlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim constrcmd As OleDbCommand
        Dim constrreader As OleDbDataReader
        Dim cmdtoexe As String
        Dim i As Integer
        Dim lengthcmd As Integer
        Dim index As Integer
        Dim temp As Integer

        i = 0
        cmdtoexe = ""
        index = 0
        temp = 0

        constrcmd = New OleDbCommand(strsql, con)
        constrreader = constrcmd.ExecuteReader()
        ' Only the first row is read; with no row, reading column 3 throws.
        constrreader.Read()
        ' Column 3 is the value count n, so rvbles gets n slots; with n = 0, ReDim gives an empty
        ' array and the loop does not run.
        lengthcmd = constrreader(3)
        ReDim rvbles(lengthcmd - 1)
        i = 4
        temp = 0
        For index = 0 To lengthcmd - 1
            ' Slots 0 to 2 come from columns 4, 5 and 6; a fourth slot takes column 11 and copying
            ' stops. Example: n = 2 gives columns 4 and 5; n = 5 gives 4, 5, 6 and 11, and slot 4
            ' stays empty.
            If i > 6 Then
                rvbles(temp) = constrreader(11)
                Exit For
            Else
                rvbles(temp) = constrreader(i)
            End If
            temp = temp + 1
            i = i + 1
        Next
        cmdtoexe = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3)

        ' Interface and subinterface modes send the values to add_int_details unless dev_used_ind
        ' is 2; every other case goes to ConfigureDevice.
        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, cmdtoexe)
        Else
            ConfigureDevice(rvbles, cmdtoexe)
        End If

        ' Afterwards prompt is always prompttemp, whatever the applying routine left in it.
        prompt = prompttemp

        constrreader.Close()
    End Sub

    ''' <summary>
    ''' Same steps as the fourth-level routine, with scmds(0) through scmds(4) joined as the command
    ''' text.
    ''' </summary>
    Private Sub checkfor_incompcommand_infifthlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim constrcmd As OleDbCommand
        Dim constrreader As OleDbDataReader
        Dim cmdtoexe As String
        Dim i As Integer
        Dim lengthcmd As Integer
        Dim index As Integer
        Dim temp As Integer

        i = 0
        cmdtoexe = ""
        index = 0
        temp = 0

        constrcmd = New OleDbCommand(strsql, con)
        constrreader = constrcmd.ExecuteReader()
        constrreader.Read()
        lengthcmd = constrreader(3)
        ReDim rvbles(lengthcmd - 1)
        i = 4
        temp = 0
        For index = 0 To lengthcmd - 1
            If i > 6 Then
                rvbles(temp) = constrreader(11)
                Exit For
            Else
                rvbles(temp) = constrreader(i)
            End If
            temp = temp + 1
            i = i + 1
        Next
        cmdtoexe = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4)

        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, cmdtoexe)
        Else
            ConfigureDevice(rvbles, cmdtoexe)
        End If

        prompt = prompttemp

        constrreader.Close()
    End Sub

    ''' <summary>
    ''' Same steps as the fourth-level routine, with scmds(0) through scmds(5) joined as the command
    ''' text.
    ''' </summary>
    Private Sub checkfor_incompcommand_insixthlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim constrcmd As OleDbCommand
        Dim constrreader As OleDbDataReader
        Dim cmdtoexe As String
        Dim i As Integer
        Dim lengthcmd As Integer
        Dim index As Integer
        Dim temp As Integer

        i = 0
        cmdtoexe = ""
        index = 0
        temp = 0

        constrcmd = New OleDbCommand(strsql, con)
        constrreader = constrcmd.ExecuteReader()
        constrreader.Read()
        lengthcmd = constrreader(3)
        ReDim rvbles(lengthcmd - 1)
        i = 4
        temp = 0
        For index = 0 To lengthcmd - 1
            If i > 6 Then
                rvbles(temp) = constrreader(11)
                Exit For
            Else
                rvbles(temp) = constrreader(i)
            End If
            temp = temp + 1
            i = i + 1
        Next
        cmdtoexe = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5)

        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, cmdtoexe)
        Else
            ConfigureDevice(rvbles, cmdtoexe)
        End If

        prompt = prompttemp

        constrreader.Close()
    End Sub

    ''' <summary>
    ''' Same steps as the fourth-level routine, with scmds(0) through scmds(6) joined as the command
    ''' text.
    ''' </summary>
    Private Sub checkfor_incompcommand_inseventhlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim constrcmd As OleDbCommand
        Dim constrreader As OleDbDataReader
        Dim cmdtoexe As String
        Dim i As Integer
        Dim lengthcmd As Integer
        Dim index As Integer
        Dim temp As Integer

        i = 0
        cmdtoexe = ""
        index = 0
        temp = 0

        constrcmd = New OleDbCommand(strsql, con)
        constrreader = constrcmd.ExecuteReader()
        constrreader.Read()
        lengthcmd = constrreader(3)
        ReDim rvbles(lengthcmd - 1)
        i = 4
        temp = 0
        For index = 0 To lengthcmd - 1
            If i > 6 Then
                rvbles(temp) = constrreader(11)
                Exit For
            Else
                rvbles(temp) = constrreader(i)
            End If
            temp = temp + 1
            i = i + 1
        Next
        cmdtoexe = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6)

        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, cmdtoexe)
        Else
            ConfigureDevice(rvbles, cmdtoexe)
        End If

        prompt = prompttemp

        constrreader.Close()
    End Sub
    ''' <summary>
    ''' Same steps as the fourth-level routine, with scmds(0) through scmds(7) joined as the command
    ''' text.
    ''' </summary>
    Private Sub checkfor_incompcommand_ineigththlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim constrcmd As OleDbCommand
        Dim constrreader As OleDbDataReader
        Dim cmdtoexe As String
        Dim i As Integer
        Dim lengthcmd As Integer
        Dim index As Integer
        Dim temp As Integer

        i = 0
        cmdtoexe = ""
        index = 0
        temp = 0

        constrcmd = New OleDbCommand(strsql, con)
        constrreader = constrcmd.ExecuteReader()
        constrreader.Read()
        lengthcmd = constrreader(3)
        ReDim rvbles(lengthcmd - 1)
        i = 4
        temp = 0
        For index = 0 To lengthcmd - 1
            If i > 6 Then
                rvbles(temp) = constrreader(11)
                Exit For
            Else
                rvbles(temp) = constrreader(i)
            End If
            temp = temp + 1
            i = i + 1
        Next
        cmdtoexe = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6) & " " & scmds(7)

        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, cmdtoexe)
        Else
            ConfigureDevice(rvbles, cmdtoexe)
        End If

        prompt = prompttemp

        constrreader.Close()
    End Sub

    ''' <summary>
    ''' Same steps as the fourth-level routine, with scmds(0) through scmds(8) joined as the command
    ''' text.
    ''' </summary>
    Private Sub checkfor_incompcommand_inninethlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim constrcmd As OleDbCommand
        Dim constrreader As OleDbDataReader
        Dim cmdtoexe As String
        Dim i As Integer
        Dim lengthcmd As Integer
        Dim index As Integer
        Dim temp As Integer

        i = 0
        cmdtoexe = ""
        index = 0
        temp = 0

        constrcmd = New OleDbCommand(strsql, con)
        constrreader = constrcmd.ExecuteReader()
        constrreader.Read()
        lengthcmd = constrreader(3)
        ReDim rvbles(lengthcmd - 1)
        i = 4
        temp = 0
        For index = 0 To lengthcmd - 1
            If i > 6 Then
                rvbles(temp) = constrreader(11)
                Exit For
            Else
                rvbles(temp) = constrreader(i)
            End If
            temp = temp + 1
            i = i + 1
        Next
        cmdtoexe = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6) & " " & scmds(7) & " " & scmds(8)

        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, cmdtoexe)
        Else
            ConfigureDevice(rvbles, cmdtoexe)
        End If

        prompt = prompttemp

        constrreader.Close()
    End Sub

    ''' <summary>
    ''' Same steps as the fourth-level routine, with scmds(0) through scmds(9) joined as the command
    ''' text.
    ''' </summary>
    Private Sub checkfor_incompcommand_intenthlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim constrcmd As OleDbCommand
        Dim constrreader As OleDbDataReader
        Dim cmdtoexe As String
        Dim i As Integer
        Dim lengthcmd As Integer
        Dim index As Integer
        Dim temp As Integer

        i = 0
        cmdtoexe = ""
        index = 0
        temp = 0

        constrcmd = New OleDbCommand(strsql, con)
        constrreader = constrcmd.ExecuteReader()
        constrreader.Read()
        lengthcmd = constrreader(3)
        ReDim rvbles(lengthcmd - 1)
        i = 4
        temp = 0
        For index = 0 To lengthcmd - 1
            If i > 6 Then
                rvbles(temp) = constrreader(11)
                Exit For
            Else
                rvbles(temp) = constrreader(i)
            End If
            temp = temp + 1
            i = i + 1
        Next
        cmdtoexe = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6) & " " & scmds(7) & " " & scmds(8) & " " & scmds(9)

        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, cmdtoexe)
        Else
            ConfigureDevice(rvbles, cmdtoexe)
        End If

        prompt = prompttemp

        constrreader.Close()
    End Sub
    ''' <summary>
    ''' Matches cmdtyped, the fifth typed word, as a prefix against level-four table rows under the
    ''' path in tblind(0) to tblind(3) and the active device, then acts on how many rows match:
    ''' none, one, or two or more.
    ''' </summary>
    Private Sub checkthecommand_infifthlevel(ByVal cmdtyped As String, ByVal prompttemp As String)
        Dim i As Integer
        Dim constrcmd As OleDbCommand
        Dim tempstr As String
        Dim cmdentrylen As String
        Dim constrreader As OleDbDataReader
        Dim tbl_ind_divd_by_4 As Double
        Dim tempsrt As String


        i = 0
        ' The pattern selects command entries that begin with '<'; it is used only when the typed
        ' word matches no entry.
        tempsrt = "<%"
        cmdentrylen = cmdtyped
        ' The trailing % makes the typed word a prefix, so an abbreviation matches every command
        ' that starts with it.
        cmdtyped = cmdtyped & "%"

        ' A single match whose column 7 is false while more than five words are typed takes no
        ' branch below, so cmdfnd stays False.
        cmdfnd = False
        Dim StrSql As String

        StrSql = ""

        ' Only the typed word goes in as a parameter; the tblind values and dev_used_ind are
        ' concatenated into the SQL text.
        StrSql = "SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.command like ? and ref in(" & _
                        "SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(" & _
                                            "SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index " & _
                                            " like '" & tblind(2) & "' and ref in(" & _
                                    "SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(" & _
                                    "select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))"

        constrcmd = New OleDbCommand(StrSql, con)
        constrcmd.Parameters.AddWithValue("@command", cmdtyped)
        constrreader = constrcmd.ExecuteReader()
        ' This pass only counts the matches; if exactly one row matches, the query runs again
        ' below to read it.
        While constrreader.Read()
            i = i + 1
        End While

        constrreader.Close()


        ' No prefix match: the rows starting with '<' are passed to
        ' checkthecondwhen_iiszero_forfifthlevel with the same path filter.
        If i = 0 Then
            cmdfnd = False

            StrSql = "SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.command like '" & tempsrt & "' and ref in (" & _
                                "SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in (" & _
                                                   "SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index " & _
                                                    " like '" & tblind(2) & "' and ref in (" & _
                                            "SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(" & _
                                            "select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))) "

            checkthecondwhen_iiszero_forfifthlevel(StrSql, prompttemp)

        ElseIf i >= 2 Then
            ' Two or more matches make the abbreviation ambiguous; the flags are set and the sub
            ' returns at once, with the reader already closed.
            incompcmd = False
            cmdfnd = True
            cmdstatus = True
            ambcmd = True
            Exit Sub
        ElseIf i = 1 Then
            ' Exactly one match: its full command word goes to scmds(4) and its index to
            ' tblind(4), so the deeper lookups join under it.
            constrcmd = New OleDbCommand(StrSql, con)
            constrcmd.Parameters.AddWithValue("@command", cmdtyped)
            constrreader = constrcmd.ExecuteReader()
            constrreader.Read()
            scmds(4) = constrreader(1)
            tblind(4) = constrreader(0)
            ' Column 7 true and a sixth word present: matching continues one level down.
            If constrreader(7) = True And UBound(cmdtypedsplit) > 4 Then
                cmdfnd = False
                checkthecommand_insixthlevel(cmdtypedsplit(5), prompttemp)
            ElseIf constrreader(7) = False And UBound(cmdtypedsplit) = 4 Then

                ' Column 7 false with exactly five words typed: the command is complete, and its
                ' reply is stored even when it takes no values.
                response = IIf(IsDBNull(constrreader(8)), "", constrreader(8))
                ' Value-taking row: the same copy from columns 4 to 6 and 11 as in the
                ' checkfor_incompcommand routines; the Double only counts loop passes.
                If constrreader(2) = True Then
                    tempstr = constrreader(3)
                    ReDim rvbles(tempstr - 1)
                    Dim index As Integer
                    Dim j As Integer
                    j = 4
                    index = 0

                    For tbl_ind_divd_by_4 = 0 To tempstr - 1
                        If (j > 6) Then
                            rvbles(index) = constrreader(11)
                            Exit For
                        End If

                        rvbles(index) = constrreader(j)
                        index = index + 1
                        j = j + 1
                    Next
                    Dim tempstr1 As String
                    ' The five matched words joined with spaces are the command text passed on
                    ' with rvbles.
                    tempstr1 = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4)

                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                        add_int_details(rvbles, tempstr1)
                    Else
                        ConfigureDevice(rvbles, tempstr1)
                    End If
                End If
                cmdfnd = True
                incompcmd = False
                cmdstatus = True

                ' prompt is reset before the mode tests below, so those tests see the caller's
                ' prompt.
                prompt = prompttemp


                If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                    ifacetype = "nill"
                End If
                ' Range mode keeps its twelve interface slots; every other mode resets them.
                If prompt <> "(config-if-range)#" Then
                    For i = 1 To 12
                        ifacetype_range(i) = "nill"
                    Next
                End If

            ElseIf constrreader(7) = True And UBound(cmdtypedsplit) <= 4 Then
                ' Column 7 true but no sixth word: the command is incomplete, so
                ' checkfor_endcmd_insixthlevel looks for the end entry under tblind(4).
                cmdfnd = True
                cmdstatus = True
                incompcmd = True
                tblind(4) = constrreader(0)

                checkfor_endcmd_insixthlevel(prompttemp)
            End If
        End If

        ' Closes the reader from the single-match branch; on the no-match path it was already
        ' closed after counting.
        constrreader.Close()
    End Sub
End Module
