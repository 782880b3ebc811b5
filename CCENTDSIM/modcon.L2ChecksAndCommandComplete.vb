' Supports a simulated router command line in two ways: it decides whether an interface's layer-2
' settings (ISDN dialer items, PPP encapsulation, frame relay encapsulation, frame type and map)
' are present in the database, and it resolves partly typed commands against tblsublabcmds. Each
' check function reads one column for the current deviceused and interface_type, plus subint_num
' under a subinterface prompt, through OleDb on the shared connection con. The update subs then
' write each outcome as a 0/1 flag into the same column of three tables. Command completion enters
' at commandcomplete, which fixes the prompt to search under. It passes one-word input to
' check_commandinfirstlevel and longer input to check_commandin_nextlevels. Results come back
' through shared module fields such as cmd_left, scmds, tblind and rval rather than through return
' values.
Imports System.Data.OleDb

Partial Module modcon


    ''' <summary>
    ''' Writes the ISDN layer-2 flag into the l2_isdn column of the tables named by riptbl, osiptbl
    ''' and eiiptbl, matching rows by int_name = interface_type and ref = dev_num. The flag and
    ''' device number are concatenated into the SQL, while the interface name is bound as a
    ''' positional parameter. A table with no matching row is simply left unchanged.
    ''' </summary>
    Private Sub update_ripospfandeigrp_tableforl2isdn(ByVal l2isdn As Integer, ByVal dev_num As Integer)
        Dim cmd As New OleDbCommand("UPDATE " & riptbl & " SET  l2_isdn  = " & l2isdn & " where int_name = ? and ref = " & dev_num, con)
        cmd.Parameters.AddWithValue("?", interface_type & "")
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("UPDATE " & osiptbl & " SET  l2_isdn  = " & l2isdn & " where int_name = ? and ref = " & dev_num, con)
        cmd.Parameters.AddWithValue("?", interface_type & "")
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("UPDATE " & eiiptbl & " SET  l2_isdn  = " & l2isdn & " where int_name = ? and ref = " & dev_num, con)
        cmd.Parameters.AddWithValue("?", interface_type & "")
        cmd.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Returns True only when a joined row exists for deviceused and interface_type and its
    ''' d_group_num differs from "Not Set", ignoring case. StrComp returns -1, 0 or 1, and any
    ''' nonzero result counts as True in the If, so a missing row or "not set" gives False. Only the
    ''' first returned row is read.
    ''' </summary>
    Private Function checkfordialergroupexists() As Boolean
        Dim found As Boolean = False
        Dim cmd As New OleDbCommand("SELECT int_det.d_group_num FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", con)
        cmd.Parameters.AddWithValue("?", deviceused & "")
        cmd.Parameters.AddWithValue("?", interface_type & "")

        Dim ds As OleDbDataReader
        ds = cmd.ExecuteReader()

        If ds.HasRows = True Then
            ds.Read()
            If StrComp(ds(0), "Not Set", vbTextCompare) Then
                found = True

            End If

        End If
        ds.Close()
        Return found

    End Function
    ''' <summary>
    ''' Applies the same test as checkfordialergroupexists to the d_string column: it returns False
    ''' when no row exists or when the first row holds "Not Set" in any letter case.
    ''' </summary>
    Private Function checkfordialerstringexists() As Boolean
        Dim found As Boolean = False
        Dim cmd As New OleDbCommand("SELECT int_det.d_string FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", con)
        cmd.Parameters.AddWithValue("?", deviceused & "")
        cmd.Parameters.AddWithValue("?", interface_type & "")

        Dim ds As OleDbDataReader
        ds = cmd.ExecuteReader()

        If ds.HasRows = True Then
            ds.Read()
            If StrComp(ds(0), "Not Set", vbTextCompare) Then
                found = True

            End If
        End If
        ds.Close()
        Return found

    End Function
    ''' <summary>
    ''' Reads the dlist_type row from the variables table, where each device has its own column
    ''' whose name is compared case-insensitively with deviceused. Returns True when that device's
    ''' cell equals "permit", ignoring case; any other value, a missing column or an empty result
    ''' gives False.
    ''' </summary>
    Private Function checkfordialerlistexists() As Boolean
        Dim adp As OleDbDataAdapter
        Dim eflag_table As New DataTable
        Dim found As Boolean = False


        adp = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'dlist_type' ", con)
        adp.Fill(eflag_table)
        For Each dr As DataRow In eflag_table.Rows
            For Each dc As DataColumn In eflag_table.Columns
                If StrComp(dc.ColumnName, deviceused, vbTextCompare) = 0 Then
                    If StrComp(dr(dc), "permit", vbTextCompare) = 0 Then
                        found = True
                        ' Stops scanning columns once the device's column has produced a match.
                        Exit For
                    End If
                End If

            Next
            ' Leaves after the first row, so only the first dlist_type row is ever examined.
            Exit For
        Next

        Return found
    End Function
    ''' <summary>
    ''' Uses the same column-per-device lookup as checkfordialerlistexists, but reads
    ''' isdn_switch_type and returns True whenever the device's cell is anything other than "Not
    ''' Set" (case-insensitive).
    ''' </summary>
    Private Function checkswitchtypeexists() As Boolean
        Dim adp As OleDbDataAdapter
        Dim eflag_table As New DataTable
        Dim found As Boolean = False


        adp = New OleDbDataAdapter("SELECT * from " & rvblestble & " where Config_Variable = 'isdn_switch_type'  ", con)
        adp.Fill(eflag_table)
        For Each dr As DataRow In eflag_table.Rows
            For Each dc As DataColumn In eflag_table.Columns
                If StrComp(dc.ColumnName, deviceused, vbTextCompare) = 0 Then
                    If StrComp(dr(dc), "Not Set", vbTextCompare) <> 0 Then
                        found = True
                        Exit For
                    End If
                End If

            Next
            Exit For
        Next

        Return found
    End Function
    ''' <summary>
    ''' Returns True when the first joined row's encap_short equals "ppp". Unlike the neighbouring
    ''' checks, it compares with the = operator rather than StrComp with vbTextCompare.
    ''' </summary>
    Private Function checkencapexists() As Boolean
        Dim found As Boolean = False
        Dim cmd As New OleDbCommand("SELECT int_det.encap_short FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", con)
        cmd.Parameters.AddWithValue("?", deviceused & "")
        cmd.Parameters.AddWithValue("?", interface_type & "")

        Dim ds As OleDbDataReader
        ds = cmd.ExecuteReader()

        If ds.HasRows = True Then
            ds.Read()
            If ds(0) = "ppp" Then
                found = True

            End If

        End If
        ds.Close()
        Return found
    End Function
    ''' <summary>
    ''' Applies the same "Not Set" test as the other dialer checks to the dailer_dest_ip column.
    ''' </summary>
    Private Function checkfordialermapexists() As Boolean
        Dim found As Boolean = False
        Dim cmd As New OleDbCommand("SELECT int_det.dailer_dest_ip FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", con)
        cmd.Parameters.AddWithValue("?", deviceused & "")
        cmd.Parameters.AddWithValue("?", interface_type & "")

        Dim ds As OleDbDataReader
        ds = cmd.ExecuteReader()

        If ds.HasRows = True Then
            ds.Read()
            If StrComp(ds(0), "Not Set", vbTextCompare) Then
                found = True

            End If
        End If
        ds.Close()

        Return found

    End Function
    ''' <summary>
    ''' Chooses its query by prompt. At the interface prompt it reads encap_short from int_det; at
    ''' the subinterface prompt it reads it from the frame relay map table, joined through the
    ''' device and interface tables and also filtered by subint_num. Returns True only when the
    ''' value read is "framerelay"; under any other prompt no query runs and the result is False.
    ''' </summary>
    Private Function checkfor_encapframe() As Boolean
        Dim cmd As OleDbCommand
        Dim ds As OleDbDataReader
        Dim fflag As Boolean = False

        If prompt = "(config-if)#" Then
            cmd = New OleDbCommand("SELECT int_det.encap_short FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", con)
            cmd.Parameters.AddWithValue("?", deviceused & "")
            cmd.Parameters.AddWithValue("?", interface_type & "")
            ds = cmd.ExecuteReader()

            If ds.HasRows = True Then
                ds.Read()
                If ds(0) = "framerelay" Then
                    fflag = True

                End If
            End If
            ds.Close()

        ElseIf prompt = "(config-subif)#" Then
            ' Brackets let the table names held in frdevtble, friptble and frmaptble contain
            ' spaces or reserved words; the three ? values bind in order to dev_name, int_name and
            ' subint_num.
            cmd = New OleDbCommand("SELECT [" & frmaptble & "].[encap_short] FROM (" & frdevtble & " INNER JOIN " & friptble & " ON [" & frdevtble & "].[dev_no]=[" & friptble & "].[ref]) INNER JOIN " & frmaptble & " ON [" & friptble & "].[int_index]=[" & frmaptble & "].[ref] where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? and " & frmaptble & ".subint_num = ?", con)
            cmd.Parameters.AddWithValue("?", deviceused & "")
            cmd.Parameters.AddWithValue("?", interface_type & "")
            cmd.Parameters.AddWithValue("?", subint_num & "")
            ds = cmd.ExecuteReader()

            If ds.HasRows = True Then
                ds.Read()
                If ds(0) = "framerelay" Then
                    fflag = True

                End If
            End If
            ds.Close()
        End If

        Return fflag
    End Function
    ''' <summary>
    ''' Mirrors the prompt switch of checkfor_encapframe, but reads frame_type and returns True when
    ''' it is anything other than "Not Set" (case-insensitive).
    ''' </summary>
    Private Function checkfor_frametypeexist() As Boolean
        Dim cmd As OleDbCommand
        Dim ds As OleDbDataReader
        Dim fflag As Boolean = False

        If prompt = "(config-if)#" Then
            cmd = New OleDbCommand("SELECT int_det.frame_type FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", con)
            cmd.Parameters.AddWithValue("?", deviceused & "")
            cmd.Parameters.AddWithValue("?", interface_type & "")
            ds = cmd.ExecuteReader()

            If ds.HasRows = True Then
                ds.Read()
                If StrComp(ds(0), "Not Set", vbTextCompare) Then
                    fflag = True

                End If
            End If
            ds.Close()
        ElseIf prompt = "(config-subif)#" Then
            cmd = New OleDbCommand("SELECT [" & frmaptble & "].[frame_type] FROM (" & frdevtble & " INNER JOIN " & friptble & " ON [" & frdevtble & "].[dev_no]=[" & friptble & "].[ref]) INNER JOIN " & frmaptble & " ON [" & friptble & "].[int_index]=[" & frmaptble & "].[ref] where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? and " & frmaptble & ".subint_num = ?", con)
            cmd.Parameters.AddWithValue("?", deviceused & "")
            cmd.Parameters.AddWithValue("?", interface_type & "")
            cmd.Parameters.AddWithValue("?", subint_num & "")
            ds = cmd.ExecuteReader()

            If ds.HasRows = True Then
                ds.Read()
                If StrComp(ds(0), "Not Set", vbTextCompare) Then
                    fflag = True

                End If
            End If
            ds.Close()

        End If
        Return fflag
    End Function
    ''' <summary>
    ''' Returns True as soon as the frame relay map has at least one row for this device and
    ''' interface. No subinterface filter is applied, and the dest_ipadd values themselves are not
    ''' inspected.
    ''' </summary>
    Private Function checkfor_framemapexist() As Boolean
        Dim fflag As Boolean = False
        Dim cmd As OleDbCommand
        Dim ds As OleDbDataReader

        cmd = New OleDbCommand("SELECT " & frmaptble & ".dest_ipadd FROM (" & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref) INNER JOIN " & frmaptble & " ON " & friptble & ".int_index = " & frmaptble & ".ref where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", con)
        cmd.Parameters.AddWithValue("?", deviceused & "")
        cmd.Parameters.AddWithValue("?", interface_type & "")
        ds = cmd.ExecuteReader()

        If ds.HasRows = True Then
            fflag = True

        End If
        ds.Close()

        Return fflag


    End Function

    ''' <summary>
    ''' Recomputes the frame relay layer-2 flag for the current interface and stores it through
    ''' update_ripospfandeigrp_tableforl2frame. All three checks must pass for l2_frame to be 1. For
    ''' example, at "(config-if)#" with encap "framerelay", a frame_type set and one map row, the
    ''' flag is 1, while a missing map row makes it 0. Under any prompt other than the two handled,
    ''' every check stays False and 0 is written.
    ''' </summary>
    Public Sub L2frame_check()
        Dim dev_id As Integer
        Dim sint As String
        Dim l2frame As Integer = 0
        Dim encap_found As Boolean = False
        Dim frametype_found As Boolean = False
        Dim framemap_found As Boolean = False

        dev_id = functo_retdevidfrom_routdevtable()
        If prompt = "(config-if)#" Then
            sint = interface_type
            encap_found = checkfor_encapframe()
            frametype_found = checkfor_frametypeexist()
            framemap_found = checkfor_framemapexist()

        ElseIf prompt = "(config-subif)#" Then
            sint = interface_type & "." & subint_num
            encap_found = checkfor_encapframe()

            frametype_found = checkfor_frametypeexist()

            ' Under a subinterface the map check is not run and counts as satisfied, so only
            ' encapsulation and frame type decide the flag.
            framemap_found = True
        End If
        If (encap_found = True) And (frametype_found = True) And (framemap_found = True) Then
            l2frame = 1
            update_ripospfandeigrp_tableforl2frame(l2frame, dev_id)
        Else
            l2frame = 0
            update_ripospfandeigrp_tableforl2frame(l2frame, dev_id)

        End If
    End Sub
    ''' <summary>
    ''' Performs the same three-table write as the ISDN version, targeting l2_frame. Rows are
    ''' matched by interface_type alone, so under a subinterface prompt the flag is written to the
    ''' parent interface's rows.
    ''' </summary>
    Private Sub update_ripospfandeigrp_tableforl2frame(ByVal l2frame As Integer, ByVal dev_num As Integer)
        Dim cmd As New OleDbCommand("UPDATE " & riptbl & " SET  l2_frame  = " & l2frame & " where int_name = ? and ref = " & dev_num, con)
        cmd.Parameters.AddWithValue("?", interface_type & "")
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("UPDATE " & osiptbl & " SET  l2_frame  = " & l2frame & " where int_name = ? and ref = " & dev_num, con)
        cmd.Parameters.AddWithValue("?", interface_type & "")
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("UPDATE " & eiiptbl & " SET  l2_frame  = " & l2frame & " where int_name = ? and ref = " & dev_num, con)
        cmd.Parameters.AddWithValue("?", interface_type & "")
        cmd.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Entry point for completing typed input. When the input has at least two words, starts with
    ''' "do" and the prompt is neither "#" nor "&gt;", the "do" is dropped and the rest is looked up
    ''' as if typed at the "#" prompt. For example, "do show run" at "(config)#" becomes "show run"
    ''' with doprompt "#". The resulting string goes to the first-level lookup if it contains no
    ''' space, otherwise to the multi-word lookup.
    ''' </summary>
    Public Sub commandcomplete(ByVal qrec As String)
        Dim ndx As Integer
        Dim dndx As Integer

        Dim mulselect As String = ""

        Dim doprompt As String


        Dim tempsplit() As String

        Dim eoc As String
        Dim eocndx As Integer

        tempsplit = Split(qrec)

        doprompt = prompt

        ' UBound > 0 means at least two space-separated parts, so a bare "do" is looked up as an
        ' ordinary command at the current prompt.
        If UBound(tempsplit) > 0 Then
            If tempsplit(0) = "do" And prompt <> "#" And prompt <> ">" Then
                doprompt = "#"
                For dndx = 1 To UBound(tempsplit)
                    mulselect = mulselect & tempsplit(dndx) & " "
                Next
                mulselect = Trim(mulselect)
                mulselect = Trim_spaces(mulselect)

                qrec = mulselect
            End If
        End If

        eoc = "end_cmd"


        ' InStr returns 0 when there is no space, which marks single-word input.
        eocndx = InStr(qrec, " ")
        If eocndx = 0 Then
            check_commandinfirstlevel(qrec, doprompt)
            Exit Sub

        Else
            check_commandin_nextlevels(qrec, doprompt)
            Exit Sub
        End If


    End Sub
    ''' <summary>
    ''' Resolves a single word by prefix match: a trailing % lets LIKE find every command at
    ''' doprompt, for device index dev_used_ind, that starts with the word. Results go into
    ''' cmd_left: "Command not found" when nothing matches, the fourth column of the row when
    ''' exactly one matches, and "Ambigiuos Command" when several match.
    ''' </summary>
    Private Sub check_commandinfirstlevel(ByVal qrec As String, ByVal doprompt As String)

        Dim typed_starting_command As String


        qrec = Replace(qrec, "'", "''")
        qrec = Replace(qrec, "[", "''")
        typed_starting_command = qrec
        qrec = qrec & "%"

        Dim rec_found As Integer = 0
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? And ref = " & dev_used_ind & " ", con)
        cmd.Parameters.AddWithValue("?", qrec)
        cmd.Parameters.AddWithValue("?", doprompt & "")
        Dim ds As OleDbDataReader
        ds = cmd.ExecuteReader()

        ' Rows are only counted here; the unique-match branch runs the same query again to read
        ' the row.
        While ds.Read()
            rec_found = rec_found + 1
        End While
        ds.Close()

        If rec_found = 0 Then
            cmd_left = "Command not found"
        ElseIf rec_found >= 2 Then

            ' These three words are accepted as complete even when longer commands share the
            ' prefix (for example, "dial%" also matches any command beginning with "dialer"), so
            ' the word itself is returned instead of an ambiguity message.
            If typed_starting_command = "ip" Or typed_starting_command = "dial" Or typed_starting_command = "dialer" Then
                cmd_left = typed_starting_command
                Exit Sub
            Else
                cmd_left = "Ambigiuos Command"
                Exit Sub
            End If


        ElseIf rec_found = 1 Then

            cmd = New OleDbCommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? And ref = " & dev_used_ind & " ", con)
            cmd.Parameters.AddWithValue("?", qrec)
            cmd.Parameters.AddWithValue("?", doprompt & "")

            ds = cmd.ExecuteReader()
            ds.Read()
            cmd_left = ds(3)
            ds.Close()
            Exit Sub

        End If
        ' Reached only when nothing matched, because the other branches exit first.
        rval = 0

        Exit Sub
    End Sub
    ''' <summary>
    ''' Resolves multi-word input. It clears tblind(0..9) and every scmds slot, splits the escaped
    ''' text into the shared cmdtypedsplit array, then prefix-matches the first word as
    ''' check_commandinfirstlevel does. A resolved first word stores its fourth column in scmds(0)
    ''' and its first column in tblind(0). The second word is then passed to
    ''' check_commandin_secondlevel along with that index and the count of words beyond the second.
    ''' </summary>
    Private Sub check_commandin_nextlevels(ByVal qrec As String, ByVal doprompt As String)
        Dim typed_starting_command As String

        Dim mcndx As Integer

        Dim added_pc As String = "<%"
        Dim matriccol As Integer
        Dim typed_commands_count As Integer
        Dim cmd As OleDbCommand
        Dim ds As OleDbDataReader
        Dim ds1 As OleDbDataReader

        Dim eoc As String

        eoc = "end_cmd"

        For mcndx = 0 To 9
            tblind(mcndx) = 0
        Next

        For matriccol = 0 To UBound(scmds)
            scmds(matriccol) = ""
        Next

        qrec = Replace(qrec, "'", "''")
        qrec = Replace(qrec, "[", "''")
        cmdtypedsplit = Split(qrec)

        If UBound(cmdtypedsplit) > 0 Then
            ' For "show ip route" UBound is 2, giving 1; with exactly two words the count is 0,
            ' the same as its default when this branch is skipped.
            typed_commands_count = UBound(cmdtypedsplit) - 1
        End If

        typed_starting_command = cmdtypedsplit(0)


        cmdtypedsplit(0) = cmdtypedsplit(0) & "%"

        cmd = New OleDbCommand("select * from tblsublabcmds where command like ? and commandprompt=? and ref=" & dev_used_ind, con)
        cmd.Parameters.AddWithValue("?", cmdtypedsplit(0))
        cmd.Parameters.AddWithValue("?", doprompt & "")
        ds = cmd.ExecuteReader()
        ' mcndx is reused from the clearing loop as the match counter.
        mcndx = 0

        While ds.Read()
            mcndx = mcndx + 1
        End While
        ds.Close()

        ' When nothing matches, cmd_left is left empty rather than set to "Command not found".
        If mcndx = 0 Then

            cmd_left = ""
            Exit Sub

        ElseIf mcndx >= 2 Then
            ' For ip, dial and dialer the exact command row is fetched with = instead of LIKE, so
            ' the several prefix matches do not block the lookup.
            If typed_starting_command = "ip" Or typed_starting_command = "dial" Or typed_starting_command = "dialer" Then
                cmd = New OleDbCommand("SELECT * From tblsublabcmds WHERE command = ? and commandprompt = ? And ref = " & dev_used_ind & " ", con)
                cmd.Parameters.AddWithValue("?", typed_starting_command & "")
                cmd.Parameters.AddWithValue("?", doprompt & "")
                ds1 = cmd.ExecuteReader()
                ds1.Read()
                scmds(0) = ds1(3)
                tblind(0) = ds1(0)
                ds1.Close()
                If typed_commands_count >= 0 Then
                    check_commandin_secondlevel(cmdtypedsplit(1), tblind(0), typed_commands_count)
                End If
            Else
                cmd_left = "Ambigiuos Command"
            End If
            Exit Sub

        ElseIf mcndx = 1 Then

            cmd = New OleDbCommand("select * from tblsublabcmds where command like ? and commandprompt=? and ref=" & dev_used_ind, con)
            cmd.Parameters.AddWithValue("?", cmdtypedsplit(0))
            cmd.Parameters.AddWithValue("?", doprompt & "")


            ds = cmd.ExecuteReader()
            ds.Read()
            scmds(0) = ds(3)
            tblind(0) = ds(0)
            ' Column 13 marks whether the matched command takes further words; unless it is True,
            ' the second word is not checked.
            Dim nextlevel As Boolean = (ds(13) = True)
            ds.Close()
            If nextlevel And typed_commands_count >= 0 Then
                check_commandin_secondlevel(cmdtypedsplit(1), tblind(0), typed_commands_count)
            End If
        End If

        ' Only the unique-match path reaches here; the other branches exit earlier.
        rval = 0

    End Sub

End Module
