' Lets the form edit access-list rules: in edit mode the previous rule text in query_rec1 is split
' into space-separated tokens and the matching row is deleted from Ext_Aclist for extended rules
' or access_list for standard rules, scoped to the device number looked up by the name in
' deviceused. condfor_stdaclnumber validates the standard-rule inputs, calls proctoedit_stdacl
' when strtexttype is "e", then builds an access-list command and passes it on through query_rec,
' multicmdlevelcheck2 and strcmddeldet. The two operator functions turn the port comparison
' symbols into keywords. The remaining handlers keep the destination combo box selection-only,
' show or hide the destination address and mask groups, and restrict the first source octet box.
Partial Public Class frmaddaclruleentry
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Tokens of query_rec1 are read by position: 0 keyword, 1 list number, 2 action, 3 protocol,
    ''' then source, destination and an optional operator and port. The ElseIf chain is tested in
    ''' order, so the first token pattern that matches decides which fields are filled and which
    ''' delete runs. A rule that matches no pattern deletes nothing.
    ''' </summary>
    Private Sub proctoedit_extdacl()
        Dim strsplitd() As String
        Dim acl_num As Integer
        Dim acl_pmt As Boolean
        Dim acl_deny As Boolean
        Dim saddr As String
        Dim daddr As String
        Dim doptr As String = ""
        Dim srcport As String
        Dim prot_type As String
        Dim swcmask As String
        Dim dwcmask As String
        Dim field4 As String
        Dim dportno As Integer
        Dim field6 As String
        Dim dev_num As Integer

        ' The table name comes from rdevtble and the device name is passed as a parameter, with a
        ' Nothing deviceused sent as an empty string. If no row is found, dev_num keeps its
        ' default 0, so every delete below is scoped to ref_device=0.
        Dim fetch_dev_no As New OleDb.OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        fetch_dev_no.Parameters.AddWithValue("@dev_name", If(deviceused, ""))

        Dim dr_fd As OleDb.OleDbDataReader

        dr_fd = fetch_dev_no.ExecuteReader()

        If dr_fd.HasRows = True Then

            dr_fd.Read()

            dev_num = dr_fd.Item(0)

        End If

        dr_fd.Close()

        ' These defaults are the values used in the delete when a rule has no operator or port
        ' token: the marker "UA" for the operator and 0 for the port.
        acl_pmt = False
        acl_deny = False
        srcport = "UA"
        dwcmask = "UA"
        dportno = 0
        acl_num = 0

        ' Splitting on single spaces means two spaces in a row yield an empty token, which shifts
        ' every later index.
        strsplitd = Split(query_rec1, " ")

        saddr = strsplitd(4)
        Dim dotpos As Integer
        ' dotpos > 0 means token 4 holds a dotted address rather than "any" or "host"; later
        ' branches use it to tell these forms apart.
        dotpos = InStr(saddr, ".")

        ' Token 1 is converted to Integer implicitly, so a non-numeric list number throws. The
        ' Boolean flags are concatenated into the SQL text and render as True or False.
        acl_num = strsplitd(1)
        field4 = strsplitd(2)

        ' The action is compared case-insensitively; any word other than permit or deny leaves
        ' both flags False.
        If UCase(field4) = "PERMIT" Then
            acl_pmt = True
        ElseIf UCase(field4) = "DENY" Then
            acl_deny = True
        End If

        prot_type = strsplitd(3)


        If strsplitd(4) = "any" And strsplitd(5) = "any" Then
            saddr = "0.0.0.0"
            swcmask = "255.255.255.255"
            daddr = "0.0.0.0"
            dwcmask = "255.255.255.255"

            ' Only the text columns are parameters; numbers and flags are concatenated. OleDb
            ' binds ? placeholders by position, so the AddWithValue calls must stay in placeholder
            ' order; their names are not used for matching.
            Dim extacc As New OleDb.OleDbCommand("delete from Ext_Aclist where acl_num=" & acl_num & " and acl_pmt=" & acl_pmt & " and acl_deny=" & acl_deny & " and prot_type=? and saddr=? and swcmask=? and daddr=? and dwcmask=? and ref_device=" & dev_num & "", con)
            extacc.Parameters.AddWithValue("@prot_type", prot_type)
            extacc.Parameters.AddWithValue("@saddr", saddr)
            extacc.Parameters.AddWithValue("@swcmask", swcmask)
            extacc.Parameters.AddWithValue("@daddr", daddr)
            extacc.Parameters.AddWithValue("@dwcmask", dwcmask)
            extacc.ExecuteNonQuery()


        ElseIf dotpos > 0 And strsplitd(5) = "any" Then
            saddr = saddr
            swcmask = "0.0.0.0"
            daddr = "0.0.0.0"
            dwcmask = "255.255.255.255"

            ' The form is also switched to match this rule: source type "IP Address" with the
            ' address passed to assign_sourceipaddress, and destination "Any IP Address" with its
            ' address and mask groups hidden.
            cbosourcetype.Text = "IP Address"
            lblsourceipadd.Visible = True
            grpsourceipadd.Visible = True
            assign_sourceipaddress(saddr)

            cbodesttype.Text = "Any IP Address"

            lbldestipadd.Visible = False
            grpdestipadd.Visible = False
            lbldestwildmask.Visible = False
            grpdwmask.Visible = False
            'getting the information for the fields4
            If UBound(strsplitd) > 5 Then
                ' The operator is token 6 when present and not blank; otherwise "UA".
                If Trim(strsplitd(6)) <> "" Then
                    doptr = strsplitd(6)
                Else
                    doptr = "UA"
                End If
            Else
                doptr = "UA"
            End If

            ' The port is token 7 when present and is converted to Integer; a blank token gives 0.
            If UBound(strsplitd) > 6 Then
                If Trim(strsplitd(7)) <> "" Then
                    dportno = strsplitd(7)
                Else
                    dportno = 0
                End If
            End If


            Dim extacc As New OleDb.OleDbCommand("delete from Ext_Aclist where acl_num=" & acl_num & " and acl_pmt=" & acl_pmt & " and acl_deny=" & acl_deny & " and prot_type=? and saddr=? and swcmask=? and daddr=? and dwcmask=? and doptr=? and dportno=" & dportno & " and ref_device=" & dev_num & "", con)
            extacc.Parameters.AddWithValue("@prot_type", prot_type)
            extacc.Parameters.AddWithValue("@saddr", saddr)
            extacc.Parameters.AddWithValue("@swcmask", swcmask)
            extacc.Parameters.AddWithValue("@daddr", daddr)
            extacc.Parameters.AddWithValue("@dwcmask", dwcmask)
            extacc.Parameters.AddWithValue("@doptr", doptr)
            extacc.ExecuteNonQuery()

        ElseIf strsplitd(4) <> "host" And strsplitd(6) = "any" Then

            saddr = strsplitd(4)
            swcmask = strsplitd(5)
            daddr = "0.0.0.0"
            dwcmask = "255.255.255.255"



            ' Operator and port are read only when at least nine tokens exist; with fewer, doptr
            ' is "UA" and dportno keeps its default 0.
            If UBound(strsplitd) > 7 Then
                If Trim(strsplitd(7)) <> "" Then
                    doptr = strsplitd(7)
                Else
                    doptr = "UA"
                End If

                If Trim(strsplitd(8)) <> "" Then
                    dportno = strsplitd(8)
                Else
                    dportno = 0
                End If
            Else
                doptr = "UA"

            End If

            'delete the existing acl if defined
            Dim extacc As New OleDb.OleDbCommand("delete from Ext_Aclist where acl_num=" & acl_num & " and acl_pmt=" & acl_pmt & " and acl_deny=" & acl_deny & " and prot_type=? and saddr=? and swcmask=? and daddr=? and dwcmask=? and doptr=? and dportno=" & dportno & " and ref_device=" & dev_num & "", con)
            extacc.Parameters.AddWithValue("@prot_type", prot_type)
            extacc.Parameters.AddWithValue("@saddr", saddr)
            extacc.Parameters.AddWithValue("@swcmask", swcmask)
            extacc.Parameters.AddWithValue("@daddr", daddr)
            extacc.Parameters.AddWithValue("@dwcmask", dwcmask)
            extacc.Parameters.AddWithValue("@doptr", doptr)
            extacc.ExecuteNonQuery()


        ElseIf strsplitd(4) = "host" And strsplitd(6) <> "any" Then

            saddr = strsplitd(5)
            daddr = strsplitd(6)
            swcmask = "0.0.0.0"
            dwcmask = strsplitd(7)
            If UBound(strsplitd) > 6 Then

                If strsplitd(7) <> "log" Then
                    dwcmask = strsplitd(7)
                End If
            End If


            ' With a host source and a masked destination, the operator is token 8 and the port
            ' token 9.
            If UBound(strsplitd) > 7 Then
                If Trim(strsplitd(8)) <> "" Then
                    doptr = strsplitd(8)
                Else
                    doptr = "UA"
                End If
            Else
                doptr = "UA"
            End If

            If UBound(strsplitd) > 8 Then

                If Trim(strsplitd(9)) <> "" Then
                    dportno = strsplitd(9)
                Else
                    dportno = 0
                End If
            End If

            Dim extacc As New OleDb.OleDbCommand("delete from Ext_Aclist where acl_num=" & acl_num & " and acl_pmt=" & acl_pmt & " and acl_deny=" & acl_deny & " and prot_type=? and saddr=? and swcmask=? and daddr=? and dwcmask=? and doptr=? and dportno=" & dportno & " and ref_device=" & dev_num & "", con)
            extacc.Parameters.AddWithValue("@prot_type", prot_type)
            extacc.Parameters.AddWithValue("@saddr", saddr)
            extacc.Parameters.AddWithValue("@swcmask", swcmask)
            extacc.Parameters.AddWithValue("@daddr", daddr)
            extacc.Parameters.AddWithValue("@dwcmask", dwcmask)
            extacc.Parameters.AddWithValue("@doptr", doptr)
            extacc.ExecuteNonQuery()


        ElseIf strsplitd(4) = "any" And strsplitd(5) = "host" Then
            saddr = "0.0.0.0"
            swcmask = "255.255.255.255"
            daddr = strsplitd(6)
            dwcmask = "0.0.0.0"
            doptr = "UA"
            ' Tokens 7 and 8 are read only when nine tokens exist, and the port is converted to
            ' Integer.
            If UBound(strsplitd) > 7 Then
                doptr = strsplitd(7)
                dportno = strsplitd(8)
            End If

            Dim extacc As New OleDb.OleDbCommand("delete from Ext_Aclist where acl_num=" & acl_num & " and acl_pmt=" & acl_pmt & " and acl_deny=" & acl_deny & " and prot_type=? and saddr=? and swcmask=? and daddr=? and dwcmask=? and doptr=? and dportno=" & dportno & " and ref_device=" & dev_num & "", con)
            extacc.Parameters.AddWithValue("@prot_type", prot_type)
            extacc.Parameters.AddWithValue("@saddr", saddr)
            extacc.Parameters.AddWithValue("@swcmask", swcmask)
            extacc.Parameters.AddWithValue("@daddr", daddr)
            extacc.Parameters.AddWithValue("@dwcmask", dwcmask)
            extacc.Parameters.AddWithValue("@doptr", doptr)
            extacc.ExecuteNonQuery()


        ElseIf UBound(strsplitd) >= 7 And dotpos > 0 And strsplitd(6) <> "host" Then

            ' The four-address form reads source address, source mask, destination address and
            ' destination mask from tokens 4 to 7. The delete below leaves out operator and port,
            ' so it matches rows with any values there.
            Dim field5 As String
            Dim field7 As String
            Dim dotpos5, dotpos6, dotpos7 As Integer

            field5 = strsplitd(5)
            dotpos5 = InStr(field5, ".")
            field6 = strsplitd(6)
            dotpos6 = InStr(field6, ".")
            field7 = strsplitd(7)
            dotpos7 = InStr(field7, ".")

            saddr = saddr
            swcmask = field5
            daddr = field6
            dwcmask = field7

            Dim extacc As New OleDb.OleDbCommand("delete from Ext_Aclist where acl_num=" & acl_num & " and acl_pmt=" & acl_pmt & " and acl_deny=" & acl_deny & " and prot_type=? and saddr=? and swcmask=? and daddr=? and dwcmask=? and ref_device=" & dev_num & "", con)
            extacc.Parameters.AddWithValue("@prot_type", prot_type)
            extacc.Parameters.AddWithValue("@saddr", saddr)
            extacc.Parameters.AddWithValue("@swcmask", swcmask)
            extacc.Parameters.AddWithValue("@daddr", daddr)
            extacc.Parameters.AddWithValue("@dwcmask", dwcmask)
            extacc.ExecuteNonQuery()


        ElseIf strsplitd(4) = "host" And strsplitd(6) = "any" Then


            ' A host source with destination any: the operator and port are tokens 7 and 8 when at
            ' least nine tokens exist, otherwise "UA" and 0.
            saddr = strsplitd(5)
            swcmask = "0.0.0.0"
            daddr = "0.0.0.0"
            dwcmask = "255.255.255.255"

            If UBound(strsplitd) > 7 Then

                doptr = strsplitd(7)
                dportno = strsplitd(8)
            Else

                doptr = "UA"
                dportno = 0
            End If

            Dim extacc As New OleDb.OleDbCommand("delete from Ext_Aclist where acl_num=" & acl_num & " and acl_pmt=" & acl_pmt & " and acl_deny=" & acl_deny & " and prot_type=? and saddr=? and swcmask=? and daddr=? and dwcmask=? and doptr=? and dportno=" & dportno & " and ref_device=" & dev_num & "", con)
            extacc.Parameters.AddWithValue("@prot_type", prot_type)
            extacc.Parameters.AddWithValue("@saddr", saddr)
            extacc.Parameters.AddWithValue("@swcmask", swcmask)
            extacc.Parameters.AddWithValue("@daddr", daddr)
            extacc.Parameters.AddWithValue("@dwcmask", dwcmask)
            extacc.Parameters.AddWithValue("@doptr", doptr)
            extacc.ExecuteNonQuery()

        ElseIf strsplitd(6) = "host" Then

            ' Source address and mask, with a host destination at token 7. Operator and port are
            ' fixed at "UA" and 0 whatever tokens follow.
            saddr = strsplitd(4)
            swcmask = strsplitd(5)
            daddr = strsplitd(7)
            dwcmask = "0.0.0.0"
            dportno = 0
            doptr = "UA"
            Dim extacc As New OleDb.OleDbCommand("delete from Ext_Aclist where acl_num=" & acl_num & " and acl_pmt=" & acl_pmt & " and acl_deny=" & acl_deny & " and prot_type=? and saddr=? and swcmask=? and daddr=? and dwcmask=? and doptr=? and dportno=" & dportno & " and ref_device=" & dev_num & "", con)
            extacc.Parameters.AddWithValue("@prot_type", prot_type)
            extacc.Parameters.AddWithValue("@saddr", saddr)
            extacc.Parameters.AddWithValue("@swcmask", swcmask)
            extacc.Parameters.AddWithValue("@daddr", daddr)
            extacc.Parameters.AddWithValue("@dwcmask", dwcmask)
            extacc.Parameters.AddWithValue("@doptr", doptr)
            extacc.ExecuteNonQuery()
        End If

    End Sub
    ''' <summary>
    ''' Maps the source port symbol to its keyword, for example "&gt;" to "gt". Any other text,
    ''' including empty, returns "".
    ''' </summary>
    Private Function fetch_source_operator() As String

        fetch_source_operator = ""

        If cbosourceportnum.Text = ">" Then
            fetch_source_operator = "gt"
        ElseIf cbosourceportnum.Text = "<" Then
            fetch_source_operator = "lt"
        ElseIf cbosourceportnum.Text = "=" Then
            fetch_source_operator = "eq"
        ElseIf cbosourceportnum.Text = "<>" Then
            fetch_source_operator = "neq"
        End If


    End Function
    ''' <summary>
    ''' Same mapping as fetch_source_operator, applied to the destination port combo box.
    ''' </summary>
    Private Function fetch_destination_operator() As String

        fetch_destination_operator = ""
        If cbodestportnum.Text = ">" Then
            fetch_destination_operator = "gt"
        ElseIf cbodestportnum.Text = "<" Then
            fetch_destination_operator = "lt"
        ElseIf cbodestportnum.Text = "=" Then
            fetch_destination_operator = "eq"
        ElseIf cbodestportnum.Text = "<>" Then
            fetch_destination_operator = "neq"
        End If


    End Function
    ''' <summary>
    ''' Returns False after a message and a focus change at the first failed check; otherwise it
    ''' returns True once the command is built and passed on.
    ''' </summary>
    Private Function condfor_stdaclnumber() As Boolean

        Dim strcmd As String
        Dim ipaddress As String
        Dim wildmask As String

        strcmd = ""
        Dim acl_num As String


        condfor_stdaclnumber = True
        If cboaction.Text = "" Then
            condfor_stdaclnumber = False
            MsgBox("Select the action from drop down box", , "CYDEVEX")
            cboaction.Focus()
            Exit Function
        End If

        If grpsourceipadd.Visible = True Then


            ' The check fails only when all four octet boxes are empty; a partly filled address
            ' passes.
            If txtsipadd1.Text = "" And txtsipadd2.Text = "" And txtsipadd3.Text = "" And txtsipadd4.Text = "" Then
                condfor_stdaclnumber = False

                MsgBox("Enter the ip address", , "CYDEVEX")
                txtsipadd1.Focus()
                Exit Function
            End If
        End If

        If grpswmask.Visible = True Then
            If txtswmask1.Text = "" And txtswmask2.Text = "" And txtswmask3.Text = "" And txtswmask4.Text = "" Then
                condfor_stdaclnumber = False

                MsgBox("enter the wildcard mask for the host", , "CYDEVEX")
                txtswmask1.Focus()
                Exit Function
            End If
        End If

        ' In edit mode the old standard entry is deleted before the new command is built, so it
        ' must run before strcmd is assembled and sent.
        If strtexttype = "e" Then
            proctoedit_stdacl()
        End If

        prompt = "(config)#"

        If cbosourcetype.Text = "" Then
            condfor_stdaclnumber = False

            MsgBox("Please select type of the source from drop down box", , "CYDEVEX")
            Exit Function
        ElseIf grpsourceipadd.Visible = True And grpswmask.Visible = True Then
            ipaddress = txtsipadd1.Text & "." & txtsipadd2.Text & "." & txtsipadd3.Text & "." & txtsipadd4.Text
            wildmask = txtswmask1.Text & "." & txtswmask2.Text & "." & txtswmask3.Text & "." & txtswmask4.Text
            strcmd = "access-list " & straclnum & " " & cboaction.Text & " " & ipaddress & " " & wildmask

        ElseIf grpsourceipadd.Visible = True And grpswmask.Visible = False Then
            ipaddress = txtsipadd1.Text & "." & txtsipadd2.Text & "." & txtsipadd3.Text & "." & txtsipadd4.Text
            strcmd = "access-list " & straclnum & " " & cboaction.Text & " " & ipaddress
        ElseIf grpsourceipadd.Visible = True And cbosourcetype.Text = "host" Then
            ipaddress = txtsipadd1.Text & "." & txtsipadd2.Text & "." & txtsipadd3.Text & "." & txtsipadd4.Text
            strcmd = "access-list " & straclnum & " " & cboaction.Text & " host " & ipaddress
        ElseIf grpsourceipadd.Visible = False And grpswmask.Visible = False And cbosourcetype.Text = "Any IP Address" Then
            strcmd = "access-list " & straclnum & " " & cboaction.Text & " " & "any"
        End If
        ' If no branch matched, strcmd is still empty and is passed on anyway. query_rec must be
        ' set before multicmdlevelcheck2 runs.
        query_rec = strcmd ''this is the variable already defined in the form 1 module
        multicmdlevelcheck2()

        ' Each built command is added to strcmddeldet on its own line.
        strcmddeldet = strcmddeldet & vbCrLf & strcmd

    End Function
    ''' <summary>
    ''' Deletes the standard-list row that matches the previous rule text in query_rec1, scoped to
    ''' the device number looked up first. An empty query_rec1 or a token count other than four or
    ''' five deletes nothing.
    ''' </summary>
    Private Sub proctoedit_stdacl()

        Dim acl_pmt As Boolean
        Dim acl_num As String

        Dim strsplitd() As String
        Dim ipaddress As String
        Dim wildcard_mask As String
        Dim dev_num As Integer


        Dim fetch_dev_no As New OleDb.OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        fetch_dev_no.Parameters.AddWithValue("@dev_name", If(deviceused, ""))

        Dim dr_fd As OleDb.OleDbDataReader

        dr_fd = fetch_dev_no.ExecuteReader()

        If dr_fd.HasRows = True Then

            dr_fd.Read()

            dev_num = dr_fd.Item(0)

        End If

        dr_fd.Close()

        'split this query and check whether deny and permit is present
        If query_rec1 <> "" Then

            'just copy the text delete value from the access lists
            strsplitd = Split(query_rec1, " ")
            If UBound(strsplitd) > 0 Then

                If UBound(strsplitd) = 3 Then

                    acl_num = strsplitd(2)

                    ' acl_pmt holds the value matched against the deny column: False when token 2
                    ' is PERMIT, True for any other word.
                    If UCase(acl_num) = "PERMIT" Then

                        acl_pmt = False
                    Else
                        acl_pmt = True
                    End If

                    If strsplitd(3) = "any" Then
                        Dim noacl_szrefd As New OleDb.OleDbCommand("delete from access_list where ip='0.0.0.0' and deny=" & acl_pmt & " and ref_devce=" & dev_num & "", con)
                        noacl_szrefd.ExecuteNonQuery()
                    Else

                        ipaddress = strsplitd(3)
                        ' A single address in the four-token form is matched as a host with mask
                        ' 0.0.0.0.
                        Dim noacl_szrefd As New OleDb.OleDbCommand("delete from access_list where ip=? and wildcard_mask='0.0.0.0' and deny=" & acl_pmt & " and ref_devce=" & dev_num & "", con)
                        noacl_szrefd.Parameters.AddWithValue("@ip", ipaddress)
                        noacl_szrefd.ExecuteNonQuery()
                    End If


                ElseIf UBound(strsplitd) = 4 Then

                    ' The action is copied into cboaction so the form shows the rule being edited.
                    cboaction.Text = strsplitd(2)
                    acl_pmt = UCase(strsplitd(2)) <> "PERMIT"

                    If strsplitd(3) = "host" Then

                        ipaddress = strsplitd(4)
                        Dim noacl_szrefd As New OleDb.OleDbCommand("delete from access_list where ip=? and wildcard_mask='0.0.0.0' and deny=" & acl_pmt & " and ref_devce=" & dev_num & "", con)
                        noacl_szrefd.Parameters.AddWithValue("@ip", ipaddress)
                        noacl_szrefd.ExecuteNonQuery()


                    Else
                        ipaddress = strsplitd(3)
                        wildcard_mask = strsplitd(4)
                        Dim noacl_szrefd As New OleDb.OleDbCommand("delete from access_list where ip=? and wildcard_mask=? and deny=" & acl_pmt & " and ref_devce=" & dev_num & "", con)
                        noacl_szrefd.Parameters.AddWithValue("@ip", ipaddress)
                        noacl_szrefd.Parameters.AddWithValue("@wildcard_mask", wildcard_mask)
                        noacl_szrefd.ExecuteNonQuery()


                    End If
                End If
            End If

        End If

    End Sub

    Private Sub cbodesttype_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbodesttype.KeyPress
        ' Marking every keypress handled blocks typing, so the value can change only by picking
        ' from the list.
        e.Handled = True
    End Sub

    Private Sub cbodesttype_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbodesttype.SelectedIndexChanged
        ' "A Network" shows both the address and mask groups, "IP Address" and "host" show only
        ' the address, and "Any IP Address" hides both; other values leave visibility unchanged.
        If cbodesttype.SelectedIndex > -1 _
                        And cbodesttype.SelectedItem <> String.Empty Then
            ' Handle changing to any other value here

            If cbodesttype.SelectedItem = "A Network" Then
                lbldestipadd.Visible = True
                lbldestwildmask.Visible = True
                grpdestipadd.Visible = True
                grpdwmask.Visible = True

            ElseIf cbodesttype.SelectedItem = "IP Address" Then
                lbldestipadd.Visible = True

                grpdestipadd.Visible = True
                lbldestwildmask.Visible = False
                grpdwmask.Visible = False

            ElseIf cbodesttype.SelectedItem = "Any IP Address" Then
                lbldestipadd.Visible = False
                lbldestwildmask.Visible = False

                grpdestipadd.Visible = False
                grpdwmask.Visible = False
            ElseIf cbodesttype.SelectedItem = "host" Then
                lbldestipadd.Visible = True

                grpdestipadd.Visible = True
                lbldestwildmask.Visible = False
                grpdwmask.Visible = False


            End If

        End If
    End Sub


    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub txtsipadd1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsipadd1.KeyDown
        ' The right arrow key moves to the second octet box.
        If e.KeyCode = Keys.Right Then
            txtsipadd2.Focus()
        End If
    End Sub

    Private Sub txtsipadd1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsipadd1.KeyPress
        ' Only digits and control characters such as backspace reach the box.
        If Not Char.IsDigit(e.KeyChar) _
               And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True


        End If
    End Sub

    Private Sub txtsipadd1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsipadd1.TextChanged


        ' Once three characters are entered, a value from 0 to 255 moves focus to the next octet;
        ' for example "256" shows the message and clears the box. Clearing raises TextChanged
        ' again, but with length 0 nothing further happens.
        If Len(txtsipadd1.Text) >= 3 Then
            If (Val(txtsipadd1.Text) >= 0 And Val(txtsipadd1.Text) <= 255) Then
                txtsipadd2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtsipadd1.Text = ""
                txtsipadd1.Focus()
                Exit Sub

            End If
        End If


    End Sub
End Class
