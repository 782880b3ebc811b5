' Matches typed command words, one level at a time, against the nested tables tblsublabcmds
' through tblsublabcmds4, reading them over the shared OleDb connection con. Each level tests
' candidate rows against the next typed word and then acts on the row's column 7 and column 2
' flags and on how many words were typed. It either finishes the command, looks for an "end_cmd"
' row one level down, gathers argument values for add_int_details or ConfigureDevice, or passes
' the next word to the next level. The row index chosen at each level is kept in tblind, and
' deeper queries chain through it, so tblind(0) to tblind(n-1) must be set before level n is
' queried. Results go back through the module flags cmdfnd, cmdstatus, incompcmd and ambcmd, and
' prompt is restored from prompttemp.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Management
Partial Module modcon

    ''' <summary>
    ''' Holds the typed text that syntaxtblecheck compares with each row's command text. This is
    ''' normally one word, but at the third level it can be two words joined by a space.
    ''' </summary>
    Private cmdval As Object

    ''' <summary>
    ''' Escapes text for use inside a single-quoted SQL literal by doubling each quote, so O'x
    ''' becomes O''x. Nothing gives an empty string.
    ''' </summary>
    Private Function sqlliteral(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Runs strsql and scans its rows for a second-level entry that syntaxtblecheck accepts for
    ''' typed word 1. It then decides whether the command ends here, needs an end_cmd row, is
    ''' incomplete, or continues to the third level.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forseclevel(ByVal strsql As String, ByVal prompttemp As String, ByVal strdocmd As String, ByVal docmdpmt As String)

        Dim str1 As String
        Dim strendcmd As String
        Dim strendcmd1 As String
        Dim strendcmd2 As String
        Dim strendcmd3 As String
        str1 = "end_cmd"
        Dim strfirst As String
        Dim tbleendcmd As String
        Dim tbleendcmdbkup As String
        strfirst = ""
        Dim z As Integer
        z = 0

        Dim cmd2 As OleDbCommand

        cmd2 = New OleDbCommand(strsql, con)

        Dim reader2 As OleDbDataReader

        reader2 = cmd2.ExecuteReader()

' Each pass reads one row. The scan stops only at endcheck or when Read returns False, so a failed
' syntax check simply moves on to the next row.
keepreading4:

        If (reader2.Read() = True) Then
            cmd = (reader2.Item(1))
            cmdval = cmdtypedsplit(1)
            If syntaxtblecheck(cmd, cmdval) = True Then
                cmdstatus = True
                ' Column 7 is set and only two words were typed, so the command goes no deeper.
                ' tblind(1) is recorded and the table one level down is searched for an end_cmd
                ' row under it.
                If (reader2.Item(7) = True And UBound(cmdtypedsplit) <= 1) Then
                    cmdfnd = True
                    cmdstatus = True
                    incompcmd = True

                    tblind(1) = reader2.Item(0)



                    ' The level-0 row is found by command text, prompt and dev_used_ind rather
                    ' than by tblind(0), so the typed word and the prompt pass through sqlliteral
                    ' first. tblind(1) is numeric and embedded as it stands.
                    strendcmd1 = "SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like '" & str1 & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.command like '" & sqlliteral(cmdtypedsplit(0)) & "' and commandprompt = '" & sqlliteral(prompt) & "' and tblsublabcmds.ref = " & dev_used_ind & "))"
                    strendcmd = scmds(0) & "" & scmds(1)
                    condtocheck_endcommand(strendcmd1, prompttemp, strendcmd)
                    GoTo endcheck
                ElseIf (reader2.Item(7) = False And UBound(cmdtypedsplit) >= 2) Then
                    GoTo endcheck

                ElseIf (reader2.Item(7) = False And UBound(cmdtypedsplit) = 1 And reader2.Item(2) = False) Then
                    incompcmd = False
                    prompt = prompttemp
                    cmdfnd = True
                    response = (IIf(IsDBNull(reader2.Item(8)) = True, "", reader2.Item(8)))

                    ' ifacetype is kept only while the prompt is an interface, line or
                    ' subinterface prompt. Any other prompt resets it to "nill".
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If

                    ' The twelve ifacetype_range slots survive only under the interface-range
                    ' prompt. Everywhere else they are cleared.
                    If prompt = "(config-if-range)#" Then
                        GoTo endcheck
                    Else
                        For z = 1 To 12
                            ifacetype_range(z) = "nill"
                        Next
                    End If
                    GoTo endcheck


                ElseIf (reader2.Item(7) = True And UBound(cmdtypedsplit) > 1) Then
                    cmdfnd = True
                End If

                ' Also reached when column 7 is false, exactly two words were typed and column 2
                ' is true, because none of the branches above match that case. The row's arguments
                ' are then gathered by rerunning strsql.
                If (reader2.Item(2) = True And UBound(cmdtypedsplit) = 1) Then
                    incompcmd = False
                    cmdfnd = True

                    'check incomp cmd back-up

                    checkfor_incompcommand_inseclevel(strsql, prompttemp, strdocmd, docmdpmt)

                    GoTo endcheck
                ElseIf (reader2.Item(7) = True) Then

                    ' This must be stored before the descent, because checkthecommand_inthirdlevel
                    ' builds its queries through tblind(1). After it returns, the scan goes on to
                    ' the next row rather than stopping.
                    tblind(1) = reader2.Item(0)


                    checkthecommand_inthirdlevel(cmdtypedsplit(2), prompttemp, strdocmd, docmdpmt)

                End If
            End If
            GoTo keepreading4


