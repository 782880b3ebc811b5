Imports System.Data.OleDb
Partial Module modcon
    ''' <summary>
    ''' An end_cmd row in tblsublabcmds7 under the current path marks the command matched so far as
    ''' complete. Its values are applied and the prompt switches to prompttemp.
    ''' </summary>
    Private Sub checkfor_endcmd_ineighthlevel(ByVal prompttemp As String)

        Dim objCommand1 As OleDbCommand
        Dim sqlquery2, cmd_toexecute, end_cmd_str As String
        Dim objDataReader1 As OleDbDataReader
        Dim i, j As Integer
        'checking for the end of the eighth level command
        end_cmd_str = "end_cmd"
        ' Each nested SELECT keeps only the row whose tbl_index equals the index chosen at that
        ' level and whose ref points to the parent row. The chain is rooted at the tblsublabcmds
        ' row with ref = dev_used_ind, so end_cmd is looked up only under the exact path matched
        ' so far. tblind(0) to tblind(6) must already be set.
        sqlquery2 = "SELECT * From tblsublabcmds7 WHERE tblsublabcmds7.command like '" & end_cmd_str & "' and ref in (SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in (SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in (SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))))) "
        objCommand1 = New OleDbCommand(sqlquery2, con)
        objDataReader1 = objCommand1.ExecuteReader()
        ' With no end_cmd row nothing changes: incompcmd, prompt and the interface state keep
        ' their previous values.
        If objDataReader1.HasRows = True Then
            objDataReader1.Read()
            incompcmd = False
            ' Column 2 flags that the row carries variable values and column 3 gives how many. A
            ' count of 0 gives an empty rvbles and the loop does not run.
            If objDataReader1(2) = True Then
                j = objDataReader1(3)
                ReDim rvbles(j - 1)
                Dim k, l As Integer
                k = 4
                l = 0
                For i = 0 To j - 1
                    ' Only columns 4 to 6 are copied in order. Once k passes 6 the next slot takes
                    ' column 11 and the copy stops, so at most four values are filled. With j = 5,
                    ' rvbles(0..2) come from columns 4..6, rvbles(3) from column 11, and rvbles(4)
                    ' stays Nothing.
                    If k > 6 Then
                        rvbles(l) = objDataReader1(11)
                        Exit For
                    Else
                        rvbles(l) = objDataReader1(k)
                        l = l + 1
                        k = k + 1
                    End If
                Next
                ' The end_cmd row adds no word of its own, so the command passed on is the seven
                ' matched words scmds(0) to scmds(6) joined by single spaces.
                cmd_toexecute = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6)
                'executing the end of the eighth level command
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(rvbles, cmd_toexecute)
                Else
                    ConfigureDevice(rvbles, cmd_toexecute)
                End If

            End If
            prompt = prompttemp

            ' Leaving interface, line or subinterface mode clears ifacetype to "nill". Leaving
            ' range mode clears ifacetype_range entries 1 to 12; entry 0 is never touched here.
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If
            If prompt <> "(config-if-range)#" Then
                Dim l As Integer
                For l = 1 To 12
                    ifacetype_range(l) = "nill"
                Next l
            End If
        End If
        objDataReader1.Close()

    End Sub

    ''' <summary>
    ''' Matches a typed token against tblsublabcmds8 rows under the path tblind(0) to tblind(7). It
    ''' then applies the match, descends a level, or flags the command ambiguous or incomplete.
    ''' </summary>
    Private Sub checkthecommand_inninethlevel(ByVal cmdtyped As String, ByVal prompttemp As String)
        Dim objCommand1 As OleDbCommand
        Dim sqlquery(), sqlquery2, cmdtyped1, cmd_toexecute As String
        Dim cmdquery_cnt As Integer = 0
        Dim objDataReader1 As OleDbDataReader
        Dim i, j, k, ubound_cmdtypedsplit As Integer
        Dim range_value As Double

        'this variable is used to check  whether the command priovided is matching with the command of the database.moreover the command of the database endsup with < and % so it here concatenating these chars to the command provided 
        Dim cmdtyped_eighth As String
        ' LIKE '<%' selects rows whose command starts with "<". That lookup is tried only when no
        ' row matches the typed word.
        cmdtyped_eighth = "<%"
        cmdtyped1 = cmdtyped
        ' The trailing % turns the typed word into a prefix, so an abbreviation matches every
        ' command starting with it. Two or more hits make it ambiguous.
        cmdtyped = cmdtyped & "%"

        cmdfnd = False

        sqlquery2 = "SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command like ? and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))))) "
        objCommand1 = New OleDbCommand(sqlquery2, con)
        ' OLE DB binds ? by position, so the name "@command" plays no part in matching. Only the
        ' typed word goes in as a parameter; the level indexes are part of the query text.
        objCommand1.Parameters.AddWithValue("@command", cmdtyped)
        objDataReader1 = objCommand1.ExecuteReader()
        While objDataReader1.Read()
            'counts  the number of records matching the cmd provided in the database
            cmdquery_cnt = cmdquery_cnt + 1
        End While
        objDataReader1.Close()
        If cmdquery_cnt = 0 Then
            'if no records are there that is 0 then this will be checked whether it is having < and % at end of the command
            cmdfnd = False
            sqlquery2 = "SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command like '" & cmdtyped_eighth & "' and ref in(SELECT tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in( SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))))) "
            checkthecondwhen_iiszero_forninethlevel(sqlquery2, prompttemp)

        ElseIf cmdquery_cnt >= 2 Then

            'setting 3 boolean variables true to come out of the loop in the functon 
            incompcmd = False
            cmdfnd = True
            cmdstatus = True
            ambcmd = True
            Exit Sub

        ElseIf cmdquery_cnt = 1 Then

            'one record  is matching with the command provided so lets configure it 
            objCommand1 = New OleDbCommand(sqlquery2, con)
            objCommand1.Parameters.AddWithValue("@command", cmdtyped)
            objDataReader1 = objCommand1.ExecuteReader()
            objDataReader1.Read()
            ' This level's word and index are recorded for the end_cmd lookup and for deeper
            ' levels, which build their paths from them.
            scmds(8) = objDataReader1(1)
            tblind(8) = objDataReader1(0)


            'checking whether the command is incomplete or not	
            If objDataReader1(7) = True And UBound(cmdtypedsplit) > 8 Then
                'if command is incomplete means there is no <% at end of the command in database and cmd typed has got more tokens
                cmdfnd = False


                checkthecommand_intenthlevel(cmdtypedsplit(9), prompttemp)

            ElseIf objDataReader1(7) = False And UBound(cmdtypedsplit) = 8 Then


                ' A DBNull response column becomes an empty string.
                response = IIf(IsDBNull(objDataReader1(8)), "", objDataReader1(8))
                If objDataReader1(2) = True Then
                    'if it has variables then check for the values
                    'storing all the values of variables in the rvbles array 
                    Dim accesskeyword, type_length As String
                    accesskeyword = objDataReader1(3)


                    ReDim rvbles(accesskeyword - 1)
                    Dim l, m As Integer
                    l = 4
                    m = 0


                    For range_value = 0 To accesskeyword - 1

                        If l > 6 Then

                            rvbles(m) = objDataReader1(11)
                            Exit For

                        Else
                            rvbles(m) = objDataReader1(l)
                            m = m + 1
                            l = l + 1
                        End If
                    Next range_value

                    ' Nine words, scmds(0) to scmds(8), form the command executed at this level.
                    cmd_toexecute = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6) & " " & scmds(7) & " " & scmds(8)
                    'checking the end of the cmd 		
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                        add_int_details(rvbles, cmd_toexecute)
                    Else
                        ConfigureDevice(rvbles, cmd_toexecute)
                    End If

                End If
                cmdfnd = True
                incompcmd = False
                cmdstatus = True
                prompt = prompttemp

                'RESETTING INTARFACETYPE VARIABLE TO NILL WHENEVER WE MOVED TO ANY OTHER MODE FROM INTERFACE MODE
                If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                    ifacetype = "nill"
                End If
                If prompt <> "(config-if-range)#" Then
                    For i = 1 To 12
                        ifacetype_range(i) = "nill"
                    Next i
                End If

            ElseIf objDataReader1(7) = True And UBound(cmdtypedsplit) <= 8 Then
                'if command is incomplete means there is no <% at end of the command in database and cmd typed has less than or equal tokens 
                'setiing cmd as fnd and incomplete as true so come out of the loop in the calling function

                cmdfnd = True
                cmdstatus = True
                ' incompcmd is set before the end_cmd lookup, which clears it only when an end_cmd
                ' row exists under this command. Without one the command stays flagged incomplete.
                incompcmd = True
                tblind(8) = objDataReader1(0)


                checkfor_endcmd_intenthlevel(prompttemp)

            End If

        End If
        objDataReader1.Close()
    End Sub
    ''' <summary>
    ''' Looks for an end_cmd row in tblsublabcmds9 under the path through tblind(8), with the same
    ''' value copy and prompt switch as the tblsublabcmds7 check.
    ''' </summary>
    Private Sub checkfor_endcmd_intenthlevel(ByVal prompttemp As String)
        Dim prompttemp1 As String
        Dim cmd_to_execute, end_cmd_str As String
        Dim objCommand As OleDbCommand
        Dim objDataReader As OleDbDataReader
        Dim sqlquery_endcmd As String
        Dim i, j As Integer

        'checking whether the end of cmd of the tenth level command
        end_cmd_str = "end_cmd"

        sqlquery_endcmd = "SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like '" & end_cmd_str & "' and ref in (SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & tblind(8) & "' and ref in (SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in (SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in (SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in (SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))))))) "
        objCommand = New OleDbCommand(sqlquery_endcmd, con)
        objDataReader = objCommand.ExecuteReader()

        'checking whether the end of cmd of the tenth level command
        If objDataReader.HasRows = True Then
            objDataReader.Read()
            incompcmd = False
            If objDataReader(2) = True Then

                j = objDataReader(3)

                ReDim rvbles(j - 1)

                Dim k, l As Integer
                k = 4
                l = 0
                For i = 0 To j - 1

                    If k > 6 Then
                        rvbles(l) = objDataReader(11)
                        Exit For
                    Else
                        rvbles(l) = objDataReader(k)
                        l = l + 1
                        k = k + 1
                    End If
                Next

                cmd_to_execute = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6) & " " & scmds(7) & " " & scmds(8)

                'executing the end of cmd of the tenth level command
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(rvbles, cmd_to_execute)
                Else
                    ConfigureDevice(rvbles, cmd_to_execute)
                End If
            End If
            prompt = prompttemp


            'RESETTING INTARFACETYPE VARIABLE TO NILL WHENEVER WE MOVED TO ANY OTHER MODE FROM INTERFACE MODE
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If
            If prompt <> "(config-if-range)#" Then

                For j = 1 To 12
                    ifacetype_range(j) = "nill"
                Next j
            End If
        End If
        objDataReader.Close()


    End Sub

    ''' <summary>
    ''' Matches the tenth typed token against tblsublabcmds9 rows under tblind(8). No deeper level
    ''' is tried from here.
    ''' </summary>
    Private Sub checkthecommand_intenthlevel(ByVal cmdtyped As String, ByVal prompttemp As String)
        Dim objCommand1 As OleDbCommand
        Dim sqlquery(), sqlquery2, cmdtyped1, cmd_toexecute As String
        Dim cmdquery_cnt As Integer = 0
        Dim objDataReader1 As OleDbDataReader
        Dim i, j, k, range_value, ubound_cmdtypedsplit, type_length As Integer

        'this variable is used to check  whether the command priovided is matching with the command of the database.moreover the command of the database endsup with < and % so it here concatenating these chars to the command provided 

        Dim cmdtyped_eighth As String
        cmdtyped_eighth = "<%"
        cmdtyped1 = cmdtyped
        cmdtyped = cmdtyped & "%"

        cmdfnd = False
        sqlquery2 = "SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like ? and ref in(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & tblind(8) & "' and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))))) "
        objCommand1 = New OleDbCommand(sqlquery2, con)
        objCommand1.Parameters.AddWithValue("@command", cmdtyped)
        objDataReader1 = objCommand1.ExecuteReader()
        While objDataReader1.Read()
            'counts  the number of records matching the cmd provided in the database
            cmdquery_cnt = cmdquery_cnt + 1
        End While
        objDataReader1.Close()

        If cmdquery_cnt = 0 Then
            'if no records are there that is 0 then this will be checked whether it is having < and % at end of the command
            cmdfnd = False
            sqlquery2 = "SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like '" & cmdtyped_eighth & "' and ref in(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & tblind(8) & "' and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))))) "
            checkthecondwhen_iiszero_fortenthlevel(sqlquery2, prompttemp)

        ElseIf cmdquery_cnt >= 2 Then

            'setting 3 boolean variables true to come out of the loop in the functon 
            incompcmd = False
            cmdfnd = True
            cmdstatus = True
            ambcmd = True
            Exit Sub

        ElseIf cmdquery_cnt = 1 Then
            'one record  is matching with the command provided so lets configure it 
            objCommand1 = New OleDbCommand(sqlquery2, con)
            objCommand1.Parameters.AddWithValue("@command", cmdtyped)
            objDataReader1 = objCommand1.ExecuteReader()
            objDataReader1.Read()


            'checking whether the command is incomplete or not	
            If UBound(cmdtypedsplit) = 9 Then
                scmds(9) = objDataReader1(1)
                response = IIf(IsDBNull(objDataReader1(8)), "", objDataReader1(8))
                If objDataReader1(2) = True Then
                    'if it has variables then check for the values
                    'storing all the values of variables in the rvbles array 
                    type_length = objDataReader1(3)
                    ReDim rvbles(type_length - 1)
                    Dim l, m As Integer
                    l = 4
                    m = 0

                    For k = 0 To type_length - 1
                        If l > 6 Then

                            rvbles(m) = objDataReader1(11)
                            Exit For

                        Else
                            rvbles(m) = objDataReader1(l)
                            m = m + 1
                            l = l + 1
                        End If
                    Next

                    'end of storing values of variables
                    cmd_toexecute = scmds(0) & " " & scmds(1) & " " & scmds(2) & " " & scmds(3) & " " & scmds(4) & " " & scmds(5) & " " & scmds(6) & " " & scmds(7) & " " & scmds(8) & " " & scmds(9)
                    'executing the end of cmd of the tenth level command
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then

                        add_int_details(rvbles, cmd_toexecute)

                    Else
                        ConfigureDevice(rvbles, cmd_toexecute)
                    End If
                End If
                cmdfnd = True
                incompcmd = False
                cmdstatus = True
                prompt = prompttemp


                'RESETTING INTARFACETYPE VARIABLE TO NILL WHENEVER WE MOVED TO ANY OTHER MODE FROM INTERFACE MODE
                If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                    ifacetype = "nill"
                End If
                If prompt <> "(config-if-range)#" Then

                    For i = 1 To 12
                        ifacetype_range(i) = "nill"
                    Next i
                End If

            End If

        End If
        objDataReader1.Close()
    End Sub



End Module
