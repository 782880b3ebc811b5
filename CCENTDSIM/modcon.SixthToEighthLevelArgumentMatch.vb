Imports System.Data.OleDb

Partial Module modcon

    'command and condition to display


    ''' <summary>
    ''' Matches the sixth typed word against candidate rows from strsql. cmdtypedsplit must hold at
    ''' least six words, because index 5 is read for every row. The first row that passes the syntax
    ''' check decides the outcome, and the loop exits. This method never resets cmdfnd to False, so
    ''' a miss leaves the caller's value as it was.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forsixthlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim endcmd As String = "end_cmd"
        Dim strsql4, writecmd As String
        strsql4 = ""
        Dim rc As Integer = 0
        Dim cmdtoexec As OleDbCommand
        cmdtoexec = New OleDbCommand(strsql, con)
        Dim dbrd2 As OleDbDataReader
        'execute the command on the conection through oledbdatareader
        dbrd2 = cmdtoexec.ExecuteReader()
        'reading through the command executed using oledbdatareader variable
        Do While dbrd2.Read()
            ' Column 1 holds the keyword pattern. The shared cmd field is overwritten for each
            ' row, so after the loop it holds the last row read.
            cmd = dbrd2.Item(1) ' cmd is globally defined
            'checking syntax of command for next stage
            cmdval = cmdtypedsplit(5)

            ' Rows that fail the syntax check fall through to the next row, so the order of rows
            ' in the query result matters.
            If syntaxtblecheck(cmd, CStr(cmdval)) = True Then
                cmdstatus = True

                'check for  iscmd = 1 and return the response
                If dbrd2.Item(7) = True And (UBound(cmdtypedsplit) <= 5) Then
                    ' main output will be printed
                    cmdfnd = True
                    cmdstatus = True
                    ' Set to incomplete first and left to condtocheck_endcommand to settle from
                    ' the end_cmd lookup.
                    incompcmd = True ' command incomplete
                    tblind(5) = CInt(dbrd2.Item(0))
                    ' Every level is pinned to the tbl_index matched earlier, so tblind(0) to
                    ' tblind(4) must already be filled by the outer levels. Level 0 is also
                    ' filtered by the device in use. LIKE has no wildcard here, so it acts as an
                    ' equality test on the number.
                    strsql4 = "SELECT * From tblsublabcmds6 WHERE tblsublabcmds6.command like '" & endcmd & _
                          "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & CStr(tblind(5)) & _
                          "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & CStr(tblind(4)) & _
                          "'  and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & CStr(tblind(3)) & _
                          "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & CStr(tblind(2)) & _
                          "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & CStr(tblind(1)) & _
                          "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & CStr(tblind(0)) & _
                          "' and tblsublabcmds.ref = " & CStr(dev_used_ind) & " )))))) "
                    ' this if is to check the last command completed
                    writecmd = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5)

                    condtocheck_endcommand(strsql4, prompttemp, writecmd)
                    Exit Do
                            'when command is complete 
                            'when condition is wronf it will goto inner queries 
                            'When iscmd is 0 or 1 and condition is 0

                ElseIf dbrd2.Item(7) = False And UBound(cmdtypedsplit) >= 6 Then

                    ' More words were typed, but this row has no deeper level. The loop stops
                    ' without setting cmdfnd.
                    Exit Do
                ElseIf (dbrd2.Item(7) = False And (UBound(cmdtypedsplit) = 5)) And dbrd2.Item(2) = False Then
                    'copy the content 
                    ' when command is copmlete
                    incompcmd = False
                    ' The prompt is switched before the mode tests below, so they test the new
                    ' mode.
                    prompt = prompttemp
                    cmdfnd = True
                    ' Assigning DBNull to a String would throw, so a null response becomes an
                    ' empty string.
                    response = IIf(IsDBNull(dbrd2.Item(8)), "", dbrd2.Item(8))
                    ' The interface context is cleared unless the new prompt is an interface, line
                    ' or subinterface mode.
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    ' Range entries are kept only in interface-range mode. Slots 1 to 12 are
                    ' cleared and slot 0 is not, so ifacetype_range needs at least 13 elements.
                    If prompt = "(config-if-range)#" Then
                        Exit Do
                    Else
                        For rc = 1 To 12
                            ifacetype_range(rc) = "nill"
                        Next
                        Exit Do
                    End If
                    ' it for when iscmd is 0 and condition is wrong
                ElseIf (dbrd2.Item(7) = True) And (UBound(cmdtypedsplit) > 5) Then
                    ' A deeper level exists and more words were typed. The ElseIf further down
                    ' descends into it.
                    cmdfnd = True
                End If

                ' when command is incomplete
                ' variable seventh is converted into variant varible rvbles() and sent over to be displayed in config mode
                If dbrd2.Item(2) = True And (UBound(cmdtypedsplit) = 5) Then
                    ' main output will be printed
                    incompcmd = False
                    cmdfnd = True
                    Dim i_ As Double
                    ' Column 3 gives how many values the command carries. If it is 0, ReDim gives
                    ' an empty array and the loop does not run.
                    Dim end_index As String = dbrd2.Item(3)
                    ReDim rvbles(end_index - 1)
                    Dim x As Integer = 4, yy As Integer
                    yy = 0
                    ' Columns 4 to 6 fill the first three slots, and column 11 fills the fourth
                    ' slot, ending the copy. With end_index 5, rvbles(0..2) come from columns 4 to
                    ' 6, rvbles(3) comes from column 11, and rvbles(4) stays Nothing. With
                    ' end_index 2, only columns 4 and 5 are copied.
                    For i_ = 0 To CDbl(end_index) - 1
                        'copy the variables in new global variables
                        If x > 6 Then
                            rvbles(yy) = dbrd2.Item(11)
                            Exit For
                        Else
                            rvbles(yy) = dbrd2.Item(x)
                            yy = yy + 1
                            x = x + 1
                        End If
                    Next
                    writecmd = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5)

                    ' This test reads the prompt before it is replaced, so the current mode picks
                    ' the handler. Interface and subinterface modes go to add_int_details unless
                    ' dev_used_ind is 2.
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                        add_int_details(rvbles, writecmd)
                    Else
                        ConfigureDevice(rvbles, writecmd)
                    End If
                    ' The prompt changes only after the values are applied.
                    prompt = prompttemp
                    Exit Do
                    'check for the next level
                ElseIf (dbrd2.Item(7) = True) Then

                    ' Records this level's index so the deeper levels and their end_cmd query can
                    ' chain on it.
                    tblind(5) = CInt(dbrd2.Item(0))

                    checkthecommand_inseventhlevel(cmdtypedsplit(6), prompttemp)
                    Exit Do
                End If

                If dbrd2.Item(2) = True And (UBound(cmdtypedsplit) = 5) Then
                    ' main output will be printed
                    incompcmd = False
                    cmdfnd = True
                    checkfor_incompcommand_insixthlevel(strsql, prompttemp)
                    Exit Do
                End If

                If (dbrd2.Item(7) = True) Then

                    tblind(5) = CInt(dbrd2.Item(0))

                End If
            End If

        Loop
        dbrd2.Close()
    End Sub

    ''' <summary>
    ''' This is the same flow one level deeper. It reads the seventh word, cmdtypedsplit(6), which
    ''' must exist. It relies on tblind(0) to tblind(5) set by the outer levels.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forseventhlevel(ByVal strsql As String, ByVal prompttemp As String)


        Dim strsql5, writecmd As String
        Dim endcmd As String = "end_cmd"
        strsql5 = ""
        Dim rc As Integer = 0
        Dim cmdtoexec As OleDbCommand
        cmdtoexec = New OleDbCommand(strsql, con)
        Dim dbrd2 As OleDbDataReader
        'execute the command on the conection through oledbdatareader
        dbrd2 = cmdtoexec.ExecuteReader()
        'reading through the command executed using oledbdatareader variable
        Do While dbrd2.Read()
            cmd = dbrd2.Item(1) ' cmd is globally defined
            'checking syntax of command for next stage
            cmdval = cmdtypedsplit(6)

            If syntaxtblecheck(cmd, CStr(cmdval)) = True Then
                cmdstatus = True

                'check for  iscmd = 1 and return the response
                If dbrd2.Item(7) = True And (UBound(cmdtypedsplit) <= 6) Then

                    ' main output will be printed
                    cmdfnd = True
                    cmdstatus = True
                    incompcmd = True ' command incomplete
                    tblind(6) = CInt(dbrd2.Item(0))
                    ' This query chains through level 6 using tblind(6), which is set just above,
                    ' plus every earlier index.
                    strsql5 = "SELECT * From tblsublabcmds7 WHERE tblsublabcmds7.command like '" & endcmd & _
                           "' and ref in (SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & CStr(tblind(6)) & _
                           "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & CStr(tblind(5)) & _
                           "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & CStr(tblind(4)) & _
                           "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & CStr(tblind(3)) & _
                           "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & CStr(tblind(2)) & _
                           "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & CStr(tblind(1)) & _
                           "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & CStr(tblind(0)) & _
                           "' and tblsublabcmds.ref = " & CStr(dev_used_ind) & " ))))))) "
                    ' writecmd joins seven entries of scmds, so scmds must hold at least seven
                    ' elements.
                    writecmd = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & _
                          scmds(6)
                    condtocheck_endcommand(strsql5, prompttemp, writecmd)
                    Exit Do
                            'when command is complete 
                            'when condition is wronf it will goto inner queries 
                            'When iscmd is 0 or 1 and condition is 0

                ElseIf dbrd2.Item(7) = False And UBound(cmdtypedsplit) >= 7 Then
                    ' There are extra words past the seventh, but the row has no deeper level.
                    Exit Do
                ElseIf (dbrd2.Item(7) = False And (UBound(cmdtypedsplit) = 6)) And dbrd2.Item(2) = False Then
                    'copy the content 
                    ' when command is copmlete
                    incompcmd = False
                    prompt = prompttemp
                    cmdfnd = True
                    ' A null response becomes an empty string so the String assignment does not
                    ' throw.
                    response = IIf(IsDBNull(dbrd2.Item(8)), "", dbrd2.Item(8))
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    If prompt = "(config-if-range)#" Then
                        Exit Do
                    Else
                        ' As at the sixth level, slot 0 of ifacetype_range is left as it is.
                        For rc = 1 To 12
                            ifacetype_range(rc) = "nill"
                        Next
                        Exit Do
                    End If
                    ' it for when iscmd is 0 and condition is wrong
                ElseIf (dbrd2.Item(7) = True) And (UBound(cmdtypedsplit) > 6) Then
                    cmdfnd = True
                End If

                ' when command is incomplete
                If dbrd2.Item(2) = True And (UBound(cmdtypedsplit) = 6) Then
                    ' main output will be printed
                    incompcmd = False
                    cmdfnd = True
                    ' Unlike the sixth level, the variables are not copied here. The original
                    ' query is handed to the helper for this level.
                    checkfor_incompcommand_inseventhlevel(strsql, prompttemp)
                    Exit Do
                    'check for the next level
                ElseIf (dbrd2.Item(7) = True) Then

                    tblind(6) = CInt(dbrd2.Item(0))

                    ' Descends with the eighth word, which exists because column 7 True with seven
                    ' or fewer words already exited above.
                    checkthecommand_ineighthlevel(cmdtypedsplit(7), prompttemp)
                    Exit Do
                End If
            End If

        Loop
        dbrd2.Close()
    End Sub

    ''' <summary>
    ''' This is the same flow for the eighth word, cmdtypedsplit(7). It needs tblind(0) to tblind(6)
    ''' from the outer levels.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_foreighthlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim strsql6, writecmd As String
        Dim endcmd As String = "end_cmd"
        strsql6 = ""
        Dim rc As Integer = 0
        Dim cmdtoexec As OleDbCommand
        cmdtoexec = New OleDbCommand(strsql, con)
        Dim dbrd2 As OleDbDataReader
        'execute the command on the conection through oledbdatareader
        dbrd2 = cmdtoexec.ExecuteReader()
        'reading through the command executed using oledbdatareader variable
        Do While dbrd2.Read()
            cmd = dbrd2.Item(1) ' cmd is globally defined
            'checking syntax of command for next stage
            cmdval = cmdtypedsplit(7)

            If syntaxtblecheck(cmd, CStr(cmdval)) = True Then
                cmdstatus = True

                'check for  iscmd = 1 and return the response
                If dbrd2.Item(7) = True And (UBound(cmdtypedsplit) <= 7) Then

                    ' main output will be printed
                    cmdfnd = True
                    cmdstatus = True
                    incompcmd = True ' command incomplete
                    tblind(7) = CInt(dbrd2.Item(0))

                    ' The nine-table chain ends at tblsublabcmds8. Every tblind entry from 0 to 7
                    ' must be current.
                    strsql6 = "SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command like '" & endcmd & _
                          "' and ref in(SELECT tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & CStr(tblind(7)) & _
                          "' and ref in( SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & CStr(tblind(6)) & _
                          "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & CStr(tblind(5)) & _
                          "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & CStr(tblind(4)) & _
                          "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & CStr(tblind(3)) & _
                          "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & CStr(tblind(2)) & _
                          "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & CStr(tblind(1)) & _
                          "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & CStr(tblind(0)) & _
                          "' and tblsublabcmds.ref = " & CStr(dev_used_ind) & " )))))))) "
                    writecmd = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & _
                            scmds(6) & " " & scmds(7)

                    condtocheck_endcommand(strsql6, prompttemp, writecmd)
                    Exit Do
                            'when command is complete 
                            'when condition is wronf it will goto inner queries 
                            'When iscmd is 0 or 1 and condition is 0

                ElseIf dbrd2.Item(7) = False And UBound(cmdtypedsplit) >= 8 Then
                    ' There are extra words past the eighth, but the row has no deeper level.
                    Exit Do
                ElseIf (dbrd2.Item(7) = False And (UBound(cmdtypedsplit) = 7)) And dbrd2.Item(2) = False Then
                    'copy the content 
                    ' when command is copmlete
                    incompcmd = False
                    prompt = prompttemp
                    cmdfnd = True
                    response = IIf(IsDBNull(dbrd2.Item(8)), "", dbrd2.Item(8))
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    If prompt = "(config-if-range)#" Then
                        Exit Do
                    Else
                        For rc = 1 To 12
                            ifacetype_range(rc) = "nill"
                        Next
                        Exit Do
                    End If
                    ' it for when iscmd is 0 and condition is wrong
                ElseIf (dbrd2.Item(7) = True) And (UBound(cmdtypedsplit) > 7) Then
                    cmdfnd = True
                End If

                ' when command is incomplete
                If dbrd2.Item(2) = True And (UBound(cmdtypedsplit) = 7) Then
                    ' main output will be printed
                    incompcmd = False
                    cmdfnd = True
                    ' Exactly eight words and a row that takes values. The same query is passed on
                    ' to the eighth-level helper.
                    checkfor_incompcommand_ineigththlevel(strsql, prompttemp)
                    Exit Do
                    'check for the next level
                ElseIf (dbrd2.Item(7) = True) Then

                    tblind(7) = CInt(dbrd2.Item(0))

                    ' Passes the ninth word on, after recording this level's index for the next
                    ' query in the chain.
                    checkthecommand_inninethlevel(cmdtypedsplit(8), prompttemp)
                    Exit Do
                End If
            End If

        Loop
        dbrd2.Close()

    End Sub


End Module
