' Matches the ninth and tenth typed words of a command against rows from a command-table query. It
' sets the shared modcon flags (cmdstatus, cmdfnd, incompcmd), the prompt, the response and the
' interface state. On a match, the ninth-level routine either finishes the command, hands off to
' the incomplete-command check, or moves on to the tenth-level routine with the next typed word.
' When the matched row's column 7 flag is set and no words follow, it builds a nested query for
' the "end_cmd" row and passes it to condtocheck_endcommand, which applies that row's variables
' through add_int_details or ConfigureDevice and then restores the prompt. Both level routines
' read cmdtypedsplit, scmds and tblind(0..7), which earlier levels must already hold.
Imports System.Data.OleDb
Imports System.Management

Partial Module modcon
    ''' <summary>
    ''' Scans the rows of strsql and acts on the first one whose column 1 passes syntaxtblecheck
    ''' against the ninth typed word. It then routes on that row's column 7 flag and on
    ''' UBound(cmdtypedsplit), the index of the last typed word, so 8 means exactly nine words. Rows
    ''' that fail the check are skipped, and if none match, no flag is set here.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forninethlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim cmdexe2 As OleDbCommand
        Dim dr As OleDbDataReader
        Dim end_command As String = "end_cmd"
        Dim tot_sql10 As String = ""
        Dim rg_cmds As String
        Dim count As Integer = 0


        cmdexe2 = New OleDbCommand(strsql, modcon.con)
        dr = cmdexe2.ExecuteReader()
        While (dr.Read())

            cmd = dr(1)


            ' Index 8 is the ninth word, so cmdtypedsplit must already hold at least nine entries
            ' when this runs.
            cmdval = cmdtypedsplit(8)

            If syntaxtblecheck(cmd, cmdval) Then
                modcon.cmdstatus = True
                ' Column 7 True with no further words means the row has children but the user
                ' stopped here, so the end_cmd child under this row is looked up and run.
                If dr(7) = True And (UBound(cmdtypedsplit) <= 8) Then
                    '**********************************CMDFND,CMDSTATUS,INCCOMD********************************************
                    modcon.cmdfnd = True
                    modcon.cmdstatus = True
                    modcon.incompcmd = True

                    tblind(8) = dr(0)
                    ' The nested IN chain runs from tblsublabcmds up to tblsublabcmds9, each
                    ' level's ref matching its parent's tbl_index. Only an end_cmd row under this
                    ' exact path of matched rows (tblind(0) to tblind(8)) for the current device
                    ' dev_used_ind is found.
                    tot_sql10 = "SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like '" & end_command & "' and ref in(" &
                        "SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & tblind(8) & "' and ref in(" &
                            "SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in(" &
                                "SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(" &
                                    "SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(" &
                                        "SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(" &
                                            "SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(" &
                                                "SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(" &
                                                    "SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(" &
                                                        "select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))))) "
                    ' Joins scmds(0..8) with single spaces; for example, nine words a to i give "a
                    ' b c d e f g h i", which is passed on as the command text.
                    rg_cmds = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6) & " " & scmds(7) & " " & scmds(8)

                    condtocheck_endcommand(tot_sql10, prompttemp, rg_cmds)
                    Exit While
                ElseIf dr(7) = False And (UBound(cmdtypedsplit) >= 9) Then
                    Exit While
                ElseIf dr(7) = False And (UBound(cmdtypedsplit) = 8) And dr(2) = False Then
                    '***********************************PROMPT CHECK******************************************
                    modcon.incompcmd = False

                    modcon.prompt = prompttemp

                    modcon.cmdfnd = True

                    modcon.response = IIf(IsDBNull(dr(8)) = True, "", dr(8))

                    ' The interface type is kept only in the interface, line and subinterface
                    ' prompts.
                    If modcon.prompt <> "(config-if)#" And modcon.prompt <> "(config-line)#" And modcon.prompt <> "(config-subif)#" Then
                        modcon.ifacetype = "nill"
                    End If

                    ' Range slots 1 to 12 keep their values only in the interface-range prompt;
                    ' any other prompt sets them to "nill".
                    If modcon.prompt = "(config-if-range)#" Then
                    Else
                        '************************************TO RESET RANGE OF INTERFACES*****************************************************
                        For count = 1 To 12
                            modcon.ifacetype_range(count) = "nill"
                        Next
                    End If
                    Exit While
                ElseIf dr(7) = True And (UBound(cmdtypedsplit) > 8) Then
                    '**********************************cmdfnd********************************************
                    modcon.cmdfnd = True
                End If
                ' Reached when a nine-word row has column 2 True, or after the last ElseIf. The
                ' incomplete-command routine receives the same strsql.
                If dr(2) = True And (UBound(cmdtypedsplit) = 8) Then
                    '*********************************************incompcmd exists**************************************************
                    modcon.incompcmd = False

                    modcon.cmdfnd = True
                    checkfor_incompcommand_inninethlevel(strsql, prompttemp)
                    Exit While
                End If

                ' Only the case of column 7 True with more words gets here, because the other
                ' column 7 True case has already left the loop. tblind(8) records this row so the
                ' tenth level can chain to it.
                If dr(7) = True Then
                    tblind(8) = dr(0)
                    checkthecommand_intenthlevel(cmdtypedsplit(9), prompttemp)
                    Exit While
                End If


            End If
        End While
        dr.Close()
    End Sub


    ''' <summary>
    ''' Routes the tenth word (index 9) the same way as the ninth level but goes no deeper. A column
    ''' 7 True row with no more words only sets incompcmd True, and with more words only sets
    ''' cmdfnd, with no end_cmd lookup.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_fortenthlevel(ByVal strsql As String, ByVal prompttemp As String)

        Dim cmdexe2 As OleDbCommand
        Dim dr As OleDbDataReader
        Dim end_command As String = "end_cmd"
        Dim tot_sql10 As String = ""
        Dim count As Integer = 0

        cmdexe2 = New OleDbCommand(strsql, modcon.con)
        dr = cmdexe2.ExecuteReader()
        While (dr.Read())


            cmd = dr(1)

            cmdval = cmdtypedsplit(9)
            If syntaxtblecheck(cmd, cmdval) Then


                modcon.cmdstatus = True

                If dr(7) = True And (UBound(cmdtypedsplit) <= 9) Then
                    '********************************************incompcmd* exists********************************************************
                    modcon.cmdstatus = True

                    modcon.incompcmd = True
                    Exit While
                ElseIf dr(7) = False And (UBound(cmdtypedsplit) >= 10) Then
                    Exit While
                ElseIf dr(7) = False And (UBound(cmdtypedsplit) = 9) And dr(2) = False Then
                    modcon.incompcmd = False
                    modcon.prompt = prompttemp

                    modcon.cmdfnd = True
                    modcon.response = IIf(IsDBNull(dr(8)) = True, "", dr(8))

                    If modcon.prompt <> "(config-if)#" And modcon.prompt <> "(config-line)#" And modcon.prompt <> "(config-subif)#" Then
                        modcon.ifacetype = "nill"
                    End If

                    If modcon.prompt = "(config-if-range)#" Then
                    Else
                        For count = 1 To 12
                            modcon.ifacetype_range(count) = "nill"
                        Next
                    End If
                    Exit While
                ElseIf dr(7) = True And (UBound(cmdtypedsplit) > 9) Then
                    '***********************************cmdfnd******************************
                    modcon.cmdfnd = True
                End If
                ' A ten-word row with column 2 True goes to the tenth-level incomplete-command
                ' routine, which receives the same strsql.
                If dr(2) = True And (UBound(cmdtypedsplit) = 9) Then
                    '*******************************************incompcmd exists************************************
                    modcon.incompcmd = False

                    modcon.cmdfnd = True
                    '************************************************************inc_cmd********************************************************************

                    checkfor_incompcommand_intenthlevel(strsql, prompttemp)
                    Exit While
                End If
            End If
        End While
        dr.Close()

    End Sub
    ''' <summary>
    ''' Reads only the first row of the end_cmd query, loads its variables into rvbles, applies
    ''' them, and then moves the prompt to prompttemp.
    ''' </summary>
    Private Sub condtocheck_endcommand(ByVal strsql As String, ByVal prompttemp As String, ByVal con_query As String)
        Dim cmdexec As OleDbCommand
        Dim dr As OleDbDataReader
        Dim m As Integer
        Dim n As Integer
        Dim i As Integer
        Dim j As Integer
        Dim varible_length As Integer = 0


        cmdexec = New OleDbCommand(strsql, modcon.con)
        dr = cmdexec.ExecuteReader()
        dr.Read()
        ' HasRows reflects whether the query returned any row, regardless of Read. With no row,
        ' nothing below runs and the flags keep the values the caller set.
        If dr.HasRows = True Then
            '********************************incomplete******************************************
            modcon.incompcmd = False
            '**********************************CHECKING THE COMMAND IS INCI_CMDS************************************************
            If dr(2) = True Then

                ' Column 3 gives the variable count. ReDim to count minus 1 gives an empty array
                ' for a count of 0, and the loop below then does nothing.
                varible_length = dr(3)
                ReDim rvbles(varible_length - 1)
                m = 4
                n = 0


                ' Columns 4 to 6 fill the first three slots, column 11 fills the fourth, and then
                ' the loop stops. For example, a count of 5 yields dr(4), dr(5), dr(6), dr(11) and
                ' leaves the fifth slot Nothing.
                For j = 0 To varible_length - 1
                    If m <= 6 Then
                        rvbles(n) = dr(m)
                    Else
                        rvbles(n) = dr(11)
                        Exit For
                    End If
                    n = n + 1
                    m = m + 1
                Next

                '*********************************************f_cmdex******************************************************
                If (modcon.prompt = "(config-if)#" Or modcon.prompt = "(config-subif)#") And modcon.dev_used_ind <> 2 Then
                    ' The test uses the prompt as it stood before this call, because modcon.prompt
                    ' is set to prompttemp only afterwards. Interface and subinterface prompts go
                    ' to add_int_details unless dev_used_ind is 2.
                    add_int_details(rvbles, con_query)
                Else
                    ConfigureDevice(rvbles, con_query)

                End If

            End If
            '*****************************************************PROMP ENTER INT-ENTPROMPT
            modcon.prompt = prompttemp

            ' The same interface-state reset as in the level routines, now applied against the new
            ' prompt.
            If modcon.prompt <> "(config-if)#" And modcon.prompt <> "(config-line)#" And modcon.prompt <> "(config-subif)#" Then
                modcon.ifacetype = "nill"
            End If

            If modcon.prompt = "(config-if-range)#" Then
            Else
                For i = 1 To 12
                    modcon.ifacetype_range(i) = "nill"
                Next
            End If


        End If


        ' The reader is closed whether or not the query returned a row.
        dr.Close()
    End Sub

End Module
