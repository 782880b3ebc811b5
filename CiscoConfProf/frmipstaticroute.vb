' Shows a dialog that adds or edits one static route for the device named in
' modciscocp.deviceused. The constructor stores a mode flag and the route's original prefix, mask
' and next hop. Load copies those values into the text boxes in edit mode. The OK handler checks
' the three fields. In add mode it passes an "ip route" command through modciscocp. In edit mode
' it rewrites the matching staticroutedet row. Both modes then mark matching rows in
' LabGUI_CorAnswers, and once every row for the lab and device is marked, they flag Lab_GUIAnswers
' as successful.
Imports System.Data.OleDb

Public Class frmipstaticroute


    ''' <summary>
    ''' strtext selects the mode: "a" adds and "e" edits, and any other value makes OK only close
    ''' the form. The other three fields hold the original route, which is used to fill the boxes
    ''' and to find the row to update.
    ''' </summary>
    Private strtext, strnexthop, strprefix, strprefixmask As String

    Public Sub New(ByVal strtxt As String,
                   ByVal strpfx As String,
                   ByVal strprfxmask As String,
                   ByVal strnxthop As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        strtext = strtxt
        strprefix = strpfx
        strprefixmask = strprfxmask
        strnexthop = strnxthop
    End Sub

    'Cancel button
    Private Sub butcancel_Click(sender As System.Object, e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    'OK button click event
    Private Sub butok_Click(sender As System.Object, e As System.EventArgs) Handles butok.Click
        Dim cmduserans As OleDbCommand
        Dim strcommand, tmpchkstr As String
        Dim intdevindex As Integer
        ' The device index is read before validation, so this query runs even when the input is
        ' then rejected.
        intdevindex = functoret_devindex()

        ' Fields are checked in the order prefix, mask, next hop, so only the first empty one is
        ' reported.
        If txtprefix.Text = "" Then
            MsgBox("Enter the destination prefix", vbOKOnly, "CYDEVEX")
            txtprefix.Focus()
            Exit Sub
        ElseIf txtprefixmask.Text = "" Then
            MsgBox("Enter the destination prefix mask", vbOKOnly, "CYDEVEX")
            txtprefixmask.Focus()
            Exit Sub
        ElseIf txtipaddress.Text = "" Then
            MsgBox("Please enter the next hop IP address", vbOKOnly, "CYDEVEX")
            txtipaddress.Focus()
            Exit Sub
        End If

        ' A field that fails CheckValidate is cleared before it gets focus, so the user retypes it
        ' from scratch.
        If CheckValidate(txtprefix.Text) = False Then
            MsgBox("Enter the valid destination prefix", vbOKOnly, "CYDEVEX")
            txtprefix.Text = ""
            txtprefix.Focus()
            Exit Sub
        ElseIf CheckValidate(txtprefixmask.Text) = False Then
            MsgBox("Enter the valid destination prefix mask", vbOKOnly, "CYDEVEX")
            txtprefixmask.Text = ""
            txtprefixmask.Focus()
            Exit Sub
        ElseIf CheckValidate(txtipaddress.Text) = False Then
            MsgBox("Enter the valid nexthop ip address", vbOKOnly, "CYDEVEX")
            txtipaddress.Text = ""
            txtipaddress.Focus()
            Exit Sub
        End If

        If strtext = "a" Then
            modciscocp.prompt = "(config)#"
            modciscocp.query_rec = "ip route " & txtprefix.Text & " " & txtprefixmask.Text & " " & txtipaddress.Text
            modciscocp.multicmdlevelcheck2()

            tmpchkstr = txtprefix.Text & "#" & txtprefixmask.Text & "#" & txtipaddress.Text
            checkfor_useranswers(tmpchkstr)

        ElseIf strtext = "e" Then
            ' OLE DB binds '?' markers by position, so the six parameters must be added in this
            ' order. The row is found by device, old prefix and old next hop, not by the old mask.
            ' A Nothing original value is bound as an empty string.
            strcommand = "update staticroutedet set dest_ipadd=?, dest_mask=?,nexthop_ipadd=? where refdev=? and dest_ipadd=? and nexthop_ipadd=?"
            cmduserans = New OleDbCommand(strcommand, modciscocp.con)
            cmduserans.Parameters.AddWithValue("@p1", txtprefix.Text)
            cmduserans.Parameters.AddWithValue("@p2", txtprefixmask.Text)
            cmduserans.Parameters.AddWithValue("@p3", txtipaddress.Text)
            cmduserans.Parameters.AddWithValue("@p4", intdevindex)
            cmduserans.Parameters.AddWithValue("@p5", If(strprefix, ""))
            cmduserans.Parameters.AddWithValue("@p6", If(strnexthop, ""))
            cmduserans.ExecuteNonQuery()

            tmpchkstr = txtprefix.Text & "#" & txtprefixmask.Text & "#" & txtipaddress.Text
            checkfor_useranswers(tmpchkstr)

        End If
        Me.Close()
    End Sub


    'Return devindex 
    Private Function functoret_devindex() As Integer
        Dim cmdchkindex As OleDbCommand
        Dim rsdevindex As OleDbDataReader

        ' The result is the first column of the first row whose dev_name equals deviceused. If no
        ' row matches, the function returns 0.
        cmdchkindex = New OleDbCommand("SELECT * from " & modciscocp.rdevtble & " where dev_name = '" & modciscocp.deviceused & "' ", modciscocp.con)
        rsdevindex = cmdchkindex.ExecuteReader()
        If rsdevindex.HasRows = True Then
            rsdevindex.Read()
            functoret_devindex = rsdevindex(0)
        End If
        rsdevindex.Close()

    End Function


    'Update the user answers
    Private Sub checkfor_useranswers(ByVal tmpuservalue As String)
        Dim cmdcheckcorans, cmduserans As OleDbCommand
        Dim rscheckcorans As OleDbDataReader
        Dim strcmd, strdevname, strdataansname, strcorans, strsign As String

        ' The flag is reset so it ends True only if this call completes the lab.
        modciscocp.gblnlabsuccess = False

        'Command to check the correct answers from the table
        cmdcheckcorans = New OleDbCommand("select * from LabGUI_CorAnswers where labind=" & modciscocp.gintlabind & " and devname='" & modciscocp.deviceused & "'", modciscocp.con)
        rscheckcorans = cmdcheckcorans.ExecuteReader()
        ' Columns are read by position. Column 3 holds the expected answer, and the comparison
        ' with the user's key ignores case.
        While (rscheckcorans.Read)
            strdevname = rscheckcorans(1)
            strdataansname = rscheckcorans(2)
            strcorans = rscheckcorans(3)
            strsign = rscheckcorans(5)
            If strdevname = modciscocp.deviceused Then
                If UCase(tmpuservalue) = UCase(strcorans) Then
                    ' The update matches on corans, so every row of this lab and device with the
                    ' same answer is marked, not only the current one.
                    strcmd = "update LabGUI_CorAnswers set userans= true where labind=" & modciscocp.gintlabind & " and devname='" & modciscocp.deviceused & "' and corans=?"
                    cmduserans = New OleDbCommand(strcmd, modciscocp.con)
                    cmduserans.Parameters.AddWithValue("@p1", If(strcorans, ""))
                    cmduserans.ExecuteNonQuery()

                    ' Completion is rechecked after each match, so the success update runs as soon
                    ' as the last answer is marked.
                    If checkfor_corans() Then
                        update_labanswerstable()
                    End If
                End If
            End If
        End While
        rscheckcorans.Close()

    End Sub

    'Update the lab success answer
    Private Sub update_labanswerstable()
        Dim cmdchklabsuccess, cmdupdate As OleDbCommand
        Dim rschklabsuccess As OleDbDataReader
        Dim blnlabsuccess As Boolean
        Dim strupdatecommand As String

        ' If no row exists, blnlabsuccess stays False and the update still runs. gblnlabsuccess
        ' becomes True only while labsuccess is not already set.
        cmdchklabsuccess = New OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=" & modciscocp.gintlabind & " and devname='" & modciscocp.deviceused & "'", modciscocp.con)
        rschklabsuccess = cmdchklabsuccess.ExecuteReader()
        If rschklabsuccess.HasRows = True Then
            rschklabsuccess.Read()
            blnlabsuccess = rschklabsuccess(0)
        End If
        rschklabsuccess.Close()
        If blnlabsuccess = False Then
            modciscocp.gblnlabsuccess = True
            strupdatecommand = "update Lab_GUIAnswers set labsuccess=yes where labind=" & modciscocp.gintlabind & " and devname='" & modciscocp.deviceused & "'"
            cmdupdate = New OleDbCommand(strupdatecommand, modciscocp.con)
            cmdupdate.ExecuteNonQuery()
        End If
    End Sub

    'Check for the answers 
    Private Function checkfor_corans() As Boolean
        Dim cmdlabans As OleDbCommand
        Dim rslabans As OleDbDataReader
        Dim intcountans, intcountuser As Integer

        ' Total rows are compared with marked rows. For example, 3 of 3 gives True and 2 of 3
        ' gives False. With zero rows, 0 equals 0, so the result is True.
        cmdlabans = New OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=" & modciscocp.gintlabind & " and devname='" & modciscocp.deviceused & "'", modciscocp.con)
        rslabans = cmdlabans.ExecuteReader()
        rslabans.Read()
        intcountans = rslabans(0)
        rslabans.Close()

        cmdlabans = New OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=" & modciscocp.gintlabind & " and userans = yes and devname='" & modciscocp.deviceused & "'", modciscocp.con)
        rslabans = cmdlabans.ExecuteReader()
        rslabans.Read()
        intcountuser = rslabans(0)
        rslabans.Close()

        If intcountans = intcountuser Then
            checkfor_corans = True
        Else
            checkfor_corans = False
        End If
    End Function

    Private Sub frmipstaticroute_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            ' Only a UserClosing reason clears the shared blnbutendis flag, and other close
            ' reasons leave it as it is.
            Case CloseReason.UserClosing
                blnbutendis = False
        End Select
    End Sub

    Private Sub cmbinterface_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cmbinterface.KeyPress
        ' Every key press is swallowed, so the combo box cannot be typed into.
        e.Handled = True
    End Sub

    Private Sub frmipstaticroute_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' In edit mode the boxes start with the original route values, which the user can change
        ' before OK.
        If strtext = "e" Then
            txtprefix.Text = strprefix
            txtprefixmask.Text = strprefixmask
            txtipaddress.Text = strnexthop
        End If

    End Sub
End Class