endcheck:
        End If
        reader2.Close()
    End Sub

    ''' <summary>
    ''' The third-level counterpart of the second-level check. It uses typed word 2, tblind(2) and a
    ''' three-word command name, and it handles a few special word pairs.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forthirdlevel(ByVal strsql As String, ByVal prompttemp As String)

        Dim str1 As String
        Dim strendcmd As String
        Dim strendcmd1 As String
        Dim strendcmd2 As String
        Dim strendcmd3 As String
        str1 = "end_cmd"
        Dim strfirst As String
        Dim tbleendcmd As String
        Dim tbleendcmdbkup As String
        strfirst = ""
        Dim z As Integer
        z = 0


        Dim cmd2 As OleDbCommand

        cmd2 = New OleDbCommand(strsql, con)

        Dim reader2 As OleDbDataReader
        reader2 = cmd2.ExecuteReader()

keepreading4:

        If (reader2.Read() = True) Then
            cmd = (reader2.Item(1))
            cmdval = cmdtypedsplit(2)
            ' For "ipv6 address" (or its short forms) and for "ping ipv6", words 2 and 3 are
            ' compared together. For example, "ipv6 address 2001::1/64 eui-64" gives cmdval
            ' "2001::1/64 eui-64".
            If cmdtypedsplit(0) = "ipv6" And (cmdtypedsplit(1) = "address" Or cmdtypedsplit(1) = "add" Or cmdtypedsplit(1) = "addr") And UBound(cmdtypedsplit) > 2 Then
                cmdval = cmdtypedsplit(2) & " " & cmdtypedsplit(3)
            ElseIf cmdtypedsplit(0) = "ping" And cmdtypedsplit(1) = "ipv6" And UBound(cmdtypedsplit) > 2 Then
                cmdval = cmdtypedsplit(2) & " " & cmdtypedsplit(3)
            End If

            If syntaxtblecheck(cmd, cmdval) = True Then
                cmdstatus = True

                ' The first two branches apply only when scmds(0) is not "banner" and scmds(1) is
                ' not "motd". Such commands instead reach the incomplete-command check below.
                If (reader2.Item(7) = True And UBound(cmdtypedsplit) <= 2 And (scmds(0) <> "banner" And scmds(1) <> "motd")) Then
                    cmdfnd = True
                    cmdstatus = True
                    incompcmd = True

                    tblind(2) = reader2.Item(0)

                    ' The end_cmd row is found through the full chain of tblind(2), tblind(1) and
                    ' tblind(0), so all three must already hold the rows matched at those levels.
                    strendcmd1 = "SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like '" & str1 & "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))) "
                    strendcmd = scmds(0) & " " & scmds(1) & " " & scmds(2)

                    condtocheck_endcommand(strendcmd1, prompttemp, strendcmd)

                    GoTo endcheck1


                ElseIf (reader2.Item(7) = False And UBound(cmdtypedsplit) >= 3 And (scmds(0) <> "banner" And scmds(1) <> "motd")) Then
                    ' Four or more words against a row without column 7 is accepted only for an
                    ' ipv6 command whose fourth word is EUI-64 in any letter case.
                    If cmdtypedsplit(0) = "ipv6" And UCase(cmdtypedsplit(3)) = "EUI-64" Then

                        cmdfnd = True
                    End If


                    GoTo endcheck1

                ElseIf (reader2.Item(7) = False And UBound(cmdtypedsplit) = 2 And reader2.Item(2) = False) Then
                    incompcmd = False
                    prompt = prompttemp
                    cmdfnd = True
                    response = (IIf(IsDBNull(reader2.Item(8)) = True, "", reader2.Item(8)))

                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    If prompt = "(config-if-range)#" Then
                        GoTo endcheck1
                    Else
                        For z = 1 To 12
                            ifacetype_range(z) = "nill"
                        Next
                    End If
                    GoTo endcheck1



                ElseIf (reader2.Item(7) = True And UBound(cmdtypedsplit) > 2) Then
                    cmdfnd = True
                End If

                ' And binds tighter than Or, so this is true for column 2 with exactly three
                ' words, for "banner motd", or whenever scmds(1) is "login" or "exec", whatever
                ' the other words are.
                If ((reader2.Item(2) = True And UBound(cmdtypedsplit) = 2) Or (scmds(0) = "banner" And scmds(1) = "motd" Or scmds(1) = "login" Or scmds(1) = "exec")) Then
                    incompcmd = False
                    cmdfnd = True

                    checkfor_incompcommand_inthirdlevel(strsql, prompttemp)

                    GoTo endcheck1
                ElseIf (reader2.Item(7) = True) Then

                    ' The row index is saved for the fourth-level query chain. The scan then
                    ' continues with the next row.
                    tblind(2) = reader2.Item(0)


                    checkthecommand_infourthlevel(cmdtypedsplit(3), prompttemp)

                End If
            End If
            GoTo keepreading4

endcheck1:
        End If
        reader2.Close()
    End Sub


    ''' <summary>
    ''' Rereads the first row of strsql and turns its argument columns into rvbles. It then applies
    ''' the one-word command scmds(0) to the device or interface. At least one row must exist,
    ''' because Read is not checked.
    ''' </summary>
    Private Sub checkfor_incompcommand_inseclevel(ByVal strsql As String, ByVal prompttemp As String, ByVal strdocmd As String, ByVal docmdpmt As String)

        Dim cmd As OleDbCommand
        Dim counter As Integer
        Dim strendcmd As String
        Dim x, cc, j As Integer
        Dim reader As OleDbDataReader
        counter = 0
        strendcmd = ""
        x = 0
        Dim i As Integer
        i = 0
        Dim no_of_rvbles As Integer
        cmd = New OleDbCommand(strsql, con)

        reader = cmd.ExecuteReader()

        reader.Read()

        ' Column 3 gives the number of argument values. A value of zero makes rvbles empty and
        ' skips the loop.
        no_of_rvbles = reader.Item(3)
        ReDim rvbles(0 To no_of_rvbles - 1)
        cc = 4
        x = 0

            ' Values come from columns 4, 5 and 6 in order. A fourth value comes from column 11,
            ' and the loop then stops. For example, a count of 2 gives columns 4 and 5, and a
            ' count of 4 gives columns 4, 5, 6 and 11. Any slots past the fourth stay empty.
            For j = 0 To no_of_rvbles - 1

                If cc > 6 Then
                    rvbles(x) = reader.Item(11)
                    GoTo exitfer3

                Else
                    rvbles(x) = reader.Item(cc)
                    x = x + 1
                    cc = cc + 1

                End If
            Next

