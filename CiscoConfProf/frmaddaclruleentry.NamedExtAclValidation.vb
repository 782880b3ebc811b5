' Validates the add-rule form for extended access lists and turns the entries into router commands
' or a save call. The named-list path checks the action, protocol, source/destination types and
' visible address boxes. In edit mode it first deletes the old database row by calling
' proctoedit_namedacl, which parses query_rec1. It then sends the list header and the rule through
' multicmdlevelcheck2, using the shared prompt and query_rec fields. The numbered-list path runs a
' longer chain of checks and hands the protocol to save_extacldata.
Imports System.Data.OleDb
Partial Public Class frmaddaclruleentry
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False on the first failed check, otherwise True, even after commands have been sent;
    ''' the caller must treat False as "nothing sent" only for the early exits.
    ''' </summary>
    Private Function condfor_namedaclnumber() As Boolean
        Dim strexecuterule, stractioncond, strprottype, strsourceip, strsourcewcmask, strdestip, strdestwcmask As String
        strexecuterule = ""
        strprottype = ""
        stractioncond = ""
        condfor_namedaclnumber = True
        If cboaction.Text = "" Then
            MsgBox("Select the action from drop down box", MsgBoxStyle.OkOnly, "CYDEVEX")
            condfor_namedaclnumber = False
            cboaction.Focus()
            Exit Function
        ElseIf rdoicmp.Checked = False And rdoip.Checked = False And rdotcp.Checked = False And _
            rdoudp.Checked = False Then
            condfor_namedaclnumber = False
            MsgBox("Select any one protocol type", MsgBoxStyle.OkOnly, "CYDEVEX")
            Exit Function
        End If
        ' For permit, the only source and destination type offered is any address, matching the
        ' "any any" rule built below.
        If cboaction.Text = "permit" Then
            cbosourcetype.Items.Clear()
            cbosourcetype.Items.Add("Any IP Address")
            cbodesttype.Items.Clear()
            cbodesttype.Items.Add("Any IP Address")
        End If
        ' Unlike the earlier checks, these two branches set False without Exit Function; they skip
        ' the whole Else block, so no command is sent.
        If cbosourcetype.Text = "" Then
            MsgBox("Select the source type", MsgBoxStyle.OkOnly, "CYDEVEX")
            condfor_namedaclnumber = False
        ElseIf cbodesttype.Text = "" Then
            MsgBox("Select the destination type", MsgBoxStyle.OkOnly, "CYDEVEX")
            condfor_namedaclnumber = False
        Else
            If cboaction.Text = "deny" Then
                If grpsourceipadd.Visible = True Then
                    ' The check fails only when all four octet boxes are empty; a partly filled
                    ' address passes and is joined with empty octets below.
                    If txtsipadd1.Text = "" And txtsipadd2.Text = "" And txtsipadd3.Text = "" And _
                         txtsipadd4.Text = "" Then
                        condfor_namedaclnumber = False
                        MsgBox("enter the source ip address", MsgBoxStyle.OkOnly, "CYDEVEX")
                        txtsipadd1.Focus()
                        Exit Function
                    End If
                End If
                If grpdestipadd.Visible = True Then
                    If txtdipadd1.Text = "" And txtdipadd2.Text = "" And txtdipadd3.Text = "" And _
                         txtdipadd4.Text = "" Then
                        condfor_namedaclnumber = False
                        MsgBox("Enter the destination ip address", MsgBoxStyle.OkOnly, "CYDEVEX")
                        txtdipadd1.Focus()
                        Exit Function
                    End If
                End If
                ' No source wildcard mask is checked here because the deny rule is built with the
                ' "host" keyword, which takes no source mask.
                If grpdwmask.Visible = True Then
                    If txtdwmask1.Text = "" And txtdwmask2.Text = "" And txtdwmask3.Text = "" And _
                        txtdwmask4.Text = "" Then
                        MsgBox("Enter destination wildcard mask", MsgBoxStyle.OkOnly, "CYDEVEX")
                        condfor_namedaclnumber = False
                        Exit Function
                    End If
                End If
            End If
            ' In edit mode the old rule's database row is deleted before the replacement is sent,
            ' so the table does not keep both versions.
            If strtexttype = "e" Then
                proctoedit_namedacl()
            End If

            ' The header is sent at the global config prompt, and the prompt then changes to the
            ' list's sub-mode; this order makes the rule line below go to the right level.
            prompt = "(config)#"
            query_rec = "ip access-list extended " & straclnum
            multicmdlevelcheck2()

            prompt = "(config-ext-acl)#"
            strprottype = funtoret_prottype()
            If cboaction.Text = "deny" Then
                stractioncond = "deny"
                strprottype = strprottype & " host"
                strsourceip = txtsipadd1.Text & "." & txtsipadd2.Text & "." & txtsipadd3.Text & "." & txtsipadd4.Text
                strdestip = txtdipadd1.Text & "." & txtdipadd2.Text & "." & txtdipadd3.Text & "." & txtdipadd4.Text
                strdestwcmask = txtdwmask1.Text & "." & txtdwmask2.Text & "." & txtdwmask3.Text & "." & txtdwmask4.Text
                strexecuterule = stractioncond & " " & strprottype & " " & strsourceip & " " & strdestip & " " & _
                                 strdestwcmask
                query_rec = strexecuterule
                multicmdlevelcheck2()
            ElseIf cboaction.Text = "permit" Then
                stractioncond = "permit"
                strexecuterule = stractioncond & " " & strprottype & " any any"
                query_rec = strexecuterule
                multicmdlevelcheck2()

            End If
            ' Each sent rule is appended on a new line to strcmddeldet; if the action is neither
            ' permit nor deny, an empty line is appended.
            strcmddeldet = strcmddeldet & vbCrLf & strexecuterule


        End If
    End Function

    ''' <summary>
    ''' Parses the rule text in query_rec1 and deletes the matching row of Namd_Aclist_Det for the
    ''' current device. query_rec1 needs at least four tokens, or six in the host form, or the
    ''' indexing below fails.
    ''' </summary>
    Private Sub proctoedit_namedacl()
        Dim i As Integer
        Dim acllaction As Boolean
        Dim deny As Boolean
        Dim strprottype, strsourcetype, strdestport, strdestwcmask, strssprates() As String
        Dim strsaddr, stresaddr, strdaddr, strdeaddr As String
        Dim cmddelet As OleDbCommand
        Dim rduprrec As Integer

        Dim dataread1 As OleDbDataReader

        ' Looks up the device number for deviceused; if no row matches, rduprrec stays 0 and the
        ' delete below matches no device row.
        cmddelet = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        cmddelet.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        dataread1 = cmddelet.ExecuteReader
        If dataread1.HasRows Then
            dataread1.Read()
            rduprrec = dataread1.Item(0)
        End If
        dataread1.Close()


        i = 0

        ' Tokens are split on single spaces, so repeated spaces would shift every index that
        ' follows.
        strssprates = Split(query_rec1, " ")
        strsourcetype = strssprates(i)
        ' The action is compared case-insensitively; if it is neither permit nor deny, both flags
        ' stay False and only rows with both flags False can match.
        If UCase(strsourcetype) = "PERMIT" Then
            acllaction = True
        ElseIf UCase(strsourcetype) = "DENY" Then
            deny = True
        End If
        strprottype = strssprates(1)
        If strssprates(2) = "host" Then
            strsaddr = strssprates(3)
            strdestport = strssprates(4)
            stresaddr = "0.0.0.0"
            strdestwcmask = strssprates(5)
            ' OleDb binds "?" parameters by position, not by name, so the AddWithValue calls must
            ' stay in the same order as the placeholders.
            cmddelet = New OleDbCommand("delete from Namd_Aclist_Det where acl_pmt=? and acl_deny=? and prot_type=? and saddr=? and swcmask=? and daddr=? and dwcmask=? and ref_dev=?", con)
            cmddelet.Parameters.AddWithValue("@acl_pmt", acllaction)
            cmddelet.Parameters.AddWithValue("@acl_deny", deny)
            cmddelet.Parameters.AddWithValue("@prot_type", strprottype)
            cmddelet.Parameters.AddWithValue("@saddr", strsaddr)
            cmddelet.Parameters.AddWithValue("@swcmask", stresaddr)
            cmddelet.Parameters.AddWithValue("@daddr", strdestport)
            cmddelet.Parameters.AddWithValue("@dwcmask", strdestwcmask)
            cmddelet.Parameters.AddWithValue("@ref_dev", rduprrec)
            cmddelet.ExecuteNonQuery()


        ElseIf strssprates(2) = "any" And strssprates(3) = "any" Then
            strsaddr = "0.0.0.0"
            stresaddr = "255.255.255.255"
            strdestport = "0.0.0.0"
            strdestwcmask = "255.255.255.255"
            cmddelet = New OleDbCommand("delete from Namd_Aclist_Det where acl_pmt=? and acl_deny=? and prot_type=? and saddr=? and swcmask=? and daddr=? and dwcmask=? and ref_dev=?", con)
            cmddelet.Parameters.AddWithValue("@acl_pmt", acllaction)
            cmddelet.Parameters.AddWithValue("@acl_deny", deny)
            cmddelet.Parameters.AddWithValue("@prot_type", strprottype)
            cmddelet.Parameters.AddWithValue("@saddr", strsaddr)
            cmddelet.Parameters.AddWithValue("@swcmask", stresaddr)
            cmddelet.Parameters.AddWithValue("@daddr", strdestport)
            cmddelet.Parameters.AddWithValue("@dwcmask", strdestwcmask)
            cmddelet.Parameters.AddWithValue("@ref_dev", rduprrec)
            cmddelet.ExecuteNonQuery()

        End If

    End Sub

    ''' <summary>
    ''' Each check runs only if every earlier one passed, and the first failure shows its message
    ''' and returns False. Only a fully valid form reaches save_extacldata.
    ''' </summary>
    Private Function condfor_extaclnumber() As Boolean
        Dim strprottype, stractioncond As String
        stractioncond = ""
        strprottype = ""
        condfor_extaclnumber = True
        If cboaction.Text = "" Then
            MsgBox("select the action from the drop down box", MsgBoxStyle.OkOnly, "CYDEVEX")
            cboaction.Focus()
            condfor_extaclnumber = False
            Exit Function
        ElseIf cbosourcetype.Text = "" Then
            MsgBox("Select the source type from the drop down box", MsgBoxStyle.OkOnly, "CYDEVEX")
            condfor_extaclnumber = False
            Exit Function
        ElseIf cbodesttype.Text = "" Then
            MsgBox("Select the destination type from the drop down box", MsgBoxStyle.OkOnly, "CYDEVEX")
            condfor_extaclnumber = False
            Exit Function
        ElseIf grpsourceipadd.Visible = True AndAlso (txtsipadd1.Text = "" And txtsipadd2.Text = "" And txtsipadd3.Text = "" And txtsipadd4.Text = "") Then
            MsgBox("Enter the source ip address", MsgBoxStyle.OkOnly, "CYDEVEX")
            txtsipadd1.Focus()
            condfor_extaclnumber = False
            Exit Function
        ElseIf grpswmask.Visible = True AndAlso (txtswmask1.Text = "" And txtswmask2.Text = "" And txtswmask3.Text = "" And txtswmask4.Text = "") Then
            MsgBox("Enter source wildcard mask", MsgBoxStyle.OkOnly, "CYDEVEX")
            condfor_extaclnumber = False
            Exit Function
        ElseIf grpdestipadd.Visible = True AndAlso (txtdipadd1.Text = "" And txtdipadd2.Text = "" And txtdipadd3.Text = "" And txtdipadd4.Text = "") Then
            MsgBox("Enter the destination ip address", MsgBoxStyle.OkOnly, "CYDEVEX")
            txtdipadd1.Focus()
            condfor_extaclnumber = False
            Exit Function
        ElseIf grpdwmask.Visible = True AndAlso (txtdwmask1.Text = "" And txtdwmask2.Text = "" And txtdwmask3.Text = "" And txtdwmask4.Text = "") Then
            MsgBox("Enter destination wildcard mask from the drop down box", MsgBoxStyle.OkOnly, "CYDEVEX")
            condfor_extaclnumber = False
            Exit Function
        ElseIf rdoicmp.Checked = False And rdoip.Checked = False And rdotcp.Checked = False And _
        rdoudp.Checked = False Then
            condfor_extaclnumber = False
            MsgBox("Select any one protocol type", MsgBoxStyle.OkOnly, "CYDEVEX")
            Exit Function
        ElseIf cbosourceportnum.Text = "" = True And cbosourceporttype.Text <> "" Then
            MsgBox("select the source port number", MsgBoxStyle.OkOnly, "CYDEVEX")
            cbosourceportnum.Focus()
            condfor_extaclnumber = False
            Exit Function
        ElseIf cbosourceportnum.Text <> "" And cbosourceporttype.Text = "" Then
            MsgBox("select the source port type", MsgBoxStyle.OkOnly, "CYDEVEX")
            cbosourceporttype.Focus()
            condfor_extaclnumber = False
            Exit Function
        ElseIf cbodestportnum.Text = "" And cbodestporttype.Text <> "" Then
            MsgBox("select the destination port number", MsgBoxStyle.OkOnly, "CYDEVEX")
            cbodestportnum.Focus()
            condfor_extaclnumber = False
            Exit Function
        ElseIf cbodestportnum.Text <> "" And cbodestporttype.Text = "" Then
            MsgBox("select the destination port type", MsgBoxStyle.OkOnly, "CYDEVEX")
            cbodestporttype.Focus()
            condfor_extaclnumber = False
            Exit Function
        End If
        ' The protocol is passed on to save_extacldata, which does the saving; the function still
        ' returns True whatever happens there.
        strprottype = funtoret_prottype()
        save_extacldata(strprottype)
    End Function

End Class
