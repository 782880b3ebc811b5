''' <summary>
''' Collects a static NAT rule as two dotted IPv4 addresses, each typed into four octet boxes, and
''' turns it into an "ip nat ... source static" command line. It then checks that command against
''' the stored lab answers for the current device. Each octet box accepts only digit keystrokes.
''' Once it holds three characters forming a value up to 255, focus jumps to the next box, and the
''' arrow keys move between boxes. On load, the interface combo and the inside/outside labels are
''' filled from interface table rows whose ref matches the device index looked up by the shared
''' deviceused name. Pressing OK validates both addresses, sets the shared prompt and query_rec
''' state for multicmdlevelcheck2, marks matching answers and may flag the lab as completed through
''' gblnlabsuccess.
''' </summary>
Public Class frmAddAddressTranslationrule
    ''' <summary>
    ''' Right arrow moves to the second octet; the first box of each address has no left neighbour,
    ''' so Left is not handled here.
    ''' </summary>
    Private Sub txtinsipadd1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtinsipadd1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtinsipadd2.Focus()
        End If
    End Sub

    Private Sub txtfripadd1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtinsipadd1.KeyPress
        ' Only digits and control characters such as Backspace reach the box; setting Handled
        ' drops every other keystroke, so letters, dots and minus signs are never typed in.
        If Not (Char.IsDigit(e.KeyChar)) And Not (Char.IsControl(e.KeyChar)) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    Private Sub txtinsadd1_TextChanged(sender As Object, e As System.EventArgs) Handles txtinsipadd1.TextChanged
        ' The range check waits for three or more characters, so a shorter entry like "25" is left
        ' for the user to finish. Example: typing "192" passes and focus jumps to the second
        ' octet, while "256" fails, shows the message and empties the box.
        If Len(txtinsipadd1.Text) >= 3 Then
            If Val(txtinsipadd1.Text) >= 0 And Val(txtinsipadd1.Text) <= 255 Then
                txtinsipadd2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                ' Clearing the text raises TextChanged again, but with zero characters the length
                ' check skips it, so the handler does not loop.
                txtinsipadd1.Text = ""
                txtinsipadd1.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Middle octets handle both arrows, so focus can walk forward and back along the four boxes of
    ''' one address.
    ''' </summary>
    Private Sub txtinsipadd2_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtinsipadd2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtinsipadd3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtinsipadd1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same digit-only filter as the first octet box.
    ''' </summary>
    Private Sub txtinsipadd2_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtinsipadd2.KeyPress
        If Not (Char.IsDigit(e.KeyChar)) And Not (Char.IsControl(e.KeyChar)) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Same three-character range check as the first octet, advancing to the third box on a value
    ''' from 0 to 255.
    ''' </summary>
    Private Sub txtinsipadd2_TextChanged(sender As Object, e As System.EventArgs) Handles txtinsipadd2.TextChanged
        If Len(txtinsipadd2.Text) >= 3 Then
            If Val(txtinsipadd2.Text) >= 0 And Val(txtinsipadd2.Text) <= 255 Then
                txtinsipadd3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtinsipadd2.Text = ""
                txtinsipadd2.Focus()
            End If
        End If
    End Sub

    Private Sub txtinsipadd3_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtinsipadd3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtinsipadd4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtinsipadd2.Focus()
        End If
    End Sub

    Private Sub txtinsipadd3_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtinsipadd3.KeyPress
        If Not (Char.IsDigit(e.KeyChar)) And Not (Char.IsControl(e.KeyChar)) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' A valid third octet advances to the fourth box.
    ''' </summary>
    Private Sub txtinsipadd3_TextChanged(sender As Object, e As System.EventArgs) Handles txtinsipadd3.TextChanged
        If Len(txtinsipadd3.Text) >= 3 Then
            If Val(txtinsipadd3.Text) >= 0 And Val(txtinsipadd3.Text) <= 255 Then
                txtinsipadd4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtinsipadd3.Text = ""
                txtinsipadd3.Focus()
            End If
        End If
    End Sub

    Private Sub txtinsipadd4_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtinsipadd4.KeyDown
        ' Right arrow on the last inside octet leaves the address and moves to the type combo, not
        ' to the outside address.
        If e.KeyCode = Keys.Right Then
            cbotype.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtinsipadd3.Focus()
        End If
    End Sub

    Private Sub txtinsipadd4_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtinsipadd4.KeyPress
        If Not (Char.IsDigit(e.KeyChar)) And Not (Char.IsControl(e.KeyChar)) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' A valid fourth octet also moves focus to the type combo, matching the Right-arrow path.
    ''' </summary>
    Private Sub txtinsipadd4_TextChanged(sender As Object, e As System.EventArgs) Handles txtinsipadd4.TextChanged
        If Len(txtinsipadd4.Text) >= 3 Then
            If Val(txtinsipadd4.Text) >= 0 And Val(txtinsipadd4.Text) <= 255 Then
                cbotype.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtinsipadd4.Text = ""
                txtinsipadd4.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Outside address boxes repeat the inside scheme: arrows walk between octets, and the first
    ''' box only handles Right.
    ''' </summary>
    Private Sub txtoutsideipadd1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtoutsideipadd1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtoutsideipadd2.Focus()
        End If
    End Sub

    Private Sub txtoutsideipadd1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtoutsideipadd1.KeyPress
        If Not (Char.IsDigit(e.KeyChar)) And Not (Char.IsControl(e.KeyChar)) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Same three-character range check as the inside octets, advancing through the outside boxes.
    ''' </summary>
    Private Sub txtoutsideipadd1_TextChanged(sender As Object, e As System.EventArgs) Handles txtoutsideipadd1.TextChanged
        If Len(txtoutsideipadd1.Text) >= 3 Then
            If Val(txtoutsideipadd1.Text) >= 0 And Val(txtoutsideipadd1.Text) <= 255 Then
                txtoutsideipadd2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtoutsideipadd1.Text = ""
                txtoutsideipadd1.Focus()
            End If
        End If
    End Sub

    Private Sub txtoutsideipadd2_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtoutsideipadd2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtoutsideipadd3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtoutsideipadd1.Focus()
        End If
    End Sub

    Private Sub txtoutsideipadd2_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtoutsideipadd2.KeyPress
        If Not (Char.IsDigit(e.KeyChar)) And Not (Char.IsControl(e.KeyChar)) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    Private Sub txtoutsideipadd2_TextChanged(sender As Object, e As System.EventArgs) Handles txtoutsideipadd2.TextChanged
        If Len(txtoutsideipadd2.Text) >= 3 Then
            If Val(txtoutsideipadd2.Text) >= 0 And Val(txtoutsideipadd2.Text) <= 255 Then
                txtoutsideipadd3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtoutsideipadd2.Text = ""
                txtoutsideipadd2.Focus()
            End If
        End If
    End Sub

    Private Sub txtoutsideipadd3_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtoutsideipadd3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtoutsideipadd4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtoutsideipadd2.Focus()
        End If
    End Sub

    Private Sub txtoutsideipadd3_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtoutsideipadd3.KeyPress
        If Not (Char.IsDigit(e.KeyChar)) And Not (Char.IsControl(e.KeyChar)) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    Private Sub txtoutsideipadd3_TextChanged(sender As Object, e As System.EventArgs) Handles txtoutsideipadd3.TextChanged
        If Len(txtoutsideipadd3.Text) >= 3 Then
            If Val(txtoutsideipadd3.Text) >= 0 And Val(txtoutsideipadd3.Text) <= 255 Then
                txtoutsideipadd4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtoutsideipadd3.Text = ""
                txtoutsideipadd3.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Right arrow on the last outside octet jumps straight to the OK button.
    ''' </summary>
    Private Sub txtoutsideipadd4_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtoutsideipadd4.KeyDown
        If e.KeyCode = Keys.Right Then
            butok.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtoutsideipadd3.Focus()
        End If
    End Sub

    Private Sub txtoutsideipadd4_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtoutsideipadd4.KeyPress
        If Not (Char.IsDigit(e.KeyChar)) And Not (Char.IsControl(e.KeyChar)) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' A valid last outside octet ends the outside address by moving focus to OK.
    ''' </summary>
    Private Sub txtoutsideipadd4_TextChanged(sender As Object, e As System.EventArgs) Handles txtoutsideipadd4.TextChanged
        If Len(txtoutsideipadd4.Text) >= 3 Then
            If Val(txtoutsideipadd4.Text) >= 0 And Val(txtoutsideipadd4.Text) <= 255 Then
                butok.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtoutsideipadd4.Text = ""
                txtoutsideipadd4.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The shared flag blnbutendis is reset only for the UserClosing reason. Other reasons, such as
    ''' Windows shutdown or application exit, leave it as it was.
    ''' </summary>
    Private Sub frmAddAddressTranslationrule_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnbutendis = False
        End Select
    End Sub

    ''' <summary>
    ''' Each loader looks up the device index on its own, so the device table is queried twice per
    ''' load.
    ''' </summary>
    Private Sub frmAddAddressTranslationrule_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        fetch_interface_details()
        fetch_natinterface_details()
    End Sub

    ''' <summary>
    ''' Adds one combo item per interface row of the current device, in reader order, after passing
    ''' the stored name through functocheck_waninterfaces. Nothing is cleared first, so items append
    ''' to any already in the list.
    ''' </summary>
    Private Sub fetch_interface_details()
        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim fullstring, interface_name As String
        Dim deviceindex As Integer
        fullstring = ""
        deviceindex = functoret_devindex()
        ' The index is concatenated into the SQL; if no device matched, it is 0 and the query asks
        ' for ref=0.
        cmd = New OleDb.OleDbCommand("select int_name from " & riptbl & " where ref=" & deviceindex, con)
        dr = cmd.ExecuteReader
        Do While dr.Read
            fullstring = dr(0)
            interface_name = functocheck_waninterfaces(fullstring)
            cbointerface.Items.Add(interface_name)
        Loop
        dr.Close()
    End Sub

    ''' <summary>
    ''' Sets the inside and outside labels from the NAT flags on each interface row. Later rows
    ''' overwrite earlier ones, so with two inside interfaces the label shows the last one read.
    ''' Because of the ElseIf, a row flagged both inside and outside only sets the inside label.
    ''' With no rows, both labels keep their existing text.
    ''' </summary>
    Private Sub fetch_natinterface_details()
        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim fullstring, interface_name As String
        Dim nat_in, nat_out As Boolean
        Dim deviceindex As Integer
        deviceindex = functoret_devindex()
        cmd = New OleDb.OleDbCommand("select int_name,nat_inside_int,nat_outside_int from " & riptbl & " where ref=" & deviceindex, con)
        dr = cmd.ExecuteReader
        If dr.HasRows = True Then
            Do While dr.Read
                fullstring = dr(0)
                interface_name = functocheck_waninterfaces(fullstring)
                nat_in = dr(1)
                nat_out = dr(2)
                If nat_in = True Then
                    lblinsideinterface.Text = interface_name
                ElseIf nat_out = True Then
                    lbloutsideinterface.Text = interface_name
                End If
            Loop
        End If
        dr.Close()

    End Sub

    ''' <summary>
    ''' Returns the first column of the first device row whose dev_name equals deviceused; a Nothing
    ''' name is searched as an empty string. When no row matches, devindex keeps its Integer default
    ''' of 0, and any further matching rows are ignored.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim devindex As Integer
        cmd = New OleDb.OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        dr = cmd.ExecuteReader
        If dr.HasRows = True Then
            dr.Read()
            devindex = dr(0)
        End If
        dr.Close()
        Return devindex
    End Function
    ''' <summary>
    ''' Each address is built only if at least one of its four boxes has text. An address left fully
    ''' blank stays "", while a partly filled one becomes, for example, "10...1" and is handed to
    ''' CheckValidate.
    ''' </summary>
    Private Sub butok_Click(sender As System.Object, e As System.EventArgs) Handles butok.Click
        Dim insideipadrss As String = ""
        Dim outsideipadrs As String = ""
        Dim tmpuservalue As String
        If txtinsipadd1.Text <> "" Or txtinsipadd2.Text <> "" Or txtinsipadd3.Text <> "" Or txtinsipadd4.Text <> "" Then
            insideipadrss = txtinsipadd1.Text & "." & txtinsipadd2.Text & "." & txtinsipadd3.Text & "." & txtinsipadd4.Text
        End If
        If txtoutsideipadd1.Text <> "" Or txtoutsideipadd2.Text <> "" Or txtoutsideipadd3.Text <> "" Or txtoutsideipadd4.Text <> "" Then
            outsideipadrs = txtoutsideipadd1.Text & "." & txtoutsideipadd2.Text & "." & txtoutsideipadd3.Text & "." & txtoutsideipadd4.Text
        End If
        ' Inside is checked before outside, so when both are invalid only the inside message
        ' appears.
        If insideipadrss <> "" Then
            If CheckValidate(insideipadrss) = False Then
                MsgBox("Invalid inside IP address", , "CYDEVEX")
                txtinsipadd1.Focus()
                Exit Sub
            End If
        End If
        If outsideipadrs <> "" Then
            If CheckValidate(outsideipadrs) = False Then
                MsgBox("Invalid outside IP address", , "CYDEVEX")
                txtoutsideipadd1.Focus()
                Exit Sub
            End If
        End If
        ' One address without the other is refused. Both empty passes every check, and the form
        ' simply closes with no command.
        If insideipadrss <> "" And outsideipadrs = "" Then
            MsgBox("Enter outside ip address", , "CYDEVEX")
            txtoutsideipadd1.Focus()
            Exit Sub
        ElseIf insideipadrss = "" And outsideipadrs <> "" Then
            MsgBox("Enter inside ip address", , "CYDEVEX")
            txtinsipadd1.Focus()
            Exit Sub
        End If
        If insideipadrss <> "" And outsideipadrs <> "" Then
            ' prompt and query_rec are shared state read by multicmdlevelcheck2, so both must be
            ' set before that call.
            prompt = "(config)#"
            If cbodirection.Text <> "" Then
                ' Matching is on the exact combo text. Any other non-empty text falls through both
                ' cases, and the form closes without a command or answer check.
                Select Case cbodirection.Text
                    Case "From inside to outside"
                        query_rec = "ip nat inside source static " & insideipadrss & " " & outsideipadrs
                        multicmdlevelcheck2()
                        tmpuservalue = "inside#" & insideipadrss & "#" & outsideipadrs
                        checkfor_userans(tmpuservalue)
                    Case "From outside to inside"
                        ' The outside direction still lists the inside address first, then the
                        ' outside one, in both the command and the answer key.
                        query_rec = "ip nat outside source static " & insideipadrss & " " & outsideipadrs
                        multicmdlevelcheck2()
                        tmpuservalue = "outside#" & insideipadrss & "#" & outsideipadrs
                        checkfor_userans(tmpuservalue)
                End Select
            Else
                ' A missing direction returns without closing, so the typed addresses stay for
                ' another try.
                MsgBox("select the direction", , "CYDEVEX")
                cbodirection.Focus()
                Exit Sub
            End If
        End If
        ' Reached after a command is issued, and also when both addresses are empty or the
        ' direction text matched neither case.
        Me.Close()
    End Sub
    ''' <summary>
    ''' gblnlabsuccess is reset first, so it ends True only if this call completes the lab for the
    ''' first time. Each stored answer row for the lab and device is read by column position (1
    ''' device, 2 ref, 3 answer, 5 type). A row whose answer equals the user value, ignoring case,
    ''' gets userans set to true for that lab, device and answer.
    ''' </summary>
    Private Sub checkfor_userans(ByVal tmpuservalue As String)
        gblnlabsuccess = False
        Dim cmd, cmd1 As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim devname, ref, corans, anstype As String
        cmd = New OleDb.OleDbCommand("select * from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dr = cmd.ExecuteReader
        Do While dr.Read
            devname = dr(1)
            ref = dr(2)
            corans = dr(3)
            anstype = dr(5)
            ' Repeats the device filter already applied in the SQL, comparing in VB against
            ' deviceused.
            If devname = deviceused Then
                If UCase(tmpuservalue) = UCase(corans) Then
                    cmd1 = New OleDb.OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=" & gintlabind & " and devname=? and corans=?", con)
                    cmd1.Parameters.AddWithValue("@devname", If(deviceused, ""))
                    cmd1.Parameters.AddWithValue("@corans", If(corans, ""))
                    cmd1.ExecuteNonQuery()
                    ' Completion is checked right after each mark, so the lab can be flagged as
                    ' soon as the last unmarked answer is matched.
                    If checkfor_corans() = True Then
                        update_labanswerstable()
                    End If
                End If
            End If
        Loop
        dr.Close()
    End Sub
    ''' <summary>
    ''' Returns True when every answer row for this lab and device has userans set. Example: 3 rows
    ''' with 2 marked compare 3 to 2 and give False; marking the third gives 3 = 3 and True. With no
    ''' rows both counts are 0 and it returns True, though it is only reached after a row matched.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim corcount, corscount As Integer
        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        cmd = New OleDb.OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dr = cmd.ExecuteReader
        dr.Read()
        corcount = dr(0)
        dr.Close()
        cmd = New OleDb.OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=" & gintlabind & " and userans = yes and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dr = cmd.ExecuteReader
        dr.Read()
        corscount = dr(0)
        dr.Close()
        If (corcount = corscount) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Sets gblnlabsuccess and writes labsuccess=yes only while the stored flag is not already set,
    ''' so a lab already marked leaves gblnlabsuccess False. A missing row leaves success False, so
    ''' gblnlabsuccess still becomes True while the update changes no rows.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim success As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        cmd = New OleDb.OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dr = cmd.ExecuteReader
        If dr.HasRows = True Then
            dr.Read()
            success = dr(0)
        End If
        dr.Close()
        If success = False Then
            gblnlabsuccess = True
            cmd = New OleDb.OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=" & gintlabind & " and devname=?", con)
            cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
            cmd.ExecuteNonQuery()
        End If
    End Sub

    Private Sub butcancel_Click(sender As System.Object, e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Swallowing every typed character keeps the combo text limited to its list items. Arrow keys
    ''' still change the selection because they do not raise KeyPress.
    ''' </summary>
    Private Sub cbotype_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cbotype.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Keeps cbodirection's text to its list entries, which butok_Click compares literally to
    ''' choose the NAT direction.
    ''' </summary>
    Private Sub cbodirection_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cbodirection.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Same typing block for the interface combo, whose items come from fetch_interface_details.
    ''' </summary>
    Private Sub cbointerface_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cbointerface.KeyPress
        e.Handled = True
    End Sub
End Class