exitfer3:

        strendcmd = scmds(0)

        ' Under the interface or subinterface prompt, the values go to add_int_details, unless
        ' dev_used_ind is 2. Every other case goes to ConfigureDevice.
        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, strendcmd)


        Else
            Call ConfigureDevice(rvbles, strendcmd)
        End If

        ' The prompt is restored after the command is applied.
        prompt = prompttemp

endcheckinsec:

endcheck:
        reader.Close()

    End Sub
    ''' <summary>
    ''' Does the same as the second-level version, but applies the two-word command "scmds(0)
    ''' scmds(1)".
    ''' </summary>
    Private Sub checkfor_incompcommand_inthirdlevel(ByVal strsql As String, ByVal prompttemp As String)

        Dim cmd As OleDbCommand
        Dim counter As Integer
        Dim strendcmd As String
        Dim x, cc, j As Integer
        Dim reader As OleDbDataReader
        counter = 0
        strendcmd = ""
        x = 0
        Dim i As Integer
        i = 0
        Dim no_of_rvbles As Integer
        cmd = New OleDbCommand(strsql, con)

        reader = cmd.ExecuteReader()

        reader.Read()
        no_of_rvbles = reader.Item(3)
        ReDim rvbles(0 To no_of_rvbles - 1)
        cc = 4
        x = 0

        For j = 0 To no_of_rvbles - 1

            If cc > 6 Then
                rvbles(x) = reader.Item(11)
                GoTo here1

            Else
                rvbles(x) = reader.Item(cc)
                x = x + 1
                cc = cc + 1

            End If
        Next


