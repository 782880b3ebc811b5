' Opens the commands database and resolves what the user typed (query_rec) against tables of
' recorded commands for the selected device (dev_used_ind) at the current prompt.
' procto_accdatabase must run first, because every lookup reuses the shared connection con.
' commandcheck1 is the entry point: single words are matched here as a prefix, and multi-word
' entries go to multicmdlevelcheck2, which also handles a leading "do". A matched row can change
' prompt, response and rcommand, and can hand its parameter values to add_int_details or
' ConfigureDevice. The lookup outcome is reported through the module flags cmdfnd, ambcmd,
' incompcmd and cmdstatus.
Imports System.IO
Imports System.Data.OleDb
Imports System.Threading.Thread
Imports System.Management
Imports System.Runtime.InteropServices


Partial Module modcon
    Public lab_name, net_des As String
    Public osdevtble, osiptbl As String
    Public eidevtble, eiiptbl As String
    Public bgpdevtbl, bgpiptbl, tbl_nat_dev, tbl_nat_inout As String
    Public frdevtble, friptble As String
    Public frmaptble As String
    ''' <summary>
    ''' Returns the folder of the running executable; procto_accdatabase expects commandsbackup.mdb
    ''' there.
    ''' </summary>
    Public Function App_path()
        Return My.Application.Info.DirectoryPath

    End Function
    ''' <summary>
    ''' Returns a fixed subfolder name under the machine-wide common application data folder;
    ''' nothing here creates that folder.
    ''' </summary>
    Public Function app_path1()
        Return System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\netsimwdesforccent"

    End Function


    Public ndgmpath As String
    Public expfilepath As String
    Public device As String
    ''' <summary>
    ''' The current CLI prompt string; it is used in every lookup's commandprompt filter and is
    ''' replaced by column 4 of an accepted row.
    ''' </summary>
    Public prompt As String
    Public prompt1 As String

    ''to get the path of access database of netsimwdes software


    Public dev_used_ind As Integer

    Public device_cat As String
    Public startpmt As Boolean
    Public Sub procto_accdatabase()
        Try
            ' Opens commandsbackup.mdb from the application folder through Jet 4.0. Every lookup
            ' in this module uses con, so this must run first; an error while opening is passed
            ' on to the caller.
            con = New OleDbConnection("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\commandsbackup.mdb;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_DB_PASSWORD")
            con.Open()
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' The user's typed text. The lookup methods change it in place (quotes escaped, "%" appended,
    ''' "do" stripped), so later readers see the edited form.
    ''' </summary>
    Public query_rec As String
    Public query_rec1 As String
    ''' <summary>
    ''' Lookup results: cmdfnd means at least one row matched, ambcmd means two or more matched,
    ''' incompcmd means the matched row needs a follow-on row, and cmdstatus means the row was
    ''' accepted or marked incomplete.
    ''' </summary>
    Public cmdfnd As Boolean
    Public ambcmd As Boolean

    Public incompcmd As Boolean
    Public ifacetype As String
    Public cmdstatus As Boolean
    Public response As String
    Public rcommand As String
    Dim cmdtypedsplit() As String
    Dim cmd As String
    ''' <summary>
    ''' Eleven slots (0 to 10) holding the resolved words of the command; slot 0 gets the full
    ''' command text from column 3 of the matched row.
    ''' </summary>
    Public scmds(10) As String
    Dim rvbles() As String
    Public ping_success As Boolean
    Public conf_Rev As Integer
    Public int_port As String
    Public int_num As String
    Public subint_num As String
    Dim ts2 As Integer
    Dim ts3 As Integer
    Public prot_used As String
    Dim network_num As String
    Dim area_id As Integer
    Dim aut_sysnum As Long
    Public versno As Integer
    Public redist_prot() As String
    Public virt_link_pair() As String
    Public ipaddarr() As String
    Dim stripvaddr As String
    Public loopback_int_num As Integer
    Dim strentaddr As String
    Dim routmapname As String
    Dim cmndvalue1 As String
    Public cmdhis() As String
    Public prevdevused As String
    Public outputdisp As Boolean
    Public pass As String
    Public cmds() As String
    Public telnetpass As Boolean
    Public passdisplay As Boolean
    Public linepass As Boolean
    Public passwdlen As Integer
    Public passchr() As String
    Public linepasscheck As Boolean
    Public pas As Integer
    Public userpasscheck As Boolean
    Public moredisp As Boolean
    Public screens As Integer
    Public showdisp() As String
    Public helpdisp As Boolean
    Public ctrlz As Boolean
    Public dev_select As Boolean
    Public showcmd As Boolean
    Public current_configfile As String
    Public prevdev As String
    Public cmd_left As String
    Public cmd_help As String
    Public cont_help1 As Boolean
    Public cmdlevel As Integer
    Public tel_id As Integer
    Public gblnopenexp As Boolean
    Dim deviceinfoarr() As String
    Dim objread As StreamReader
    Public gblnnetdgmclose As Boolean
    Dim source_dev_int() As String
    Dim start_dev As String
    Dim src_dev As String
    Dim all_paths() As String
    Dim all_paths_ind() As String
    Dim leaset_path_end As Integer
    Dim ip_next As String
    Dim ip_prev As String
    Dim ip_current As String
    Dim path() As String
    Dim currentip_index As Integer
    Dim path_intiindex As Integer
    Dim temp_path() As String
    Dim path_exists As Boolean
    Dim ping_same As Boolean
    Dim src_prot As String
    Dim nexthop_ip As String
    Dim nexthop_mask As String
    Dim next_hop_devid As Integer
    Dim source_ip As String
    Dim pvt_net_dev As String
    Dim des_ip1 As String
    Public out_glob_des As Boolean
    Public dest_nat As Boolean
    Public src_nat As Boolean
    Dim in_check1 As Boolean
    Dim incheckforname As Boolean
    Dim out_check As Boolean
    Dim out_check1 As Boolean
    Dim outcheckforname As Boolean
    Dim int_area_num As Integer
    Dim int_area_type As String
    Dim con_to_backbone As Boolean
    Dim nxt_int_area_type As String
    Dim nxt_con_to_backbone As Boolean
    Dim def_dev As String
    Dim defgateip_add As String
    Dim sta_dev As String
    Dim stnxthopip As String
    Dim current_dev As String
    Dim def_called_from As String
    Dim current_dev_int() As String
    Public from_exlabs As Boolean
    Dim stripaddarr() As String
    Public gintlabind As Integer
    Public gblnlabsuccess As Boolean
    Public gintlabcomplete As Integer
    Public int_cryptopolicyno As Integer
    Public str_crypto_mapname As String
    Public intvlan_num As Integer
    Public strparentnode As String = ""

    ''' <summary>
    ''' Row indexes of matched commands; multicmdlevelcheck2 clears slots 0 to 9, and the
    ''' first-level lookup stores its incomplete command's index in slot 0.
    ''' </summary>
    Dim tblind(10) As Integer
    Public Sub commandcheck1()
        Dim recfind As Integer
        Dim comand As OleDbCommand
        Dim reader As OleDbDataReader
        Dim intcount As Integer
        Dim prmptused As String
        recfind = 0
        intcount = 0
        prmptused = ""
        cmdfnd = False
        ambcmd = False
        cmdstatus = False
        incompcmd = False

        ' A space means a multi-word entry, which goes to multicmdlevelcheck2; a single word is
        ' matched here.
        recfind = InStr(query_rec, " ")
        If recfind = 0 Then

            ' Single quotes are doubled and "[" is replaced so the text fits inside the LIKE
            ' literal. The trailing "%" makes a prefix match, so "conf" matches each row whose
            ' command starts with "conf" for this prompt and device ref.
            query_rec = Replace(query_rec, "'", "''")
            query_rec = Replace(query_rec, "[", "''")
            query_rec = query_rec & "%"
            intcount = 0
            comand = New OleDbCommand("SELECT * From tblsublabcmds WHERE command like '" & query_rec & "' and commandprompt = '" & prompt & "' And ref = " & dev_used_ind, con)
            reader = comand.ExecuteReader
            If reader.HasRows Then
                ' Rows are only counted here: one match is unique, and two or more make the entry
                ' ambiguous and leave it unexecuted.
                Do While reader.Read = True
                    intcount = intcount + 1
                Loop
                If intcount = 0 Then

                    cmdfnd = False
                    Exit Sub
                ElseIf intcount >= 2 Then
                    cmdfnd = True
                    ambcmd = True
                Else

                    cmdfnd = True
                End If

            Else
                cmdfnd = False
                reader.Close()
                Exit Sub
            End If

            reader.Close()


            ' The counting loop has used up this reader, so condforwhencommandfndtrue runs the
            ' same query again to read the single row.
            If cmdfnd = True And ambcmd = False Then
                condforwhencommandfndtrue()

            End If
        Else
            multicmdlevelcheck2()
        End If
    End Sub

    ''' <summary>
    ''' Runs the unique match found by commandcheck1, reusing the already escaped, "%"-suffixed
    ''' query_rec.
    ''' </summary>
    Private Sub condforwhencommandfndtrue()
        ' This local Integer hides the module-level tblind array within this method.
        Dim tblind As Integer
        tblind = 0

        Dim comand As OleDbCommand
        Dim recedited As String
        recedited = ""
        Dim reader As OleDbDataReader

        Dim paramcount, paramcol, p As Integer
        Dim lastcmd As String
        lastcmd = "end_cmd"
        Dim paramnofroml2 As Integer
        paramnofroml2 = 0
        paramcol = 0
        p = 0

        comand = New OleDbCommand("SELECT * From tblsublabcmds WHERE command like '" & query_rec & "' and commandprompt = '" & prompt & "' And ref = " & dev_used_ind, con)
        reader = comand.ExecuteReader
        If reader.HasRows Then

            reader.Read()
            scmds(0) = reader(3)
            ' Column 13 marks a command that needs a follow-on row; the reader is closed before
            ' checkcondfor_incompcommand opens its own query on the same connection.
            If reader(13) = True Then
                incompcmd = True
                tblind = reader(0)
                cmdstatus = True

                reader.Close()
                checkcondfor_incompcommand(lastcmd, tblind)
                Exit Sub
            End If
            ' Column 5 marks an accepted command: column 4 becomes the new prompt, column 14 the
            ' response, and column 3 the command text.
            If reader(5) = True Then
                cmdstatus = True
                prompt = reader(4)
                response = reader(14)
                rcommand = reader(3)
                ' Leaving interface or line configuration mode resets ifacetype to "nill".
                If prompt <> "(config-if)#" And prompt <> "(config-line)#" Then

                    ifacetype = "nill"
                End If

                If reader(6) Then
                    recedited = reader(3)

                    ' Column 9 gives the parameter count. Values come from columns 10 to 12, and a
                    ' fourth slot is filled from column 7 before the loop stops. For example, a
                    ' count of 4 gives columns 10, 11, 12 and then 7. A count of 0 gives an empty
                    ' array.
                    paramnofroml2 = reader(9)
                    Dim retvaluesforcmd(paramnofroml2 - 1) As String
                    paramcol = 10
                    p = 0
                    For i As Integer = 0 To paramnofroml2 - 1
                        If paramcol > 12 Then
                            retvaluesforcmd(p) = (reader(7))
                            Exit For
                        End If
                        retvaluesforcmd(p) = (reader(paramcol))
                        p = p + 1
                        paramcol = paramcol + 1
                    Next

                    ' In interface or subinterface mode, parameters go to add_int_details unless
                    ' dev_used_ind is 2; every other case goes to ConfigureDevice.
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                        add_int_details(retvaluesforcmd, recedited)
                    Else
                        ConfigureDevice(retvaluesforcmd, recedited)
                    End If


                End If

            End If


        End If
        reader.Close()

    End Sub
    ''checks whether the set of commns has the particualor command incmpatable
    Private Sub checkcondfor_incompcommand(ByVal last_cmd As String, ByVal cmdind As Integer)
        ' Finds the follow-on row for an incomplete command, runs its parameters the same way, and
        ' clears incompcmd when such a row exists.
        Dim comand As OleDbCommand
        Dim recedited As String
        Dim reader As OleDbDataReader
        Dim paramcol, p As Integer


        ' Selects tblsublabcmds1 rows whose command matches last_cmd ("end_cmd" from both callers)
        ' and whose ref is the tbl_index of the incomplete command for this device.
        comand = New OleDbCommand("SELECT * From tblsublabcmds1 WHERE tblsublabcmds1.command like '" & last_cmd & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & cmdind & "' and tblsublabcmds.ref = " & dev_used_ind & ") ", con)
        reader = comand.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            incompcmd = False
            Dim paramnofroml2 As Integer
            ' Column 2 enables parameters: column 3 gives the count, values come from columns 4 to
            ' 6, and a fourth value comes from column 11. The command text is the scmds(0) stored
            ' by the caller.
            If reader(2) = True Then
                paramnofroml2 = reader(3)
                Dim retvaluesforcmd(paramnofroml2 - 1) As String
                paramcol = 4
                p = 0
                For i As Integer = 0 To paramnofroml2 - 1
                    If paramcol > 6 Then
                        retvaluesforcmd(p) = reader(11)
                        Exit For
                    End If
                    retvaluesforcmd(p) = reader(paramcol)
                    p = p + 1
                    paramcol = paramcol + 1
                Next
                recedited = scmds(0)

                recedited = scmds(0)


                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(retvaluesforcmd, recedited)
                Else
                    ConfigureDevice(retvaluesforcmd, recedited)
                End If

            End If

            ' This ifacetype reset runs whenever a follow-on row exists, even if it carries no
            ' parameters.
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" Then

                ifacetype = "nill"
            End If


        End If
        reader.Close()

    End Sub
    ''' <summary>
    ''' Strips the leading "do" and returns the rest of the command. The second word is looked up as
    ''' a prefix in prevmodecmds for this device.
    ''' </summary>
    Private Function condtocheck_docommand(ByVal qrec As String) As String
        Dim comand As OleDbCommand
        Dim reader As OleDbDataReader
        Dim tcount As Integer
        Dim t As Integer
        Dim qtsplit() As String
        Dim paramst As String
        Dim initialparam As String

        initialparam = ""
        paramst = ""
        qtsplit = Split(qrec, " ")
        If UBound(qtsplit) >= 1 Then
            initialparam = qtsplit(1) & "%"

        End If
        comand = New OleDbCommand("select * from prevmodecmds where command like '" & initialparam & "' and devindex =" & dev_used_ind, con)
        reader = comand.ExecuteReader
        Do While reader.Read = True
            tcount = tcount + 1
        Loop
        reader.Close()
        ' With exactly one match, or no match and more than one word, all words after "do" are
        ' rejoined; for "do show run" this gives "show run". With two or more matches, paramst
        ' stays empty and only the second word ("show") is returned.
        If tcount = 1 Then
            For t = 1 To UBound(qtsplit)
                paramst = paramst & qtsplit(t) & " "
            Next
        ElseIf tcount = 0 AndAlso UBound(qtsplit) > 0 Then

            For t = 1 To UBound(qtsplit)
                paramst = paramst & qtsplit(t) & " "
            Next
        End If
        paramst = Trim(paramst)
        paramst = Trim_spaces(paramst)
        If paramst = "" Then
            paramst = qtsplit(1)
        End If
        Return paramst

    End Function


    ''' <summary>
    ''' Resolves a one-word command against rows for the "#" prompt, whatever the current prompt is.
    ''' It resets the lookup flags itself, because it is reached from multicmdlevelcheck2 rather
    ''' than commandcheck1.
    ''' </summary>
    Private Sub condtocheck_docommandinfirstlevel()
        Dim comand As OleDbCommand
        Dim reader As OleDbDataReader
        Dim reader1 As OleDbDataReader
        rval = 0
        cmdfnd = False
        ambcmd = False
        cmdstatus = False
        incompcmd = False
        Dim recedited As String
        Dim paramcount, paramcol, p As Integer
        Dim lastcmd As String
        lastcmd = "end_cmd"
        Dim paramnofroml2 As Integer
        paramnofroml2 = 0
        Dim cmdprompt As String
        paramcol = 0
        p = 0

        recedited = ""

        Dim intpos As Integer
        intpos = InStr(query_rec, " ")


        ' query_rec has already been escaped by multicmdlevelcheck2; only the prefix wildcard is
        ' added here.
        query_rec = query_rec & "%"
        cmdprompt = "#"

        Dim reccount As Integer
        reccount = 0
        comand = New OleDbCommand("SELECT * From tblsublabcmds WHERE command like '" & query_rec & "' and commandprompt = '" & cmdprompt & "' And ref = " & dev_used_ind & " ", con)
        reader = comand.ExecuteReader
        Do While reader.Read = True
            reccount = reccount + 1
        Loop
        reader.Close()
        If reccount = 0 Then


            cmdfnd = False
            Exit Sub
        ElseIf reccount >= 2 Then
            cmdfnd = True
            ambcmd = True
        Else
            ' After counting, the same query runs again to read the single match, and a third time
            ' below to act on it.
            comand = New OleDbCommand("SELECT * From tblsublabcmds WHERE command like '" & query_rec & "' and commandprompt = '" & cmdprompt & "' And ref = " & dev_used_ind & " ", con)
            reader = comand.ExecuteReader
            reader.Read()

            cmdfnd = True
            scmds(0) = (reader(3))
            reader.Close()
        End If

        If cmdfnd = True And ambcmd = False Then
            comand = New OleDbCommand("SELECT * From tblsublabcmds WHERE command like '" & query_rec & "' and commandprompt = '" & cmdprompt & "' And ref = " & dev_used_ind & " ", con)
            reader = comand.ExecuteReader
            reader.Read()
            ' The incomplete-command path repeats checkcondfor_incompcommand inline, storing the
            ' row index in tblind(0) instead of passing it.
            If reader(13) Then
                incompcmd = True
                tblind(0) = reader(0)
                reader.Close()
                Dim comand1 As OleDbCommand
                comand1 = New OleDbCommand("SELECT * From tblsublabcmds1 WHERE tblsublabcmds1.command like '" & lastcmd & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & ") ", con)
                reader1 = comand1.ExecuteReader
                If reader1.HasRows Then
                    reader1.Read()
                    incompcmd = False
                    If reader1(2) = True Then
                        paramnofroml2 = reader1(3)
                        Dim retvaluesforcmd(paramnofroml2 - 1) As String
                        paramcol = 4
                        p = 0
                        For i As Integer = 0 To paramnofroml2 - 1
                            If paramcol > 6 Then
                                retvaluesforcmd(p) = reader1(11)
                                Exit For
                            End If
                            retvaluesforcmd(p) = reader1(paramcol)
                            p = p + 1
                            paramcol = paramcol + 1
                        Next
                        recedited = scmds(0)
                        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                            add_int_details(retvaluesforcmd, recedited)
                        Else
                            ConfigureDevice(retvaluesforcmd, recedited)
                        End If

                    End If

                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" Then

                        ifacetype = "nill"
                    End If

                End If
                reader1.Close()
                Exit Sub
            End If
            If reader(5) Then
                cmdstatus = True
                prompt = reader(4)
                response = reader(14)
                rcommand = reader(3)
                If prompt <> "(config-if)#" And prompt <> "(config-line)#" Then

                    ifacetype = "nill"
                End If

                If reader(6) Then
                    recedited = reader(3)
                    ' Same parameter scheme as condforwhencommandfndtrue, except that a fourth
                    ' value comes from column 17 instead of column 7.
                    paramnofroml2 = reader(9)
                    Dim retvaluesforcmd(paramnofroml2 - 1) As String
                    paramcol = 10
                    p = 0
                    For i As Integer = 0 To paramnofroml2 - 1
                        If paramcol > 12 Then
                            retvaluesforcmd(p) = (reader(17))
                            Exit For
                        End If
                        retvaluesforcmd(p) = (reader(paramcol))
                        p = p + 1
                        paramcol = paramcol + 1
                    Next
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                        add_int_details(retvaluesforcmd, recedited)
                    Else
                        ConfigureDevice(retvaluesforcmd, recedited)
                    End If

                End If
            End If
            reader.Close()


        End If
    End Sub

    Friend Sub multicmdlevelcheck2()
        'To split and check the retrieved command is individually and get the value of combined command

        Dim intpos, splitlen As Integer
        Dim cmdtobechecked, retrivedcmd As String
        Dim recd_cmd, respprompt As String
        respprompt = ""
        recd_cmd = ""
        cmdtobechecked = ""
        Dim newprompt As String
        newprompt = ""
        Dim retvaluesforcmd As String
        Dim i As Integer

        i = 0
        retvaluesforcmd = ""
        rval = 0
        ' Clears every slot of scmds so that words from an earlier command cannot leak into the
        ' rebuilt command below.
        For i = 0 To UBound(scmds)
            scmds(i) = ""
        Next
        For i = 0 To 9
            tblind(i) = 0
        Next

        ambcmd = False

        ' Escaping happens before splitting, so each word passed on is already fit for the SQL
        ' literals.
        query_rec = Replace(query_rec, "'", "''")
        query_rec = Replace(query_rec, "[", "''")
        newprompt = prompt

        cmdtypedsplit = Split(query_rec, " ")
        cmdtobechecked = cmdtypedsplit(0)
        ' "do" is only handled outside the "#" and ">" prompts. The prompt is saved in newprompt
        ' so it can be restored after the command runs.
        If cmdtypedsplit(0) = "do" And prompt <> "#" And prompt <> ">" Then

            recd_cmd = cmdtypedsplit(0)
            query_rec = condtocheck_docommand(query_rec)

            ' Entering configure or vlan database mode through "do" is refused. cmdfnd and
            ' cmdstatus are still set so the refusal text is shown as the response.
            If (query_rec = "configure terminal" Or InStr(query_rec, "configure t") > 0) Then

                response = "This particular command is disabled at this level"
                cmdfnd = True
                cmdstatus = True
                Exit Sub
            End If
            If (query_rec = "vlan database" Or InStr(query_rec, "vlan d") > 0) Then

                response = "This particular command is disabled at this level"
                cmdfnd = True
                cmdstatus = True
                Exit Sub
            End If
            ' Marks the lookup as coming from "do", so the first word is checked against
            ' "#"-prompt commands.
            respprompt = "#"

        End If
        query_rec = functoret_interfacecombination(query_rec)
        cmdtypedsplit = Split(query_rec, " ")
        splitlen = UBound(cmdtypedsplit)
        ' If only one word is left after combination (for example "do show" reduced to "show"),
        ' the first-level lookup handles it.
        If splitlen = 0 Then
            condtocheck_docommandinfirstlevel()
        Else
            cmdtobechecked = cmdtypedsplit(0)
            checkthecommand_infirstlevel(cmdtobechecked, respprompt, recd_cmd)
            If cmdfnd = True And incompcmd = False And ambcmd = False Then
                'now check whether the value part of the retrieved command isspecified in terms of interface shortcut
                'each element of the retrieved command is accessed and addded to the string retrivedcmd
                retrivedcmd = ""
                ' Rebuilds the full command from all eleven slots joined by spaces; empty slots
                ' still add a space each.
                retrivedcmd = scmds(0)
                For i = 1 To UBound(scmds)
                    retrivedcmd = retrivedcmd & " " & scmds(i)
                Next


                ' The value passed on is taken from interface_type: without "/" its last character
                ' is dropped, and with "/" the part after the first "/" is used, minus its last
                ' character (for example "0/12x" gives "12"). An empty interface_type passes "".
                intpos = InStr(interface_type, "/")
                If (intpos = 0 And interface_type <> "") Then

                    retvaluesforcmd = Left(interface_type, Len(interface_type) - 1)
                Else
                    If (interface_type <> "") Then
                        Dim intsplit2() As String
                        intsplit2 = Split(interface_type, "/")

                        retvaluesforcmd = Left(intsplit2(1), Len(intsplit2(1)) - 1)

                    End If
                End If

                procto_checkthecomandtyped(retvaluesforcmd, retrivedcmd)


            End If
            ' Restores the prompt saved before a "do" command, so running it does not change the
            ' mode.
            If recd_cmd = "do" Then
                prompt = newprompt
            End If
        End If

    End Sub
    ''' <summary>
    ''' Appends the resolved command line, prefixed by deviceused and the prompt, to the console
    ''' text in strconsoleres1.
    ''' </summary>
    Friend Sub proctostore_usertyped_command()
        Dim finalcmdtst As String
        finalcmdtst = ""
        Dim respplit() As String
        respplit = Split(query_rec, " ")
        Dim k As Integer
        ' Empty slots are filled from the word typed at the same position, but only when more than
        ' one word was typed. For example, scmds(0) = "show" with the input "sh ip" gives "show
        ' ip". This writes into scmds.
        For k = 0 To UBound(scmds)
            If scmds(k) = "" Then
                If UBound(respplit) > 0 And k <= UBound(respplit) Then
                    If respplit(k) <> "" Then
                        scmds(k) = respplit(k)
                    End If

                End If
            End If
            ' Each slot adds a leading space, including empty ones; Trim removes only the outer
            ' spaces, so inner gaps stay.
            finalcmdtst = finalcmdtst & " " & scmds(k)

        Next
        If finalcmdtst <> "" Then
            finalcmdtst = Trim(finalcmdtst)
            finalcmdtst = deviceused & prompt & finalcmdtst
            finalcmdtst = Trim(finalcmdtst)
            strconsoleres1 = strconsoleres1 & vbNewLine & finalcmdtst

        End If


    End Sub
    Public ifacetype_range(15) As String
    Public int_prot_range(15) As String
    Dim routvalues(25) As String
    ''' <summary>
    ''' Reset to 0 at the start of multicmdlevelcheck2 and of the first-level lookup.
    ''' </summary>
    Dim rval As Integer = 0
    Public mnulabmanual As Boolean = False
    Public frm_load_labs As Boolean = False
End Module
