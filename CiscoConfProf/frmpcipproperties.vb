Imports System.Data.OleDb
''' <summary>
''' IPv4 properties dialog for the device named in modciscocp.deviceused. Values are loaded when the
''' form opens and written when OK is clicked.
''' </summary>
Public Class frmpcipproperties
    ''' <summary>
    ''' Right arrow jumps to the next octet wherever the caret is.
    ''' </summary>
    Private Sub txtstartipadd1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtstartipadd1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtstartipadd2.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Only digits and control characters such as Backspace reach the box. Every octet box with a
    ''' KeyPress handler uses this same filter.
    ''' </summary>
    Private Sub txtstartipadd1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtstartipadd1.KeyPress
        ' And does not short-circuit, so both Char tests always run; a key is dropped only when it
        ' is neither a digit nor a control character, so '.' and 'a' are dropped while '7' and
        ' Backspace pass.
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            ' Marking the key press as handled stops the character from being inserted, so
            ' TextChanged never sees it.
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' MaxLength is 3, so the range check only runs once the box is full. Val then lies between 0
    ''' and 999. "192" moves focus to the next box, while "300" shows the message and clears the
    ''' box. Clearing fires this handler again with length 0, which does nothing. One- and two-digit
    ''' octets are never range-checked here and need an arrow key or a click to move on.
    ''' </summary>
    Private Sub txtstartipadd1_TextChanged(sender As Object, e As System.EventArgs) Handles txtstartipadd1.TextChanged
        If Len(txtstartipadd1.Text) >= 3 Then
            If Val(txtstartipadd1.Text) >= 0 And Val(txtstartipadd1.Text) <= 255 Then
                txtstartipadd2.Focus()
            Else
                ' The message names 0-255, but only three-digit values from 256 to 999 can reach
                ' it.
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtstartipadd1.Text = ""
                ' Focus goes back to the cleared box so the octet can be retyped in place.
                txtstartipadd1.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Middle octet boxes handle both arrows, with Right going to the next box and Left to the
    ''' previous one. The first box of each address handles only Right and the fourth only Left, so
    ''' the arrows never leave the group of four.
    ''' </summary>
    Private Sub txtstartipadd2_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtstartipadd2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtstartipadd3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtstartipadd1.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Same digit-and-control filter as the first octet box, applied to the second octet.
    ''' </summary>
    Private Sub txtstartipadd2_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtstartipadd2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same three-character check as the first box, but a valid value moves focus to the third IP
    ''' box. For example "010" has Val 10 and advances, while "999" shows the message and is
    ''' cleared.
    ''' </summary>
    Private Sub txtstartipadd2_TextChanged(sender As Object, e As System.EventArgs) Handles txtstartipadd2.TextChanged
        If Len(txtstartipadd2.Text) >= 3 Then
            If Val(txtstartipadd2.Text) >= 0 And Val(txtstartipadd2.Text) <= 255 Then
                txtstartipadd3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtstartipadd2.Text = ""
                txtstartipadd2.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Arrow navigation for the third IP octet, between boxes two and four.
    ''' </summary>
    Private Sub txtstartipadd3_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtstartipadd3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtstartipadd4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtstartipadd2.Focus()
        End If
    End Sub
    Private Sub txtstartipadd3_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtstartipadd3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' A full, valid third octet advances to the fourth box, whose own TextChanged handler at the
    ''' end of the class follows different rules from these.
    ''' </summary>
    Private Sub txtstartipadd3_TextChanged(sender As Object, e As System.EventArgs) Handles txtstartipadd3.TextChanged
        If Len(txtstartipadd3.Text) >= 3 Then
            If Val(txtstartipadd3.Text) >= 0 And Val(txtstartipadd3.Text) <= 255 Then
                txtstartipadd4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtstartipadd3.Text = ""
                txtstartipadd3.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The fourth IP box handles only Left, because the address has no box after it; Right keeps
    ''' its normal caret movement inside the box.
    ''' </summary>
    Private Sub txtstartipadd4_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtstartipadd4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtstartipadd3.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Digits-only filter for the fourth octet. Its TextChanged handler is the one that derives the
    ''' default mask, not the shared range check.
    ''' </summary>
    Private Sub txtstartipadd4_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtstartipadd4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Runs each time the first mask box gains focus, whether by click, Tab or a Focus call. It
    ''' first sends focus back to the first blank IP box in left-to-right order, so the mask cannot
    ''' be reached while any IP octet is empty.
    ''' </summary>
    Private Sub txtsubnetmask1_GotFocus(sender As Object, e As System.EventArgs) Handles txtsubnetmask1.GotFocus
        If txtstartipadd1.Text = "" Then
            txtstartipadd1.Focus()
            MsgBox("invalid ip address,please check")
        ElseIf txtstartipadd2.Text = "" Then
            txtstartipadd2.Focus()
            MsgBox("invalid ip address,please check")
        ElseIf txtstartipadd3.Text = "" Then
            txtstartipadd3.Focus()
            MsgBox("invalid ip address,please check")
        ElseIf txtstartipadd4.Text = "" Then
            txtstartipadd4.Focus()
            MsgBox("invalid ip address,please check")
        Else
            ' The default mask is written only when all four mask boxes are empty, so a mask
            ' already typed or loaded is never replaced from here.
            If txtstartipadd4.Text <> "" And txtsubnetmask1.Text = "" And txtsubnetmask2.Text = "" And txtsubnetmask3.Text = "" And txtsubnetmask4.Text = "" Then
                Dim modstr, strarr() As String
                modstr = txtstartipadd1.Text
                strarr = Split(modstr, ".")
                ' The octet box holds digits only, so Split returns the whole text as strarr(0),
                ' and that string is converted to a number for these comparisons.
                If strarr(0) >= 0 And strarr(0) <= 127 Then
                    ' Assigning the Integer 255 to Text stores the string "255". That makes the
                    ' box three characters long, so txtsubnetmask1_TextChanged runs and moves
                    ' focus to the second mask box, while "0" is one character and moves nothing.
                    txtsubnetmask1.Text = 255
                    txtsubnetmask2.Text = 0
                    txtsubnetmask3.Text = 0
                    txtsubnetmask4.Text = 0
                ElseIf strarr(0) >= 128 And strarr(0) <= 191 Then
                    txtsubnetmask1.Text = 255
                    txtsubnetmask2.Text = 255
                    txtsubnetmask3.Text = 0
                    txtsubnetmask4.Text = 0
                ElseIf strarr(0) >= 192 And strarr(0) <= 223 Then
                    txtsubnetmask1.Text = 255
                    txtsubnetmask2.Text = 255
                    txtsubnetmask3.Text = 255
                    txtsubnetmask4.Text = 0
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' First mask box: only Right is handled, moving to the second mask box.
    ''' </summary>
    Private Sub txtsubnetmask1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtsubnetmask1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtsubnetmask2.Focus()
        End If
    End Sub
    Private Sub txtsubnetmask1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubnetmask1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Each mask octet is range-checked on its own in the same way as the IP octets. Nothing here
    ''' compares one mask octet with another.
    ''' </summary>
    Private Sub txtsubnetmask1_TextChanged(sender As Object, e As System.EventArgs) Handles txtsubnetmask1.TextChanged
        If Len(txtsubnetmask1.Text) >= 3 Then
            If Val(txtsubnetmask1.Text) >= 0 And Val(txtsubnetmask1.Text) <= 255 Then
                txtsubnetmask2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtsubnetmask1.Text = ""
                txtsubnetmask1.Focus()
            End If
        End If
    End Sub
    Private Sub txtsubnetmask2_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtsubnetmask2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtsubnetmask3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtsubnetmask1.Focus()
        End If
    End Sub
    Private Sub txtsubnetmask2_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubnetmask2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Example: "255" advances to the third mask box, while "256" is over 255, so the box is
    ''' cleared and keeps focus.
    ''' </summary>
    Private Sub txtsubnetmask2_TextChanged(sender As Object, e As System.EventArgs) Handles txtsubnetmask2.TextChanged
        If Len(txtsubnetmask2.Text) >= 3 Then
            If Val(txtsubnetmask2.Text) >= 0 And Val(txtsubnetmask2.Text) <= 255 Then
                txtsubnetmask3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtsubnetmask2.Text = ""
                txtsubnetmask2.Focus()
            End If
        End If
    End Sub
    Private Sub txtsubnetmask3_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtsubnetmask3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtsubnetmask4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtsubnetmask2.Focus()
        End If
    End Sub
    Private Sub txtsubnetmask3_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubnetmask3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    Private Sub txtsubnetmask3_TextChanged(sender As Object, e As System.EventArgs) Handles txtsubnetmask3.TextChanged
        If Len(txtsubnetmask3.Text) >= 3 Then
            If Val(txtsubnetmask3.Text) >= 0 And Val(txtsubnetmask3.Text) <= 255 Then
                txtsubnetmask4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtsubnetmask3.Text = ""
                txtsubnetmask3.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Last mask box: only Left is handled.
    ''' </summary>
    Private Sub txtsubnetmask4_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtsubnetmask4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtsubnetmask3.Focus()
        End If
    End Sub
    ''' <summary>
    ''' A full, valid fourth mask octet leaves the mask group and moves focus into the gateway
    ''' boxes.
    ''' </summary>
    Private Sub txtsubnetmask4_TextChanged(sender As Object, e As System.EventArgs) Handles txtsubnetmask4.TextChanged
        If Len(txtsubnetmask4.Text) >= 3 Then
            If Val(txtsubnetmask4.Text) >= 0 And Val(txtsubnetmask4.Text) <= 255 Then
                ' The focus chain continues from mask to gateway, gateway to preferred DNS, and
                ' preferred DNS to alternate DNS. The last alternate DNS box moves focus to OK.
                txtdefgate1.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtsubnetmask4.Text = ""
                txtsubnetmask4.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Gateway boxes use the same arrow, filter and range rules as the IP boxes. The gateway is
    ''' optional, because validation ignores it and a blank octet is saved as the UA marker.
    ''' </summary>
    Private Sub txtdefgate1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtdefgate1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtdefgate2.Focus()
        End If
    End Sub
    Private Sub txtdefgate1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtdefgate1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' A full, valid first gateway octet advances to the second box. A one- or two-digit octet such
    ''' as "10" stays put until the user moves on.
    ''' </summary>
    Private Sub txtdefgate1_TextChanged(sender As Object, e As System.EventArgs) Handles txtdefgate1.TextChanged
        If Len(txtdefgate1.Text) >= 3 Then
            If Val(txtdefgate1.Text) >= 0 And Val(txtdefgate1.Text) <= 255 Then
                txtdefgate2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtdefgate1.Text = ""
                txtdefgate1.Focus()
            End If
        End If
    End Sub
    Private Sub txtdefgate2_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtdefgate2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtdefgate3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtdefgate1.Focus()
        End If
    End Sub
    Private Sub txtdefgate2_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtdefgate2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    Private Sub txtdefgate2_TextChanged(sender As Object, e As System.EventArgs) Handles txtdefgate2.TextChanged
        If Len(txtdefgate2.Text) >= 3 Then
            If Val(txtdefgate2.Text) >= 0 And Val(txtdefgate2.Text) <= 255 Then
                txtdefgate3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtdefgate2.Text = ""
                txtdefgate2.Focus()
            End If
        End If
    End Sub
    Private Sub txtdefgate3_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtdefgate3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtdefgate4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtdefgate2.Focus()
        End If
    End Sub
    Private Sub txtdefgate3_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtdefgate3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    Private Sub txtdefgate3_TextChanged(sender As Object, e As System.EventArgs) Handles txtdefgate3.TextChanged
        If Len(txtdefgate3.Text) >= 3 Then
            If Val(txtdefgate3.Text) >= 0 And Val(txtdefgate3.Text) <= 255 Then
                txtdefgate4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtdefgate3.Text = ""
                txtdefgate3.Focus()
            End If
        End If
    End Sub
    Private Sub txtdefgate4_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtdefgate4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtdefgate3.Focus()
        End If
    End Sub
    Private Sub txtdefgate4_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtdefgate4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' The fourth gateway octet hands focus to the first preferred DNS box when it is valid.
    ''' </summary>
    Private Sub txtdefgate4_TextChanged(sender As Object, e As System.EventArgs) Handles txtdefgate4.TextChanged
        If Len(txtdefgate4.Text) >= 3 Then
            If Val(txtdefgate4.Text) >= 0 And Val(txtdefgate4.Text) <= 255 Then
                txtprefdns1.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtdefgate4.Text = ""
                txtdefgate4.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Preferred DNS boxes repeat the same navigation and filter. They are enabled by the manual
    ''' DNS and manual IP click handlers and disabled by the automatic ones.
    ''' </summary>
    Private Sub txtprefdns1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtprefdns1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtprefdns2.Focus()
        End If
    End Sub
    Private Sub txtprefdns1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtprefdns1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    Private Sub txtprefdns1_TextChanged(sender As Object, e As System.EventArgs) Handles txtprefdns1.TextChanged
        If Len(txtprefdns1.Text) >= 3 Then
            If Val(txtprefdns1.Text) >= 0 And Val(txtprefdns1.Text) <= 255 Then
                txtprefdns2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtprefdns1.Text = ""
                txtprefdns1.Focus()
            End If
        End If
    End Sub
    Private Sub txtprefdns2_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtprefdns2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtprefdns3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtprefdns1.Focus()
        End If
    End Sub
    Private Sub txtprefdns2_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtprefdns2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    Private Sub txtprefdns2_TextChanged(sender As Object, e As System.EventArgs) Handles txtprefdns2.TextChanged
        If Len(txtprefdns2.Text) >= 3 Then
            If Val(txtprefdns2.Text) >= 0 And Val(txtprefdns2.Text) <= 255 Then
                txtprefdns3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtprefdns2.Text = ""
                txtprefdns2.Focus()
            End If
        End If
    End Sub
    Private Sub txtprefdns3_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtprefdns3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtprefdns4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtprefdns2.Focus()
        End If
    End Sub
    Private Sub txtprefdns3_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtprefdns3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    Private Sub txtprefdns3_TextChanged(sender As Object, e As System.EventArgs) Handles txtprefdns3.TextChanged
        If Len(txtprefdns3.Text) >= 3 Then
            If Val(txtprefdns3.Text) >= 0 And Val(txtprefdns3.Text) <= 255 Then
                txtprefdns4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtprefdns3.Text = ""
                txtprefdns3.Focus()
            End If
        End If
    End Sub
    Private Sub txtprefdns4_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtprefdns4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtprefdns3.Focus()
        End If
    End Sub
    Private Sub txtprefdns4_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtprefdns4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' When valid, the last preferred DNS octet moves focus to the first alternate DNS box.
    ''' </summary>
    Private Sub txtprefdns4_TextChanged(sender As Object, e As System.EventArgs) Handles txtprefdns4.TextChanged
        If Len(txtprefdns4.Text) >= 3 Then
            If Val(txtprefdns4.Text) >= 0 And Val(txtprefdns4.Text) <= 255 Then
                txtaltdns1.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtprefdns4.Text = ""
                txtprefdns4.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Alternate DNS boxes follow the same rules. When manual DNS is saved, leaving any of them
    ''' blank stores the alternate DNS as UA.
    ''' </summary>
    Private Sub txtaltdns1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtaltdns1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtaltdns2.Focus()
        End If
    End Sub
    Private Sub txtaltdns1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtaltdns1.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    Private Sub txtaltdns1_TextChanged(sender As Object, e As System.EventArgs) Handles txtaltdns1.TextChanged
        If Len(txtaltdns1.Text) >= 3 Then
            If Val(txtaltdns1.Text) >= 0 And Val(txtaltdns1.Text) <= 255 Then
                txtaltdns2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtaltdns1.Text = ""
                txtaltdns1.Focus()
            End If
        End If
    End Sub
    Private Sub txtaltdns2_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtaltdns2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtaltdns3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtaltdns1.Focus()
        End If
    End Sub
    Private Sub txtaltdns2_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtaltdns2.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    Private Sub txtaltdns2_TextChanged(sender As Object, e As System.EventArgs) Handles txtaltdns2.TextChanged
        If Len(txtaltdns2.Text) >= 3 Then
            If Val(txtaltdns2.Text) >= 0 And Val(txtaltdns2.Text) <= 255 Then
                txtaltdns3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtaltdns2.Text = ""
                txtaltdns2.Focus()
            End If
        End If
    End Sub
    Private Sub txtaltdns3_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtaltdns3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtaltdns4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtaltdns2.Focus()
        End If
    End Sub
    Private Sub txtaltdns3_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtaltdns3.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    Private Sub txtaltdns3_TextChanged(sender As Object, e As System.EventArgs) Handles txtaltdns3.TextChanged
        If Len(txtaltdns3.Text) >= 3 Then
            If Val(txtaltdns3.Text) >= 0 And Val(txtaltdns3.Text) <= 255 Then
                txtaltdns4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtaltdns3.Text = ""
                txtaltdns3.Focus()
            End If
        End If
    End Sub
    Private Sub txtaltdns4_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtaltdns4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtaltdns3.Focus()
        End If
    End Sub
    Private Sub txtaltdns4_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtaltdns4.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' The fourth alternate DNS octet ends the focus chain on the OK button.
    ''' </summary>
    Private Sub txtaltdns4_TextChanged(sender As Object, e As System.EventArgs) Handles txtaltdns4.TextChanged
        If Len(txtaltdns4.Text) >= 3 Then
            If Val(txtaltdns4.Text) >= 0 And Val(txtaltdns4.Text) <= 255 Then
                butok.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255")
                txtaltdns4.Text = ""
                txtaltdns4.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' With manual addressing, a failed validation returns before anything is saved and the dialog
    ''' stays open. With automatic addressing only the stored row's ipautomatic flag is set.
    ''' </summary>
    Private Sub butok_Click(sender As System.Object, e As System.EventArgs) Handles butok.Click
        ' Only the manual IP option triggers validation and the full save of IP, mask, gateway and
        ' MAC. If neither IP option is checked, nothing IP-related is written.
        If optusefolloipadd.Checked = True Then
            ' validateipmaskdefgateway shows its own message on failure, so this method only
            ' returns. The form stays open, stored data is untouched, and the DNS save below is
            ' skipped as well.
            If validateipmaskdefgateway() = False Then
                Return
            Else
                saveipaddmaskanddefgateway()
            End If
        ElseIf optipaddautomatically.Checked = True Then
            ' This update changes only an existing pcipv4prop row for the device. When none
            ' exists, no row is affected and nothing is inserted. The rip table and the stored
            ' address columns are left as they were.
            Dim autocmd As New OleDbCommand("update pcipv4prop set ipautomatic=? where hostname=?", con)
            autocmd.Parameters.AddWithValue("@ipautomatic", True)
            autocmd.Parameters.AddWithValue("@hostname", modciscocp.deviceused)
            ' ExecuteNonQuery needs con to be open already, and nothing in this class opens or
            ' closes it.
            autocmd.ExecuteNonQuery()
        End If
        ' Automatic DNS saves nothing, so stored DNS values stay as they were.
        If optdnsserveraddauto.Checked = True Then
        ElseIf optusefollodnsserveradd.Checked = True Then
            ' This runs after the IP save. When the IP save has just inserted the device's row,
            ' this call finds that row and updates its DNS columns instead of inserting a second
            ' row.
            savednsserveraddress()
        End If
        ' Close is reached only after every chosen save has finished. An exception from any
        ' command propagates out of this handler before Close, leaving the dialog open.
        Close()
    End Sub
    Private Sub saveipaddmaskanddefgateway()
        ' ipautomatic stays False, because this path always stores a manual address.
        Dim inter, ipadd, maskadd, defgateway, platform, macaddr As String
        Dim ipautomatic As Boolean
        inter = ""
        ipautomatic = False
        ' The MAC address is rebuilt on every manual-address save from a fixed prefix plus the
        ' part returned by CreateMacAddr.
        macaddr = "00A0.c914."
        macaddr = macaddr + CreateMacAddr()
        Dim cmdobj As OleDbCommand
        Dim devindex As Integer
        ' devindex is the ref key of the rip table row. It is 0 when the device is not listed.
        devindex = functoret_devindex()
        'updating rip table
        platform = fetchdevplatform(modciscocp.deviceused)
        ' Only the "Wireless PC" and "PC" categories map to an interface. Any other category
        ' leaves inter empty, and the updates then match on an empty interface name.
        If platform = "Wireless PC" Then
            ' The interface name is used twice: as the int_name filter of the rip update and as
            ' the interfacetype column of pcipv4prop, which the load query also matches on.
            inter = "Wireless0"
        ElseIf platform = "PC" Then
            inter = "Ethernet0"
        End If
        ipadd = txtstartipadd1.Text + "." + txtstartipadd2.Text + "." + txtstartipadd3.Text + "." + txtstartipadd4.Text
        ' The mask is joined without a blank check, so boxes 255, 255, empty and 0 give
        ' "255.255..0".
        maskadd = txtsubnetmask1.Text + "." + txtsubnetmask2.Text + "." + txtsubnetmask3.Text + "." + txtsubnetmask4.Text
        ' A gateway with any blank octet is stored as "UA", the same marker the DNS save uses. On
        ' load that value has no dot, so the gateway boxes are left empty.
        If txtdefgate1.Text = "" Or txtdefgate2.Text = "" Or txtdefgate3.Text = "" Or txtdefgate4.Text = "" Then
            defgateway = "UA"
        Else
            defgateway = txtdefgate1.Text + "." + txtdefgate2.Text + "." + txtdefgate3.Text + "." + txtdefgate4.Text
        End If

        ' OLE DB binds ? markers by position, not by name. The AddWithValue calls must stay in the
        ' same order as the markers, and the "@" names are only labels.
        cmdobj = New OleDbCommand("UPDATE " + riptbl + " SET  ip  = ?, mask = ?,mac_addr=? where ref =? and int_name = ?", con)
        ' Only the rip row whose ref is devindex and whose int_name is inter is changed. If none
        ' matches, for example with devindex 0 for an unlisted device, the statement affects no
        ' rows and no rip row is created.
        cmdobj.Parameters.AddWithValue("@ip", ipadd)
        cmdobj.Parameters.AddWithValue("@mask", maskadd)
        cmdobj.Parameters.AddWithValue("@mac_addr", macaddr)
        cmdobj.Parameters.AddWithValue("@ref", devindex)
        cmdobj.Parameters.AddWithValue("@int_name", inter)
        cmdobj.ExecuteNonQuery()
        Dim pcobj As OleDbCommand
        'updating pcipproperties table
        pcobj = New OleDbCommand("select * from pcipv4prop where hostname=?", con)
        pcobj.Parameters.AddWithValue("@hostname", modciscocp.deviceused)
        Dim pcre As OleDbDataReader
        ' The reader is used only for HasRows, to choose between update and insert.
        pcre = pcobj.ExecuteReader
        ' pcipv4prop holds one row per hostname: the row is updated if present, otherwise
        ' inserted.
        If pcre.HasRows Then
            Dim updpccmd As OleDbCommand
            ' The reader's result is no longer needed, so it is closed before the next command
            ' runs on the same connection.
            pcre.Close()
            ' The update leaves pref_dns, alt_dns and dnsautomatic as stored, because
            ' savednsserveraddress writes those columns.
            updpccmd = New OleDbCommand("update pcipv4prop set interfacetype=?,ipadd=?,maskadd=?,defgateway=?,macaddr=?,ipautomatic=? where hostname=?", con)
            updpccmd.Parameters.AddWithValue("@interfacetype", inter)
            updpccmd.Parameters.AddWithValue("@ipadd", ipadd)
            updpccmd.Parameters.AddWithValue("@maskadd", maskadd)
            updpccmd.Parameters.AddWithValue("@defgateway", defgateway)
            updpccmd.Parameters.AddWithValue("@macaddr", macaddr)
            updpccmd.Parameters.AddWithValue("@ipautomatic", ipautomatic)
            updpccmd.Parameters.AddWithValue("@hostname", modciscocp.deviceused)
            updpccmd.ExecuteNonQuery()
        Else
            Dim insercmd As OleDbCommand
            pcre.Close()
            ' The column order here differs from the update above, with hostname fifth instead of
            ' last. Keep each parameter list in step with its own statement.
            insercmd = New OleDbCommand("insert into pcipv4prop(interfacetype,ipadd,maskadd,defgateway,hostname,macaddr,ipautomatic) values(?,?,?,?,?,?,?)", con)
            ' A newly inserted row has no DNS values until savednsserveraddress runs, which
            ' butok_Click does next when manual DNS is chosen.
            insercmd.Parameters.AddWithValue("@interfacetype", inter)
            insercmd.Parameters.AddWithValue("@ipadd", ipadd)
            insercmd.Parameters.AddWithValue("@maskadd", maskadd)
            insercmd.Parameters.AddWithValue("@defgateway", defgateway)
            insercmd.Parameters.AddWithValue("@hostname", modciscocp.deviceused)
            insercmd.Parameters.AddWithValue("@macaddr", macaddr)
            insercmd.Parameters.AddWithValue("@ipautomatic", ipautomatic)
            insercmd.ExecuteNonQuery()
        End If
        ' This runs after both tables are written, using the same address and mask strings.
        ip_router_populate_new(ipadd, maskadd)
    End Sub
    ''' <summary>
    ''' Returns the first column of the first matching device row, or 0 (the Integer default) when
    ''' there is no match.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        ' Looks the device up in the table named by rdevtble and reads its first column as the
        ' index.
        Dim rdev As OleDbCommand
        Dim res As OleDbDataReader
        ' The table name is joined into the SQL text, because only values can be bound as
        ' parameters, not identifiers. The device name itself is passed as a parameter.
        rdev = New OleDbCommand("SELECT * from " + rdevtble + " where dev_name = ? ", modciscocp.con)
        rdev.Parameters.AddWithValue("@dev_name", modciscocp.deviceused)
        res = rdev.ExecuteReader()
        If res.HasRows Then
            res.Read()
            ' The first column's value is converted to Integer on assignment to the function name.
            ' When several rows share the name, only the first one is read.
            functoret_devindex = res.Item(0)
        End If
        ' The reader is closed on both paths, so callers can run further commands on the
        ' connection.
        res.Close()
    End Function
    Private Sub savednsserveraddress()
        Dim prefdns, altdns, inter, platform As String
        Dim dnsautomatic As Boolean
        inter = ""
        ' dnsautomatic is always False here, because only the manual-DNS path calls this method.
        dnsautomatic = False
        ' Same platform-to-interface mapping as the IP save, so both saves write the same
        ' interfacetype for a device.
        platform = fetchdevplatform(modciscocp.deviceused)
        If platform = "Wireless PC" Then
            inter = "Wireless0"
        ElseIf platform = "PC" Then
            inter = "Ethernet0"
        End If
        If txtprefdns1.Text = "" Or txtprefdns2.Text = "" Or txtprefdns3.Text = "" Or txtprefdns4.Text = "" Then
            prefdns = "UA"
        Else
            prefdns = txtprefdns1.Text + "." + txtprefdns2.Text + "." + txtprefdns3.Text + "." + txtprefdns4.Text
        End If
        ' The alternate DNS is decided on its own, so a full preferred address with an empty
        ' alternate stores the address and "UA".
        If txtaltdns1.Text = "" Or txtaltdns2.Text = "" Or txtaltdns3.Text = "" Or txtaltdns4.Text = "" Then
            altdns = "UA"
        Else
            altdns = txtaltdns1.Text + "." + txtaltdns2.Text + "." + txtaltdns3.Text + "." + txtaltdns4.Text
        End If
        Dim pcobj As OleDbCommand
        pcobj = New OleDbCommand("select * from pcipv4prop where hostname=?", con)
        pcobj.Parameters.AddWithValue("@hostname", modciscocp.deviceused)
        Dim pcre As OleDbDataReader
        pcre = pcobj.ExecuteReader
        ' Same one-row-per-hostname upsert as the IP save: the row is updated if it exists,
        ' otherwise inserted.
        If pcre.HasRows Then
            Dim updpccmd As OleDbCommand
            pcre.Close()
            ' Only the DNS and interface columns are touched, so a stored IP, mask and gateway
            ' survive a DNS save.
            updpccmd = New OleDbCommand("update pcipv4prop set interfacetype=?,pref_dns=?,alt_dns=?,dnsautomatic=? where hostname=?", con)
            ' interfacetype is rewritten here too, which keeps the row matchable by fetchipv4prop,
            ' since that query filters on it.
            updpccmd.Parameters.AddWithValue("@interfacetype", inter)
            updpccmd.Parameters.AddWithValue("@pref_dns", prefdns)
            updpccmd.Parameters.AddWithValue("@alt_dns", altdns)
            updpccmd.Parameters.AddWithValue("@dnsautomatic", dnsautomatic)
            updpccmd.Parameters.AddWithValue("@hostname", modciscocp.deviceused)
            updpccmd.ExecuteNonQuery()
        Else
            Dim insercmd As OleDbCommand
            pcre.Close()
            ' A row created by this path carries no IP columns. They stay unset until the
            ' manual-address save fills them.
            insercmd = New OleDbCommand("insert into pcipv4prop(interfacetype,pref_dns,alt_dns,hostname,dnsautomatic) values(?,?,?,?,?)", con)
            ' Parameters follow this insert's own column list, with hostname fourth.
            insercmd.Parameters.AddWithValue("@interfacetype", inter)
            insercmd.Parameters.AddWithValue("@pref_dns", prefdns)
            insercmd.Parameters.AddWithValue("@alt_dns", altdns)
            insercmd.Parameters.AddWithValue("@hostname", modciscocp.deviceused)
            insercmd.Parameters.AddWithValue("@dnsautomatic", dnsautomatic)
            insercmd.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Returns the Dev_cat of the named device, or "" when no device matches.
    ''' </summary>
    Private Function fetchdevplatform(ByVal devname As String) As String
        ' Reads the device category from the Device table. Callers compare the result with exact
        ' strings.
        Dim cmdobj As OleDbCommand
        fetchdevplatform = ""
        ' Device_Name is bound as a parameter, so names containing quotes need no escaping.
        cmdobj = New OleDbCommand("select Dev_cat from Device where Device_Name =?", con)
        cmdobj.Parameters.AddWithValue("@Device_Name", devname)
        Dim res As OleDbDataReader
        res = cmdobj.ExecuteReader()
        If res.HasRows = True Then
            res.Read()
            ' Item(0) is converted to String on assignment, and only the first matching device row
            ' is read.
            fetchdevplatform = res.Item(0)
        End If
        res.Close()
        ' fetchdevplatform already holds the result, so this Return hands back that value, which
        ' is "" when nothing matched.
        Return fetchdevplatform
    End Function
    ''' <summary>
    ''' Only the four IP boxes are required, and the mask and gateway are not checked here. Returns
    ''' True unless an IP box is blank.
    ''' </summary>
    Private Function validateipmaskdefgateway() As Boolean
        Dim ipadd As String
        ' The result starts as True, so the function returns True whenever all four IP boxes have
        ' text.
        validateipmaskdefgateway = True
        ' Or evaluates every box. Example: boxes 192, empty, 1 and 1 show the message and return
        ' False, which makes butok_Click return without saving.
        If txtstartipadd1.Text = "" Or txtstartipadd2.Text = "" Or txtstartipadd3.Text = "" Or txtstartipadd4.Text = "" Then
            MsgBox("Please enter the valid ip address")
            Return False
        Else
            ipadd = txtstartipadd1.Text + "." + txtstartipadd2.Text + "." + txtstartipadd3.Text + "." + txtstartipadd4.Text
        End If
    End Function
    ''' <summary>
    ''' Cancel writes nothing. Values changed in the boxes are discarded, because only butok_Click
    ''' saves.
    ''' </summary>
    Private Sub butcancel_Click(sender As System.Object, e As System.EventArgs) Handles butcancel.Click
        Close()
        Dispose(False)
    End Sub
    Private Sub frmpcipproperties_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Stored values are loaded during Load, so the boxes and option buttons are set before the
        ' user works with the dialog.
        fetchipv4prop()
    End Sub
    Private Sub fetchipv4prop()
        Dim interface1, maskadd, altdns, prefdns, defgate, pcipadd, platform As String
        Dim dnsautomatic, ipautomatic As Boolean
        Dim pccmd As OleDbCommand
        interface1 = ""
        ' maskadd starts as a one-character string with no dot, so when no row is read, dispipmask
        ' leaves the mask boxes untouched.
        maskadd = "'"
        ' dnsautomatic is not assigned here and starts at the Boolean default False. With no row,
        ' both flags are False and the automatic options are chosen below.
        ipautomatic = False
        pcipadd = ""
        defgate = ""
        prefdns = ""
        altdns = ""
        ' The interface derived from the category must match the stored interfacetype for the row
        ' to be found.
        platform = fetchdevplatform(modciscocp.deviceused)
        If platform = "Wireless PC" Then
            interface1 = "Wireless0"
        ElseIf platform = "PC" Then
            interface1 = "Ethernet0"
        End If
        ' A row is found only when its interfacetype matches the interface derived from the
        ' current platform. Both saves, by contrast, look rows up by hostname alone.
        pccmd = New OleDbCommand("select * from pcipv4prop where hostname=? and interfacetype=?", con)
        pccmd.Parameters.AddWithValue("@hostname", modciscocp.deviceused)
        pccmd.Parameters.AddWithValue("@interfacetype", interface1)
        Dim pcre As OleDbDataReader
        pcre = pccmd.ExecuteReader
        If pcre.HasRows Then
            ' Only the first matching row is read.
            pcre.Read()
            ' Columns are read by ordinal: 2 IP, 3 mask, 4 gateway, 5 preferred DNS, 6 alternate
            ' DNS, 7 ipautomatic, 8 dnsautomatic. Reordering the table's columns changes which
            ' value lands in which variable.
            pcipadd = pcre.Item(2).ToString()
            maskadd = pcre.Item(3).ToString()
            defgate = pcre.Item(4).ToString()
            prefdns = pcre.Item(5).ToString()
            altdns = pcre.Item(6).ToString()
            ' Item(7) and Item(8) are converted to Boolean on assignment.
            ipautomatic = pcre.Item(7)
            dnsautomatic = pcre.Item(8)
        End If
        pcre.Close()
        ' The boxes are filled only for stored manual settings. An automatic row leaves them as
        ' they are.
        If ipautomatic = False Then
            ' dispipadd fills the boxes only for a value that contains a dot. The empty string
            ' from a DNS-only row leaves them as they are.
            dispipadd(pcipadd)
            ' This must run after dispipadd. Filling the fourth IP box fires
            ' txtstartipadd4_TextChanged, which writes a class default mask, and the stored mask
            ' then overwrites it.
            dispipmask(maskadd)
            ' A stored gateway of "UA" has no dot, so the gateway boxes stay empty.
            dispipdefgate(defgate)
        End If
        If dnsautomatic = False Then
            ' Preferred and alternate DNS are shown according to dnsautomatic alone, whatever the
            ' IP flag is.
            dispprefdns(prefdns)
            dispaltdns(altdns)
        End If
        ' A row with ipautomatic False but no stored IP, or no row at all, is shown as automatic.
        ' enabledisipaddctls then clears the boxes just filled above, DNS included.
        If ipautomatic = False Then
            If pcipadd = "" Then
                ' Example: a row inserted only by savednsserveraddress has no IP, so pcipadd is ""
                ' and the dialog opens in automatic mode.
                optipaddautomatically.Checked = True
                optdnsserveraddauto.Checked = True
                enabledisipaddctls()
            Else
                ' A stored manual IP selects both manual options, and the DNS boxes keep what
                ' dispprefdns and dispaltdns just wrote.
                optusefolloipadd.Checked = True
                optusefollodnsserveradd.Checked = True
                endisctlsfor_usefollowingipadd()
            End If
        ElseIf ipautomatic = True Then
            optipaddautomatically.Checked = True
            optdnsserveraddauto.Checked = True
            ' The manual options are unchecked by hand, for the reason given above the option
            ' click handlers.
            optusefolloipadd.Checked = False
            optusefollodnsserveradd.Checked = False
            enabledisipaddctls()
        End If
    End Sub
    ''' <summary>
    ''' Manual IP means manual DNS, so the automatic DNS option is disabled while these boxes are
    ''' enabled.
    ''' </summary>
    Private Sub endisctlsfor_usefollowingipadd()
        'disabling dnsserveraddress automatically radiobutton controls here
        optdnsserveraddauto.Enabled = False
        'enable the ipaddress controls
        txtstartipadd1.Enabled = True
        txtstartipadd2.Enabled = True
        txtstartipadd3.Enabled = True
        txtstartipadd4.Enabled = True
        txtsubnetmask1.Enabled = True
        txtsubnetmask2.Enabled = True
        txtsubnetmask3.Enabled = True
        txtsubnetmask4.Enabled = True
        txtdefgate1.Enabled = True
        txtdefgate2.Enabled = True
        txtdefgate3.Enabled = True
        txtdefgate4.Enabled = True
        ' Only the IP, mask and gateway boxes and labels are enabled here. The DNS boxes are left
        ' in whatever state they already have.
        lblstartipaddress.Enabled = True
        lblsubnetmask.Enabled = True
        lbldefgateway.Enabled = True
    End Sub
    Private Sub dispaltdns(ByVal aldns As String)
        Dim strarr() As String
        strarr = Split(aldns, ".")
        If UBound(strarr) > 0 Then
            txtaltdns1.Text = strarr(0)
            txtaltdns2.Text = strarr(1)
            txtaltdns3.Text = strarr(2)
            txtaltdns4.Text = strarr(3)
        End If
    End Sub
    Private Sub dispipadd(ByVal pcipadd As String)
        Dim strarr() As String
        strarr = Split(pcipadd, ".")
        If UBound(strarr) > 0 Then
            txtstartipadd1.Text = strarr(0)
            txtstartipadd2.Text = strarr(1)
            txtstartipadd3.Text = strarr(2)
            txtstartipadd4.Text = strarr(3)
        End If
    End Sub
    Private Sub dispipmask(ByVal pcmaskadd As String)
        Dim strarr() As String
        strarr = Split(pcmaskadd, ".")
        If UBound(strarr) > 0 Then
            txtsubnetmask1.Text = strarr(0)
            txtsubnetmask2.Text = strarr(1)
            txtsubnetmask3.Text = strarr(2)
            txtsubnetmask4.Text = strarr(3)
        End If
    End Sub
    Private Sub dispipdefgate(ByVal defgate As String)
        Dim strarr() As String
        strarr = Split(defgate, ".")
        ' Same dot test as the other display helpers, so a "UA" stored for a partial gateway
        ' leaves the boxes empty.
        If UBound(strarr) > 0 Then
            txtdefgate1.Text = strarr(0)
            txtdefgate2.Text = strarr(1)
            txtdefgate3.Text = strarr(2)
            txtdefgate4.Text = strarr(3)
        End If
    End Sub
    Private Sub dispprefdns(ByVal prdns As String)
        Dim strarr() As String
        strarr = Split(prdns, ".")
        ' A preferred DNS stored as "UA" is not shown, so reopening the dialog shows empty
        ' preferred boxes.
        If UBound(strarr) > 0 Then
            txtprefdns1.Text = strarr(0)
            txtprefdns2.Text = strarr(1)
            txtprefdns3.Text = strarr(2)
            txtprefdns4.Text = strarr(3)
        End If
    End Sub
    ''' <summary>
    ''' Each radio button sits in its own panel, so Windows Forms does not group them. Checking one
    ''' never unchecks another by itself, so these click handlers keep each pair exclusive by hand.
    ''' </summary>
    Private Sub optdnsserveraddauto_Click(sender As System.Object, e As System.EventArgs) Handles optdnsserveraddauto.Click
        ' All eight DNS boxes are disabled and emptied, so switching back to manual DNS starts
        ' from blank boxes.
        txtprefdns1.Enabled = False
        txtprefdns1.Text = ""
        txtprefdns2.Enabled = False
        txtprefdns2.Text = ""
        txtprefdns3.Enabled = False
        txtprefdns3.Text = ""
        txtprefdns4.Enabled = False
        txtprefdns4.Text = ""
        txtaltdns1.Enabled = False
        txtaltdns1.Text = ""
        txtaltdns2.Enabled = False
        txtaltdns2.Text = ""
        txtaltdns3.Enabled = False
        txtaltdns3.Text = ""
        txtaltdns4.Enabled = False
        txtaltdns4.Text = ""
        lblprefdnsserver.Enabled = False
        lblaltdnsserver.Enabled = False
        If optusefollodnsserveradd.Checked = True Then
            optusefollodnsserveradd.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Enables the DNS boxes without clearing them.
    ''' </summary>
    Private Sub optusefollodnsserveradd_Click(sender As System.Object, e As System.EventArgs) Handles optusefollodnsserveradd.Click
        ' These boxes are re-enabled whether or not the manual IP option is chosen.
        txtprefdns1.Enabled = True
        txtprefdns2.Enabled = True
        txtprefdns3.Enabled = True
        txtprefdns4.Enabled = True
        txtaltdns1.Enabled = True
        txtaltdns2.Enabled = True
        txtaltdns3.Enabled = True
        txtaltdns4.Enabled = True
        lblprefdnsserver.Enabled = True
        lblaltdnsserver.Enabled = True
        If optdnsserveraddauto.Checked = True Then
            optdnsserveraddauto.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Automatic IP forces automatic DNS and clears and disables every IP and DNS box.
    ''' </summary>
    Private Sub optipaddautomatically_Click(sender As System.Object, e As System.EventArgs) Handles optipaddautomatically.Click
        ' Unchecking manual IP by hand keeps the IP pair exclusive.
        optusefolloipadd.Checked = False
        ' Re-enables the automatic DNS option, which optusefolloipadd_Click and
        ' endisctlsfor_usefollowingipadd disable.
        optdnsserveraddauto.Enabled = True
        If optdnsserveraddauto.Checked = False Then
            ' Setting Checked in code does not raise this button's Click event, so
            ' optdnsserveraddauto_Click does not run. The DNS boxes are cleared by
            ' enabledisipaddctls below instead.
            optdnsserveraddauto.Checked = True
        End If
        optusefollodnsserveradd.Checked = False
        enabledisipaddctls()
    End Sub
    ''' <summary>
    ''' Clears the boxes as well as disabling them, so switching to automatic loses any typed or
    ''' loaded values.
    ''' </summary>
    Private Sub enabledisipaddctls()
        'disabling ipaddress controls here
        txtstartipadd1.Enabled = False
        txtstartipadd1.Text = ""
        txtstartipadd2.Enabled = False
        txtstartipadd2.Text = ""
        txtstartipadd3.Enabled = False
        txtstartipadd3.Text = ""
        ' Each box is disabled before its text is cleared. For txtstartipadd4 this order matters,
        ' because its TextChanged handler does nothing while the box is disabled, so clearing it
        ' shows no message.
        txtstartipadd4.Enabled = False
        txtstartipadd4.Text = ""
        ' Clearing a mask box fires its TextChanged with length 0, which does nothing.
        txtsubnetmask1.Enabled = False
        txtsubnetmask1.Text = ""
        txtsubnetmask2.Enabled = False
        txtsubnetmask2.Text = ""
        txtsubnetmask3.Enabled = False
        txtsubnetmask3.Text = ""
        txtsubnetmask4.Enabled = False
        txtsubnetmask4.Text = ""
        txtdefgate1.Enabled = False
        txtdefgate1.Text = ""
        txtdefgate2.Enabled = False
        txtdefgate2.Text = ""
        txtdefgate3.Enabled = False
        txtdefgate3.Text = ""
        txtdefgate4.Enabled = False
        txtdefgate4.Text = ""
        lblstartipaddress.Enabled = False
        lblsubnetmask.Enabled = False
        lbldefgateway.Enabled = False
        ' The DNS boxes are cleared here too, so choosing automatic IP leaves both address groups
        ' blank and disabled.
        txtprefdns1.Enabled = False
        txtprefdns1.Text = ""
        txtprefdns2.Enabled = False
        txtprefdns2.Text = ""
        txtprefdns3.Enabled = False
        txtprefdns3.Text = ""
        txtprefdns4.Enabled = False
        txtprefdns4.Text = ""
        txtaltdns1.Enabled = False
        txtaltdns1.Text = ""
        txtaltdns2.Enabled = False
        txtaltdns2.Text = ""
        txtaltdns3.Enabled = False
        txtaltdns3.Text = ""
        txtaltdns4.Enabled = False
        txtaltdns4.Text = ""
        lblprefdnsserver.Enabled = False
        lblaltdnsserver.Enabled = False
    End Sub
    ''' <summary>
    ''' Manual IP forces manual DNS and disables the automatic DNS option. Existing box text is
    ''' kept.
    ''' </summary>
    Private Sub optusefolloipadd_Click(sender As System.Object, e As System.EventArgs) Handles optusefolloipadd.Click
        ' Unchecking the automatic options by hand keeps both pairs exclusive, and disabling
        ' automatic DNS ties manual IP to manual DNS.
        optipaddautomatically.Checked = False
        optdnsserveraddauto.Checked = False
        optdnsserveraddauto.Enabled = False
        If optusefollodnsserveradd.Checked = False Then
            ' As in the automatic handler, setting Checked here does not raise
            ' optusefollodnsserveradd_Click, so the DNS boxes are enabled directly below.
            optusefollodnsserveradd.Checked = True
        End If
        txtstartipadd1.Enabled = True
        txtstartipadd2.Enabled = True
        txtstartipadd3.Enabled = True
        txtstartipadd4.Enabled = True
        txtsubnetmask1.Enabled = True
        txtsubnetmask2.Enabled = True
        txtsubnetmask3.Enabled = True
        txtsubnetmask4.Enabled = True
        txtdefgate1.Enabled = True
        txtdefgate2.Enabled = True
        txtdefgate3.Enabled = True
        txtdefgate4.Enabled = True
        lblstartipaddress.Enabled = True
        lblsubnetmask.Enabled = True
        lbldefgateway.Enabled = True
        ' Unlike endisctlsfor_usefollowingipadd, this handler also enables the DNS boxes and
        ' labels.
        txtprefdns1.Enabled = True
        txtprefdns2.Enabled = True
        txtprefdns3.Enabled = True
        txtprefdns4.Enabled = True
        txtaltdns1.Enabled = True
        txtaltdns2.Enabled = True
        txtaltdns3.Enabled = True
        txtaltdns4.Enabled = True
        lblprefdnsserver.Enabled = True
        lblaltdnsserver.Enabled = True
    End Sub
    ''' <summary>
    ''' Unlike the other octet boxes, this one has no 0-255 check and no auto-advance. Every change
    ''' re-derives the class default mask from the first octet, using the same ranges as
    ''' txtsubnetmask1_GotFocus. While the box is enabled, a blank octet in any of the four boxes
    ''' shows the message and keeps focus here.
    ''' </summary>
    Private Sub txtstartipadd4_TextChanged(sender As Object, e As System.EventArgs) Handles txtstartipadd4.TextChanged
        Dim modstr As String
        ' The text of a disabled box can only change from code, as in enabledisipaddctls, and such
        ' a change is ignored here.
        If Not txtstartipadd4.Enabled Then
        ElseIf txtstartipadd1.Text = "" Or txtstartipadd2.Text = "" Or txtstartipadd3.Text = "" Or txtstartipadd4.Text = "" Then
            MsgBox("invalid ip address,please check")
            txtstartipadd4.Focus()
        Else
            If txtstartipadd4.Text <> "" Then
                Dim strarr() As String
                modstr = txtstartipadd1.Text
                strarr = Split(modstr, ".")
                If strarr(0) >= 0 And strarr(0) <= 127 Then
                    ' Writing "255" makes the first mask box three characters long, so
                    ' txtsubnetmask1_TextChanged runs and moves focus to the second mask box. Each
                    ' further 255 written below moves focus on again.
                    txtsubnetmask1.Text = 255
                    txtsubnetmask2.Text = 0
                    txtsubnetmask3.Text = 0
                    txtsubnetmask4.Text = 0
                ElseIf strarr(0) >= 128 And strarr(0) <= 191 Then
                    txtsubnetmask1.Text = 255
                    txtsubnetmask2.Text = 255
                    txtsubnetmask3.Text = 0
                    txtsubnetmask4.Text = 0
                ElseIf strarr(0) >= 192 And strarr(0) <= 223 Then
                    txtsubnetmask1.Text = 255
                    txtsubnetmask2.Text = 255
                    txtsubnetmask3.Text = 255
                    txtsubnetmask4.Text = 0
                End If
            End If
        End If
    End Sub
End Class
