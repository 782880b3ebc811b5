' Each text box holds one octet of a dotted four-part value, and the handlers for the source
' address, source wildcard mask, destination address and destination wildcard mask join those
' boxes into chains. KeyPress handlers let only digits and control keys into a box. TextChanged
' handlers check a box once it holds three characters, then either move focus to the next box or
' reject the value. KeyDown handlers let the Left and Right arrows step between neighbouring
' boxes. The source chain hands focus to rdotcp and the destination chain to rdoicmp, while the
' five combo box handlers at the end swallow every typed character.
Partial Public Class frmaddaclruleentry
    Inherits System.Windows.Forms.Form

    'the given code is written for the IP source address field.

    Private Sub txtsipadd2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsipadd2.KeyDown
        ' Right and Left jump to the neighbouring octet box at once, so in this middle box the
        ' arrows never move the caret. Boxes at the ends of a group handle only one direction, and
        ' there the other arrow keeps its normal caret movement.
        If e.KeyCode = Keys.Right Then
            txtsipadd3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtsipadd1.Focus()
        End If
    End Sub

    Private Sub txtsipadd2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsipadd2.KeyPress
        ' Backspace and other control characters pass because IsControl is true for them, so
        ' editing still works. Any other non-digit is dropped by setting Handled before it reaches
        ' the box. Pasted text does not go through KeyPress, so it is not filtered here.
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    Private Sub txtsipadd2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsipadd2.TextChanged
        ' Nothing is checked until the box holds three characters, so values such as 7 or 25 are
        ' accepted silently and the user moves on with the Right arrow or Tab. The length guard
        ' also makes the handler do nothing when the box is cleared below.
        If Len(txtsipadd2.Text) >= 3 Then
            ' Val reads the leading digits as a number: "192" gives 192 and passes, "300" gives
            ' 300 and fails, and "007" gives 7. If text is pasted, Val stops at the first
            ' non-digit, so "12a" counts as 12.
            If Val(txtsipadd2.Text) >= 0 And Val(txtsipadd2.Text) <= 255 Then
                ' A full three-digit octet sends the cursor on without the user pressing any key.
                txtsipadd3.Focus()
            Else
                ' The same message and title are used by every octet box in this file, for
                ' addresses and masks alike.
                MsgBox("Invalid ip address,please enter the value between 0-255", , "GNC")
                ' Clearing the box raises TextChanged again, but with length 0 the outer check
                ' skips it, so there is no loop and no second message.
                txtsipadd2.Text = ""
                ' Focus stays in the rejected box, so the octet is re-entered before the user
                ' moves on.
                txtsipadd2.Focus()
            End If
        End If
    End Sub

    'this event procedure is invoked when the user presses on of the input combination.
    Private Sub txtsipadd3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsipadd3.KeyDown
        ' Same arrow stepping as txtsipadd2, shifted one box along: Right goes to the fourth octet
        ' and Left goes back to the second.
        If e.KeyCode = Keys.Right Then
            txtsipadd4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtsipadd2.Focus()
        End If
    End Sub
    Private Sub txtsipadd3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsipadd3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    'it checks the value and the length of the  inputted value
    Private Sub txtsipadd3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsipadd3.TextChanged
        ' Same three-character rule as txtsipadd2: "255" advances to txtsipadd4, while "256" is
        ' cleared with the message.
        If Len(txtsipadd3.Text) >= 3 Then
            If Val(txtsipadd3.Text) >= 0 And Val(txtsipadd3.Text) <= 255 Then
                txtsipadd4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "GNC")
                txtsipadd3.Text = ""
                txtsipadd3.Focus()
            End If
        End If
    End Sub
    'it is been invoked when the user presses any input key combination
    Private Sub txtsipadd4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsipadd4.KeyDown
        ' As the last address octet this box has no Right target, so Right moves the caret as
        ' usual. Reaching the mask is done by typing three valid digits, which focuses txtswmask1.
        If e.KeyCode = Keys.Left Then
            txtsipadd3.Focus()
        End If
    End Sub
    Private Sub txtsipadd4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsipadd4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    ' it checks the value and the length of the value
    Private Sub txtsipadd4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsipadd4.TextChanged
        If Len(txtsipadd4.Text) >= 3 Then
            If Val(txtsipadd4.Text) >= 0 And Val(txtsipadd4.Text) <= 255 Then
                ' A valid fourth address octet hands focus to the first source mask box, which
                ' joins the address and mask boxes into one typing sequence.
                txtswmask1.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "GNC")
                txtsipadd4.Text = ""
                txtsipadd4.Focus()
            End If
        End If
    End Sub
    'next subnet mask

    'it is been invoked when the user presses any input key combination
    Private Sub txtswmask1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtswmask1.KeyDown
        ' As the first mask box it only has a Right target. Left does not lead back to txtsipadd4,
        ' so the arrows alone do not cross from the mask to the address.
        If e.KeyCode = Keys.Right Then
            txtswmask2.Focus()
        End If
    End Sub
    Private Sub txtswmask1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtswmask1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    ' it checks the value and the length of the  inputed value
    Private Sub txtswmask1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtswmask1.TextChanged
        ' The mask boxes use the same 0-255 range check as the address boxes. No check is made
        ' here that the four mask octets form any particular bit pattern.
        If Len(txtswmask1.Text) >= 3 Then
            If Val(txtswmask1.Text) >= 0 And Val(txtswmask1.Text) <= 255 Then
                txtswmask2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "GNC")
                txtswmask1.Text = ""
                txtswmask1.Focus()
            End If
        End If
    End Sub
    'it is been invoked when the key combination is pressed
    Private Sub txtswmask2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtswmask2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtswmask3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtswmask1.Focus()
        End If
    End Sub
    Private Sub txtswmask2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtswmask2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' A second mask octet such as "255" or "000" passes and advances to txtswmask3.
    ''' </summary>
    Private Sub txtswmask2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtswmask2.TextChanged
        If Len(txtswmask2.Text) >= 3 Then
            If Val(txtswmask2.Text) >= 0 And Val(txtswmask2.Text) <= 255 Then
                txtswmask3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "GNC")
                txtswmask2.Text = ""
                txtswmask2.Focus()
            End If
        End If
    End Sub
    'it is been invoked when the key combination is pressed
    Private Sub txtswmask3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtswmask3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtswmask4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtswmask2.Focus()
        End If
    End Sub
    Private Sub txtswmask3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtswmask3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' As in the other mask boxes, "128" moves on to txtswmask4 and "999" is rejected and cleared.
    ''' </summary>
    Private Sub txtswmask3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtswmask3.TextChanged
        If Len(txtswmask3.Text) >= 3 Then
            If Val(txtswmask3.Text) >= 0 And Val(txtswmask3.Text) <= 255 Then
                txtswmask4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "GNC")
                txtswmask3.Text = ""
                txtswmask3.Focus()
            End If
        End If
    End Sub
    'it is been invoked when the user key combination is pressed
    Private Sub txtswmask4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtswmask4.KeyDown
        ' Last mask box: Left returns to txtswmask3, and Right is left to the text box, so it
        ' moves the caret as usual.
        If e.KeyCode = Keys.Left Then
            txtswmask3.Focus()
        End If
    End Sub
    Private Sub txtswmask4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtswmask4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    Private Sub txtswmask4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtswmask4.TextChanged
        If Len(txtswmask4.Text) >= 3 Then
            If Val(txtswmask4.Text) >= 0 And Val(txtswmask4.Text) <= 255 Then
                ' A valid last source mask octet leaves the text boxes and puts focus on the
                ' rdotcp control, which ends the source chain.
                rdotcp.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "GNC")
                txtswmask4.Text = ""
                txtswmask4.Focus()
            End If
        End If
    End Sub

    'following event procedures are written for destination ip address.
    Private Sub txtdipadd1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdipadd1.KeyDown
        ' The destination chain repeats the source layout: digits only, three-character
        ' auto-advance and arrow stepping, from txtdipadd1 through txtdipadd4 and then txtdwmask1
        ' to txtdwmask4.
        If e.KeyCode = Keys.Right Then
            txtdipadd2.Focus()
        End If
    End Sub
    Private Sub txtdipadd1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdipadd1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtdipadd1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdipadd1.TextChanged
        ' For example "010" gives 10 and advances to txtdipadd2, while "256" shows the message and
        ' empties the box.
        If Len(txtdipadd1.Text) >= 3 Then
            If Val(txtdipadd1.Text) >= 0 And Val(txtdipadd1.Text) <= 255 Then
                txtdipadd2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "GNC")
                txtdipadd1.Text = ""
                txtdipadd1.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Middle destination octet: both arrows are taken over for stepping, matching txtsipadd2 on
    ''' the source side.
    ''' </summary>
    Private Sub txtdipadd2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdipadd2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtdipadd3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtdipadd1.Focus()
        End If
    End Sub
    Private Sub txtdipadd2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdipadd2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    Private Sub txtdipadd2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdipadd2.TextChanged
        If Len(txtdipadd2.Text) >= 3 Then
            If Val(txtdipadd2.Text) >= 0 And Val(txtdipadd2.Text) <= 255 Then
                txtdipadd3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "GNC")
                txtdipadd2.Text = ""
                txtdipadd2.Focus()
            End If
        End If
    End Sub

    Private Sub txtdipadd3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdipadd3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtdipadd4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtdipadd2.Focus()
        End If
    End Sub

    Private Sub txtdipadd3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdipadd3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtdipadd3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdipadd3.TextChanged
        If Len(txtdipadd3.Text) >= 3 Then
            If Val(txtdipadd3.Text) >= 0 And Val(txtdipadd3.Text) <= 255 Then
                txtdipadd4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "GNC")
                txtdipadd3.Text = ""
                txtdipadd3.Focus()
            End If
        End If
    End Sub


    Private Sub txtdipadd4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdipadd4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtdipadd3.Focus()
        End If
    End Sub

    Private Sub txtdipadd4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdipadd4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    Private Sub txtdipadd4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdipadd4.TextChanged
        If Len(txtdipadd4.Text) >= 3 Then
            If Val(txtdipadd4.Text) >= 0 And Val(txtdipadd4.Text) <= 255 Then
                ' A valid fourth destination octet moves on to the destination mask, just as
                ' txtsipadd4 moves to txtswmask1.
                txtdwmask1.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "GNC")
                txtdipadd4.Text = ""
                txtdipadd4.Focus()
            End If
        End If
    End Sub

    ' for destination wildcard mask

    Private Sub txtdwmask1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdwmask1.KeyDown
        ' Only Right is handled in the first destination mask box, so Left stays with the text box
        ' as normal caret movement.
        If e.KeyCode = Keys.Right Then
            txtdwmask2.Focus()
        End If
    End Sub
    Private Sub txtdwmask1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdwmask1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtdwmask1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdwmask1.TextChanged
        If Len(txtdwmask1.Text) >= 3 Then
            If Val(txtdwmask1.Text) >= 0 And Val(txtdwmask1.Text) <= 255 Then
                txtdwmask2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "GNC")
                txtdwmask1.Text = ""
                txtdwmask1.Focus()
            End If
        End If
    End Sub
    Private Sub txtdwmask2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdwmask2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtdwmask3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtdwmask1.Focus()
        End If
    End Sub
    Private Sub txtdwmask2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdwmask2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    Private Sub txtdwmask2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdwmask2.TextChanged
        If Len(txtdwmask2.Text) >= 3 Then
            If Val(txtdwmask2.Text) >= 0 And Val(txtdwmask2.Text) <= 255 Then
                txtdwmask3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "GNC")
                txtdwmask2.Text = ""
                txtdwmask2.Focus()
            End If
        End If
    End Sub

    Private Sub txtdwmask3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdwmask3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtdwmask4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtdwmask2.Focus()
        End If
    End Sub
    Private Sub txtdwmask3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdwmask3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtdwmask3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdwmask3.TextChanged
        If Len(txtdwmask3.Text) >= 3 Then
            If Val(txtdwmask3.Text) >= 0 And Val(txtdwmask3.Text) <= 255 Then
                ' For example "128" moves on to txtdwmask4, and "999" is rejected and cleared.
                txtdwmask4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "GNC")
                txtdwmask3.Text = ""
                txtdwmask3.Focus()
            End If
        End If
    End Sub
    Private Sub txtdwmask4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdwmask4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtdwmask3.Focus()
        End If
    End Sub
    Private Sub txtdwmask4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdwmask4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtdwmask4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdwmask4.TextChanged
        If Len(txtdwmask4.Text) >= 3 Then
            If Val(txtdwmask4.Text) >= 0 And Val(txtdwmask4.Text) <= 255 Then
                ' The destination chain ends at rdoicmp rather than rdotcp, so after a complete
                ' destination mask the cursor lands on that control.
                rdoicmp.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "GNC")
                txtdwmask4.Text = ""
                txtdwmask4.Focus()
            End If
        End If
    End Sub


    Private Sub cboaction_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboaction.KeyPress
        ' Setting Handled on every KeyPress drops every typed character, so typing into the action
        ' list enters nothing. Arrow keys raise KeyDown but no KeyPress, so they are not blocked
        ' by this handler.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Same rule for the destination port number list: typed characters are discarded before they
    ''' reach the control.
    ''' </summary>
    Private Sub cbodestportnum_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbodestportnum.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Same rule for the destination port type list.
    ''' </summary>
    Private Sub cbodestporttype_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbodestporttype.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Same rule for the source port number list.
    ''' </summary>
    Private Sub cbosourceportnum_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbosourceportnum.KeyPress
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Same rule for the source port type list. All five combo boxes in this file are treated
    ''' alike, so none of them takes typed characters.
    ''' </summary>
    Private Sub cbosourceporttype_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbosourceporttype.KeyPress
        e.Handled = True
    End Sub

End Class
