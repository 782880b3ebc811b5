' Turns the extended access-list form's current field values into one command line. A shared
' prefix is built from the list number, the chosen action and the protocol argument. One branch is
' then picked by which address and wildcard groups are visible and which port boxes hold text.
' Each branch joins the four octet boxes of each group it uses into dotted text. A finished
' command goes into the shared query_rec field before multicmdlevelcheck2 runs, and is then
' appended to strcmddeldet.
Partial Public Class frmaddaclruleentry
    Inherits System.Windows.Forms.Form

#Region "Saving the data for extended ACL"

    ''' <summary>
    ''' Builds one extended access-list command from which address and mask groups are visible and
    ''' which port boxes are filled, then hands it on and records it. Branches are tried in order
    ''' and the first match wins. If none matches, a message says so and nothing is handed on.
    ''' </summary>
    Private Sub save_extacldata(ByVal strprottype As String)
        Dim strsipadd, strswmask, strdipadd, strdwmask, strsourceprottype, strdestprottype, strcmdtoexe, straclmain As String
        ' The empty string marks "no branch matched" and is tested after the If chain, so it must
        ' start empty on every call.
        strcmdtoexe = ""
        strsourceprottype = ""
        ' The prefix ends in a space, so each branch appends its operands directly. For example,
        ' list "101", action "permit" and protocol "tcp" give "access-list 101 permit tcp ".
        straclmain = "access-list " + straclnum + " " + cboaction.Text + " " + strprottype + " "
        ' The prompt is set before any branch is tried, so it is changed even when the combination
        ' is rejected below.
        prompt = "(config)#"
        ' In edit mode ("e"), proctoedit_extdacl runs before the command is built and before the
        ' supported-combination check.
        If strtexttype = "e" Then
            proctoedit_extdacl()
        End If

        ' This test comes first, so with all four groups shown, the "Any IP Address" text and the
        ' source port boxes are never looked at; a destination port is added in this branch.
        If grpsourceipadd.Visible = True And grpdestipadd.Visible = True And grpswmask.Visible = True And grpdwmask.Visible = True Then
            strsipadd = txtsipadd1.Text + "." + txtsipadd2.Text + "." + txtsipadd3.Text + "." + txtsipadd4.Text
            strswmask = txtswmask1.Text + "." + txtswmask2.Text + "." + txtswmask3.Text + "." + txtswmask4.Text
            strdipadd = txtdipadd1.Text + "." + txtdipadd2.Text + "." + txtdipadd3.Text + "." + txtdipadd4.Text
            strdwmask = txtdwmask1.Text + "." + txtdwmask2.Text + "." + txtdwmask3.Text + "." + txtdwmask4.Text

            strcmdtoexe = straclmain + strsipadd + " " + strswmask + " " + strdipadd + " " + strdwmask
            ' The port is appended only when both destination boxes have text; if just one is
            ' filled, the port part is dropped without a message. The port-type text is what gets
            ' appended, while the number box only gates it.
            If cbodestportnum.Text <> "" And cbodestporttype.Text <> "" Then
                strcmdtoexe = strcmdtoexe + " " + fetch_destination_operator() + " " + cbodestporttype.Text
            End If
        ElseIf cbosourcetype.Text = "Any IP Address" And cbodesttype.Text = "Any IP Address" Then
            ' This branch is matched on the two combo texts alone, so any filled port boxes are
            ' not added.
            strcmdtoexe = straclmain + "any any"
        ElseIf grpsourceipadd.Visible = True And grpswmask.Visible = False And cbodesttype.Text = "Any IP Address" And cbosourceportnum.Text = "" And cbosourceporttype.Text = "" And cbodestportnum.Text = "" And cbodestporttype.Text = "" Then
            strsipadd = txtsipadd1.Text + "." + txtsipadd2.Text + "." + txtsipadd3.Text + "." + txtsipadd4.Text
            strcmdtoexe = straclmain + "host" + " " + strsipadd + " " + "any"
        ElseIf grpsourceipadd.Visible = True And grpswmask.Visible = False And cbodesttype.Text = "Any IP Address" And cbosourceportnum.Text <> "" And cbosourceporttype.Text <> "" And cbodestportnum.Text = "" And cbodestporttype.Text = "" Then
            ' The source operator is taken only in branches where the source port boxes are both
            ' filled and the destination port boxes are both empty.
            strsourceprottype = fetch_source_operator()

            strsipadd = txtsipadd1.Text + "." + txtsipadd2.Text + "." + txtsipadd3.Text + "." + txtsipadd4.Text
            ' The source address is followed by "any", the operator and then the source port-type
            ' text.
            strcmdtoexe = straclmain + strsipadd + " " + "any" + " " + strsourceprottype + " " + cbosourceporttype.Text
        ElseIf grpsourceipadd.Visible = True And grpswmask.Visible = False And grpdwmask.Visible = True And grpdestipadd.Visible = True And cbosourceportnum.Text = "" And cbosourceporttype.Text = "" And cbodestportnum.Text = "" And cbodestporttype.Text = "" Then
            strsipadd = txtsipadd1.Text + "." + txtsipadd2.Text + "." + txtsipadd3.Text + "." + txtsipadd4.Text
            strdipadd = txtdipadd1.Text + "." + txtdipadd2.Text + "." + txtdipadd3.Text + "." + txtdipadd4.Text
            strdwmask = txtdwmask1.Text + "." + txtdwmask2.Text + "." + txtdwmask3.Text + "." + txtdwmask4.Text
            ' The host source is paired with a destination network and its wildcard.
            strcmdtoexe = straclmain + "host" + " " + strsipadd + " " + strdipadd + " " + strdwmask
        ElseIf grpsourceipadd.Visible = True And grpswmask.Visible = False And grpdwmask.Visible = False And grpdestipadd.Visible = True And cbosourceportnum.Text = "" And cbosourceporttype.Text = "" And cbodestportnum.Text = "" And cbodestporttype.Text = "" Then
            strsipadd = txtsipadd1.Text + "." + txtsipadd2.Text + "." + txtsipadd3.Text + "." + txtsipadd4.Text
            strdipadd = txtdipadd1.Text + "." + txtdipadd2.Text + "." + txtdipadd3.Text + "." + txtdipadd4.Text
            ' With both wildcard groups hidden, the destination address is appended with no mask
            ' or keyword after it.
            strcmdtoexe = straclmain + "host" + " " + strsipadd + " " + strdipadd
        ElseIf grpsourceipadd.Visible = True And grpswmask.Visible = False And grpdwmask.Visible = True And grpdestipadd.Visible = True And cbosourceportnum.Text = "" And cbosourceporttype.Text = "" And cbodestportnum.Text <> "" And cbodestporttype.Text <> "" Then
            strdestprottype = fetch_destination_operator()

            strsipadd = txtsipadd1.Text + "." + txtsipadd2.Text + "." + txtsipadd3.Text + "." + txtsipadd4.Text
            strdipadd = txtdipadd1.Text + "." + txtdipadd2.Text + "." + txtdipadd3.Text + "." + txtdipadd4.Text
            strdwmask = txtdwmask1.Text + "." + txtdwmask2.Text + "." + txtdwmask3.Text + "." + txtdwmask4.Text

            ' Order is host source, destination network and wildcard, then the destination
            ' operator and port-type text.
            strcmdtoexe = straclmain + "host" + " " + strsipadd + " " + strdipadd + " " + strdwmask + " " + strdestprottype + " " + cbodestporttype.Text

        ElseIf grpsourceipadd.Visible = False And grpswmask.Visible = False And grpdestipadd.Visible = True And grpdwmask.Visible = False And cbosourceportnum.Text = "" And cbosourceporttype.Text = "" And cbodestportnum.Text <> "" And cbodestporttype.Text <> "" Then
            strdestprottype = fetch_destination_operator()
            strdipadd = txtdipadd1.Text + "." + txtdipadd2.Text + "." + txtdipadd3.Text + "." + txtdipadd4.Text
            ' A hidden source group stands for "any" source, and the destination is written as a
            ' single host.
            strcmdtoexe = straclmain + "any host" + " " + strdipadd + " " + strdestprottype + " " + cbodestporttype.Text
        ElseIf grpsourceipadd.Visible = True And grpswmask.Visible = False And grpdestipadd.Visible = False And grpdwmask.Visible = False And cbosourceportnum.Text = "" And cbosourceporttype.Text = "" And cbodestportnum.Text <> "" And cbodestporttype.Text <> "" Then
            strdestprottype = fetch_destination_operator()
            strsipadd = txtsipadd1.Text + "." + txtsipadd2.Text + "." + txtsipadd3.Text + "." + txtsipadd4.Text
            ' The source is a single host, the destination is "any", and the destination port
            ' follows.
            strcmdtoexe = straclmain + "host" + " " + strsipadd + " " + "any" + " " + strdestprottype + " " + cbodestporttype.Text
        ElseIf grpsourceipadd.Visible = True And grpswmask.Visible = True And grpdestipadd.Visible = True And grpdwmask.Visible = False And cbosourceportnum.Text = "" And cbosourceporttype.Text = "" And cbodestportnum.Text = "" And cbodestporttype.Text = "" Then
            strsipadd = txtsipadd1.Text + "." + txtsipadd2.Text + "." + txtsipadd3.Text + "." + txtsipadd4.Text
            strswmask = txtswmask1.Text + "." + txtswmask2.Text + "." + txtswmask3.Text + "." + txtswmask4.Text
            strdipadd = txtdipadd1.Text + "." + txtdipadd2.Text + "." + txtdipadd3.Text + "." + txtdipadd4.Text
            ' A source network and wildcard are paired with a single destination host.
            strcmdtoexe = straclmain + strsipadd + " " + strswmask + " " + "host" + " " + strdipadd
        ElseIf grpsourceipadd.Visible = True And grpswmask.Visible = True And grpdestipadd.Visible = False And grpdwmask.Visible = False And cbosourceportnum.Text = "" And cbosourceporttype.Text = "" And cbodestportnum.Text <> "" And cbodestporttype.Text <> "" Then
            strdestprottype = fetch_destination_operator()
            strsipadd = txtsipadd1.Text + "." + txtsipadd2.Text + "." + txtsipadd3.Text + "." + txtsipadd4.Text
            strswmask = txtswmask1.Text + "." + txtswmask2.Text + "." + txtswmask3.Text + "." + txtswmask4.Text
            ' A source network goes to any destination, restricted by the destination port.
            strcmdtoexe = straclmain + strsipadd + " " + strswmask + " " + "any" + " " + strdestprottype + " " + cbodestporttype.Text

        ElseIf grpsourceipadd.Visible = True And grpswmask.Visible = True And grpdestipadd.Visible = False And grpdwmask.Visible = False And cbosourceportnum.Text <> "" And cbosourceporttype.Text <> "" And cbodestportnum.Text = "" And cbodestporttype.Text = "" Then
            strsourceprottype = fetch_source_operator()
            strsipadd = txtsipadd1.Text + "." + txtsipadd2.Text + "." + txtsipadd3.Text + "." + txtsipadd4.Text
            strswmask = txtswmask1.Text + "." + txtswmask2.Text + "." + txtswmask3.Text + "." + txtswmask4.Text
            ' This is the same shape as the previous branch, but it uses the source operator and
            ' the source port-type text.
            strcmdtoexe = straclmain + strsipadd + " " + strswmask + " " + "any" + " " + strsourceprottype + " " + cbosourceporttype.Text
        ElseIf grpsourceipadd.Visible = True And grpswmask.Visible = True And grpdestipadd.Visible = False And grpdwmask.Visible = False And cbosourceportnum.Text = "" And cbosourceporttype.Text = "" And cbodestportnum.Text = "" And cbodestporttype.Text = "" Then
            strsipadd = txtsipadd1.Text + "." + txtsipadd2.Text + "." + txtsipadd3.Text + "." + txtsipadd4.Text
            strswmask = txtswmask1.Text + "." + txtswmask2.Text + "." + txtswmask3.Text + "." + txtswmask4.Text
            ' This is the last branch and the most general one: a source network to any
            ' destination with no ports.
            strcmdtoexe = straclmain + strsipadd + " " + strswmask + " " + "any"
        End If
        ' When no branch matched, query_rec keeps its previous value and strcmddeldet is left
        ' unchanged.
        If strcmdtoexe = "" Then
            MsgBox("This combination of source, destination and ports is not supported", MsgBoxStyle.OkOnly, "CYDEVEX")
            Exit Sub
        End If

        ' The command is stored in the shared query_rec field before multicmdlevelcheck2 is
        ' called, and that call takes no arguments.
        query_rec = strcmdtoexe
        multicmdlevelcheck2()
        ' Each command is appended on a new line, so the record keeps every command in order.
        strcmddeldet = strcmddeldet + vbCrLf + strcmdtoexe

    End Sub
#End Region

End Class