here1:

        strendcmd = scmds(0) & " " & scmds(1)

        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, strendcmd)

        Else
            Call ConfigureDevice(rvbles, strendcmd)
        End If

        prompt = prompttemp

        reader.Close()

    End Sub
    ''' <summary>
    ''' Looks up typed word 3 in tblsublabcmds3 under tblind(0) to tblind(2). The outcome depends on
    ''' how many rows match: none, one, or several.
    ''' </summary>
    Private Sub checkthecommand_infourthlevel(ByVal cmdtyped As String, ByVal prompttemp As String)

        Dim strsql As String
        Dim cmd As OleDbCommand
        Dim cmd0 As OleDbCommand
        Dim cmd2 As OleDbCommand
        Dim cmd3 As OleDbCommand
        Dim cfrmcnt As Integer


        Dim cmdtyped1 As String
        Dim strendcmd As String
        Dim counter As Integer


        Dim reader As OleDbDataReader
        Dim reader1 As OleDbDataReader
        Dim reader0 As OleDbDataReader
        Dim reader2 As OleDbDataReader
        Dim reader3 As OleDbDataReader
        Dim f, cc, j, x, y As Integer
        Dim strquescmd As String
        Dim strendcmd3 As String
        Dim tbleendcmd As String
        Dim unqcmd As Integer

        Dim strendcmd2 As String
        Dim tbleendcmdbkup As String
        Dim strendcmd1 As String
        j = 0
        f = 0
        strquescmd = "<%"

        cmdtyped1 = cmdtyped
        ' The percent sign makes LIKE match by prefix. For example, "sh" becomes "sh%" and matches
        ' every command starting with "sh". cmdtyped1 keeps the bare word for the "vlan" test.
        cmdtyped = cmdtyped & "%"
        cmdfnd = False
        '---------------------
        strsql = "SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like ? and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))) "

        cmd0 = New OleDbCommand(strsql, con)
        ' OleDb binds parameters by position to the ?, so the name given here does not matter.
        cmd0.Parameters.AddWithValue("@command", cmdtyped)

        reader0 = cmd0.ExecuteReader()
checkreadingsinzan:

        ' Counts the matching rows into f. This uses up the reader, which is why the query is
        ' built again below when exactly one row matches.
        If reader0.Read() = True Then
            f = f + 1
            GoTo checkreadingsinzan
        End If
        reader0.Close()
        '====================

        If f = 0 Then
            cmdfnd = False

            ' When nothing matches the prefix, rows whose command text starts with "<" are looked
            ' for instead, and that query goes to the fourth-level condition check.
            strendcmd = "SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like '" & strquescmd & "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))"

            '-------------------------
            Dim strendcmd0 As String
            strendcmd0 = ""
            checkthecondwhen_iiszero_forfourthlevel(strendcmd, prompttemp)


        ElseIf f >= 2 And Trim(cmdtyped1) = "vlan" Then
            incompcmd = False
            cmdfnd = True
            cmdstatus = True
            ambcmd = True
            Exit Sub
        ElseIf f = 1 Then
            ' A forward-only reader cannot rewind, so the same query runs again to fetch the
            ' single matching row. Its command text and index fill scmds(3) and tblind(3).
            cmd0 = New OleDbCommand(strsql, con)
            cmd0.Parameters.AddWithValue("@command", cmdtyped)

            reader0 = cmd0.ExecuteReader()

            reader0.Read()
            scmds(3) = CStr((reader0.Item(1)))
            tblind(3) = CInt((reader0.Item(0)))


            ' Column 7 set and a fifth word present: the search moves down with cmdtypedsplit(4),
            ' leaving cmdfnd False for the deeper level to set.
            If (reader0.Item(7) = True And UBound(cmdtypedsplit) > 3) Then
                cmdstatus = True
                incompcmd = False
                cmdfnd = False

                checkthecommand_infifthlevel(cmdtypedsplit(4), prompttemp)

            ElseIf (reader0.Item(7) = False And UBound(cmdtypedsplit) = 3) Then
                response = (IIf(IsDBNull(reader0.Item(8)) = True, "", reader0.Item(8)))

                If reader0.Item(2) = True Then
                    j = reader0.Item(3)
                    ReDim rvbles(0 To j - 1)
                    cc = 4
                    x = 0

                    For y = 0 To j - 1

                        If cc > 6 Then
                            rvbles(x) = reader0.Item(11)
                            GoTo exitfor4

                        Else
                            rvbles(x) = reader0.Item(cc)
                            x = x + 1
                            cc = cc + 1

                        End If
                    Next

exitfor4:

                    strendcmd = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3)

                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                        add_int_details(rvbles, strendcmd)
                    Else
                        Call ConfigureDevice(rvbles, strendcmd)
                    End If
                End If

                cmdfnd = True
                incompcmd = False
                cmdstatus = True

                prompt = prompttemp

                If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                    ifacetype = "nill"
                End If
                If prompt = "(config-if-range)#" Then
                    GoTo endcheck1
                Else
                    For cfrmcnt = 1 To 12
                        ifacetype_range(cfrmcnt) = "nill"
                    Next
                End If
                GoTo endcheck1



            ElseIf (reader0.Item(7) = True And UBound(cmdtypedsplit) <= 3) Then
                cmdfnd = True
                cmdstatus = True
                incompcmd = True


                tblind(3) = reader0.Item(0)

                checkfor_endcmd_infifthlevel(prompttemp)

                GoTo endcheck1
            End If
endcheck1:
        End If

        reader0.Close()

    End Sub
    ''' <summary>
    ''' Searches tblsublabcmds4 for an end_cmd row under tblind(0) to tblind(3). If one exists, the
    ''' pending command is completed, and when column 2 is set its arguments are applied as a
    ''' five-word command.
    ''' </summary>
    Private Sub checkfor_endcmd_infifthlevel(ByVal prompttemp As String)

        Dim strsql As String
        Dim cmd As OleDbCommand
        Dim cmd0 As OleDbCommand
        Dim cmd2 As OleDbCommand
        Dim cmd3 As OleDbCommand
        Dim strendcmd As String
        Dim counter As Integer
        Dim x, y, cc, j As Integer
        Dim strquescmd As String
        Dim strendcmd3 As String
        Dim tbleendcmd As String
        Dim unqcmd As Integer

        Dim strendcmd2 As String
        Dim tbleendcmdbkup As String
        Dim strendcmd1 As String
        Dim no_of_rvbles As Integer

        Dim reader0 As OleDbDataReader
        Dim reader1 As OleDbDataReader

        Dim prevcmd As String

        strquescmd = "end_cmd"
        '---------------------
        strsql = "SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.command like '" & strquescmd & "' and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))) "

        cmd0 = New OleDbCommand(strsql, con)

        reader0 = cmd0.ExecuteReader()


        ' Without a matching row, incompcmd keeps whatever the caller set and nothing is applied.
        If reader0.HasRows = True Then
            reader0.Read()
            incompcmd = False

            If reader0.Item(2) = True Then
                no_of_rvbles = reader0.Item(3)
                ReDim rvbles(0 To no_of_rvbles - 1)
                cc = 4
                x = 0

                For j = 0 To no_of_rvbles - 1

                    If cc > 6 Then
                        rvbles(x) = reader0.Item(11)
                        GoTo exitfor34

                    Else
                        rvbles(x) = reader0.Item(cc)
                        x = x + 1
                        cc = cc + 1

                    End If

                Next

exitfor34:

                ' The command name joins scmds(0) through scmds(4), so all five must already be
                ' filled.
                strendcmd = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4)

                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(rvbles, strendcmd)


                Else
                    Call ConfigureDevice(rvbles, strendcmd)
                End If
            End If
            prompt = prompttemp

            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If

            ' This is the same clearing rule as the other levels, written as a direct test instead
            ' of a jump.
            If prompt <> "(config-if-range)#" Then
                For j = 1 To 12
                    ifacetype_range(j) = "nill"
                Next
            End If
        End If
        reader0.Close()

    End Sub
End Module
