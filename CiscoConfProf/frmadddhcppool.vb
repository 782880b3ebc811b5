''' <summary>
''' Collects one DHCP address pool in groups of four one-octet text boxes plus name, domain and
''' lease fields, then sends it as router configuration commands and scores each value against
''' stored lab answers. Each octet box accepts only digits, moves on by itself once three digits
''' hold a value from 0 to 255, and arrow keys step between boxes. The last box of each group leads
''' into the next group. In edit mode Load reads the saved pool from the database and splits each
''' dotted address into its boxes. The OK button validates the fields in a fixed order, then
''' update_dhcptable issues the commands one by one and calls checkforuserans after most of them,
''' which can mark the lab as passed.
''' </summary>
Public Class frmadddhcppool
    ''' <summary>
    ''' Mode flag passed to the constructor and read by Load: "e" loads the saved pool for editing,
    ''' while "a" and any other value leave the fields empty.
    ''' </summary>
    Dim strtmptext As String

    ''' <summary>
    ''' The flag is stored only after InitializeComponent has built the controls; no database work
    ''' happens until Load reads the flag.
    ''' </summary>
    Public Sub New(ByVal strtemptext As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        strtmptext = strtemptext
    End Sub
    ''' <summary>
    ''' Returns True only when the whole string is one or more ASCII letters or digits; the ^ and $
    ''' anchors with + make an empty string fail, so "ab1" passes and "ab-1" fails.
    ''' </summary>
    Private Function IsAlphaNum(ByVal strInputText As String) As Boolean
        Dim AddressPattern As String
        Dim blnmatch As Boolean
        blnmatch = False
        AddressPattern = "^[a-zA-Z0-9]+$"

        If System.Text.RegularExpressions.Regex.IsMatch(strInputText, AddressPattern) = True Then
            'Address syntax is ok
            blnmatch = True
        Else
            'Address syntax is not ok
            blnmatch = False
        End If
        Return blnmatch
    End Function
    ''' <summary>
    ''' Same anchored check limited to ASCII letters, so "abc" passes and "abc1" or an empty string
    ''' fails.
    ''' </summary>
    Private Function IsAlphabet(ByVal strinputtext As String) As Boolean
        Dim AddressPattern As String
        Dim blnmatch As Boolean
        blnmatch = False
        AddressPattern = "^[a-zA-Z]+$"

        If System.Text.RegularExpressions.Regex.IsMatch(strinputtext, AddressPattern) = True Then
            'Address syntax is ok
            blnmatch = True
        Else
            'Address syntax is not ok
            blnmatch = False
        End If
        Return blnmatch
    End Function
    ''' <summary>
    ''' Anchored digits-only check: "042" passes, while "4.2", "-4" and empty fail. VB looks up
    ''' names in class members before the runtime library, so an unqualified IsNumeric call inside
    ''' this class reaches this method and not the Visual Basic function.
    ''' </summary>
    Private Function Isnumeric(ByVal strinputtext As String) As Boolean
        Dim AddressPattern As String
        Dim blnmatch As Boolean
        blnmatch = False
        AddressPattern = "^[0-9]+$"

        If System.Text.RegularExpressions.Regex.IsMatch(strinputtext, AddressPattern) = True Then
            'Address syntax is ok
            blnmatch = True
        Else
            'Address syntax is not ok
            blnmatch = False
        End If
        Return blnmatch
    End Function
    ''' <summary>
    ''' Closes without validating or sending anything; the FormClosing handler still runs.
    ''' </summary>
    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Right arrow jumps to the next octet box wherever the caret sits in this one. The first box
    ''' of each group handles only Right because nothing comes before it in the group.
    ''' </summary>
    Private Sub txtnet1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtnet1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtnet2.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Every key that is neither a digit nor a control character is cancelled, so the box stays
    ''' digits-only and Backspace still works. A typed dot is swallowed, so the user moves between
    ''' octets by arrow, mouse or auto-advance. Every octet box below repeats this filter.
    ''' </summary>
    Private Sub txtnet1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtnet1.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Validation starts only at three characters, so one- and two-digit octets such as "10" stay
    ''' in place and the user moves on by arrow or mouse. Every octet box repeats this handler and
    ''' changes only the box it checks and the box it moves to.
    ''' </summary>
    Private Sub txtnet1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtnet1.TextChanged
        If Len(txtnet1.Text) >= 3 Then
            ' Val reads the digits as a number, so "192" moves focus on and "256" or "999" takes
            ' the error branch. TextChanged also runs when the load routines set Text, so loaded
            ' three-digit octets get the same check.
            If Val(txtnet1.Text) >= 0 And Val(txtnet1.Text) <= 255 Then
                txtnet2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                ' Clearing the box raises TextChanged again with an empty string. That string is
                ' under three characters and does nothing, so the handler does not loop.
                txtnet1.Text = ""
                txtnet1.Focus()
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Middle boxes handle both arrows and move one box right or left within the same group.
    ''' </summary>
    Private Sub txtnet2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtnet2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtnet3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtnet1.Focus()
        End If
    End Sub
    Private Sub txtnet2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtnet2.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then e.Handled = True
    End Sub
    Private Sub txtnet2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtnet2.TextChanged
        If Len(txtnet2.Text) >= 3 Then
            If Val(txtnet2.Text) >= 0 And Val(txtnet2.Text) <= 255 Then
                txtnet3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtnet2.Text = ""
                txtnet2.Focus()
                Exit Sub
            End If
        End If
    End Sub
    Private Sub txtnet3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtnet3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtnet4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtnet2.Focus()
        End If
    End Sub
    Private Sub txtnet3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtnet3.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then e.Handled = True
    End Sub
    Private Sub txtnet3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtnet3.TextChanged
        If Len(txtnet3.Text) >= 3 Then
            If Val(txtnet3.Text) >= 0 And Val(txtnet3.Text) <= 255 Then
                txtnet4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtnet3.Text = ""
                txtnet3.Focus()
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Right from the last network octet moves into the first mask box and raises its GotFocus
    ''' handler, the same as the auto-advance below.
    ''' </summary>
    Private Sub txtnet4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtnet4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtnet3.Focus()
        ElseIf e.KeyCode = Keys.Right Then
            txtsubmask1.Focus()
        End If
    End Sub
    Private Sub txtnet4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtnet4.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then e.Handled = True
    End Sub
    Private Sub txtnet4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtnet4.TextChanged
        If Len(txtnet4.Text) >= 3 Then
            If Val(txtnet4.Text) >= 0 And Val(txtnet4.Text) <= 255 Then
                ' Moving into txtsubmask1 triggers its GotFocus handler, which fills an empty mask
                ' with the class default.
                txtsubmask1.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtnet4.Text = ""
                txtnet4.Focus()
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs every time focus enters the first mask field, whether by Right arrow, by mouse or by
    ''' auto-advance from txtnet4. It fills an empty mask with the class default and keeps a typed
    ''' or loaded one. If a network octet is blank, focus goes back to that octet instead.
    ''' </summary>
    Private Sub txtsubmask1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsubmask1.GotFocus
        Dim strarrserverip() As String
        Dim stripadd As String
        ' The octets are checked left to right, so only the first blank one is focused and
        ' reported. Focus moves before the message box appears.
        If txtnet1.Text = "" Then
            txtnet1.Focus()
            MsgBox("invalid ip address,please check", , "CYDEVEX")
        ElseIf txtnet2.Text = "" Then
            txtnet2.Focus()
            MsgBox("invalid ip address,please check", , "CYDEVEX")
        ElseIf txtnet3.Text = "" Then
            txtnet3.Focus()
            MsgBox("invalid ip address,please check", , "CYDEVEX")
        ElseIf txtnet4.Text = "" Then
            txtnet4.Focus()
            MsgBox("invalid ip address,please check", , "CYDEVEX")
        Else
            ' Any non-empty mask box blocks the default. A partly typed mask, with two boxes
            ' holding 255 and two blank, is left for the user to finish.
            If txtnet1.Text <> "" And txtsubmask1.Text = "" And txtsubmask2.Text = "" And txtsubmask3.Text = "" And txtsubmask4.Text = "" Then
                stripadd = txtnet1.Text
                ' txtnet1 holds only digits, so splitting on "." gives one element: the whole
                ' first octet.
                strarrserverip = Split(stripadd, ".")
                ' The string element is turned into a number for each comparison; "10" falls in 0
                ' to 127 and gives 255.0.0.0.
                If strarrserverip(0) >= 0 And strarrserverip(0) <= 127 Then
                    txtsubmask1.Text = "255"
                    txtsubmask2.Text = "0"
                    txtsubmask3.Text = "0"
                    txtsubmask4.Text = "0"
                ElseIf strarrserverip(0) >= 128 And strarrserverip(0) <= 191 Then
                    txtsubmask1.Text = "255"
                    txtsubmask2.Text = "255"
                    txtsubmask3.Text = "0"
                    txtsubmask4.Text = "0"
                ElseIf strarrserverip(0) >= 192 And strarrserverip(0) <= 223 Then
                    txtsubmask1.Text = "255"
                    txtsubmask2.Text = "255"
                    txtsubmask3.Text = "255"
                    txtsubmask4.Text = "0"
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' The mask boxes repeat the network group's arrow pattern. Left from the first mask box is not
    ''' handled, so that arrow only moves the caret.
    ''' </summary>
    Private Sub txtsubmask1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubmask1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtsubmask2.Focus()
        End If
    End Sub
    Private Sub txtsubmask1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubmask1.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Same three-digit rule from 0 to 255 as the network octets. Filling all four mask boxes with
    ''' three-digit values carries focus on into the start-address group.
    ''' </summary>
    Private Sub txtsubmask1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsubmask1.TextChanged
        If Len(txtsubmask1.Text) >= 3 Then
            If Val(txtsubmask1.Text) >= 0 And Val(txtsubmask1.Text) <= 255 Then
                txtsubmask2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtsubmask1.Text = ""
                txtsubmask1.Focus()
                Exit Sub
            End If
        End If
    End Sub
    Private Sub txtsubmask2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubmask2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtsubmask3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtsubmask1.Focus()
        End If
    End Sub
    Private Sub txtsubmask2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubmask2.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then e.Handled = True
    End Sub
    Private Sub txtsubmask2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsubmask2.TextChanged
        If Len(txtsubmask2.Text) >= 3 Then
            If Val(txtsubmask2.Text) >= 0 And Val(txtsubmask2.Text) <= 255 Then
                txtsubmask3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtsubmask2.Text = ""
                txtsubmask2.Focus()
                Exit Sub
            End If
        End If
    End Sub
    Private Sub txtsubmask3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubmask3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtsubmask4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtsubmask2.Focus()
        End If
    End Sub
    Private Sub txtsubmask3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubmask3.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then e.Handled = True
    End Sub
    Private Sub txtsubmask3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsubmask3.TextChanged
        If Len(txtsubmask3.Text) >= 3 Then
            If Val(txtsubmask3.Text) >= 0 And Val(txtsubmask3.Text) <= 255 Then
                txtsubmask4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtsubmask3.Text = ""
                txtsubmask3.Focus()
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' The last mask box handles only Left; Right moves the caret and does not leave the group.
    ''' </summary>
    Private Sub txtsubmask4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtsubmask4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtsubmask3.Focus()
        End If
    End Sub
    Private Sub txtsubmask4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtsubmask4.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then e.Handled = True
    End Sub
    Private Sub txtsubmask4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsubmask4.TextChanged
        If Len(txtsubmask4.Text) >= 3 Then
            If Val(txtsubmask4.Text) >= 0 And Val(txtsubmask4.Text) <= 255 Then
                ' After the fourth mask octet, auto-advance jumps to the first start-address box.
                txtstartip1.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtsubmask4.Text = ""
                txtsubmask4.Focus()
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Start-address group: same key filter, arrows and three-digit rule as the groups above.
    ''' </summary>
    Private Sub txtstartip1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtstartip1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtstartip2.Focus()
        End If
    End Sub
    Private Sub txtstartip1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtstartip1.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then e.Handled = True
    End Sub
    Private Sub txtstartip1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtstartip1.TextChanged
        If Len(txtstartip1.Text) >= 3 Then
            If Val(txtstartip1.Text) >= 0 And Val(txtstartip1.Text) <= 255 Then
                txtstartip2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtstartip1.Text = ""
                txtstartip1.Focus()
                Exit Sub
            End If
        End If
    End Sub
    Private Sub txtstartip2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtstartip2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtstartip3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtstartip1.Focus()
        End If
    End Sub
    Private Sub txtstartip2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtstartip2.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then e.Handled = True
    End Sub
    Private Sub txtstartip2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtstartip2.TextChanged
        If Len(txtstartip2.Text) >= 3 Then
            If Val(txtstartip2.Text) >= 0 And Val(txtstartip2.Text) <= 255 Then
                txtstartip3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtstartip2.Text = ""
                txtstartip2.Focus()
                Exit Sub
            End If
        End If
    End Sub
    Private Sub txtstartip3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtstartip3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtstartip4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtstartip2.Focus()
        End If
    End Sub
    Private Sub txtstartip3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtstartip3.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then e.Handled = True
    End Sub
    Private Sub txtstartip3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtstartip3.TextChanged
        If Len(txtstartip3.Text) >= 3 Then
            If Val(txtstartip3.Text) >= 0 And Val(txtstartip3.Text) <= 255 Then
                txtstartip4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtstartip3.Text = ""
                txtstartip3.Focus()
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Last start-address box: only Left is handled, and its auto-advance leads into the
    ''' end-address group.
    ''' </summary>
    Private Sub txtstartip4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtstartip4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtstartip3.Focus()
        End If
    End Sub
    Private Sub txtstartip4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtstartip4.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then e.Handled = True
    End Sub
    Private Sub txtstartip4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtstartip4.TextChanged
        If Len(txtstartip4.Text) >= 3 Then
            If Val(txtstartip4.Text) >= 0 And Val(txtstartip4.Text) <= 255 Then
                txtendip1.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtstartip4.Text = ""
                txtstartip4.Focus()
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' End-address group, same pattern; its fourth box moves on to the DNS server boxes.
    ''' </summary>
    Private Sub txtendip1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtendip1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtendip2.Focus()
        End If
    End Sub
    Private Sub txtendip1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtendip1.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then e.Handled = True
    End Sub
    Private Sub txtendip1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtendip1.TextChanged
        If Len(txtendip1.Text) >= 3 Then
            If Val(txtendip1.Text) >= 0 And Val(txtendip1.Text) <= 255 Then
                txtendip2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtendip1.Text = ""
                txtendip1.Focus()
                Exit Sub
            End If
        End If
    End Sub
    Private Sub txtendip2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtendip2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtendip3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtendip1.Focus()
        End If
    End Sub
    Private Sub txtendip2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtendip2.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then e.Handled = True
    End Sub
    Private Sub txtendip2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtendip2.TextChanged
        If Len(txtendip2.Text) >= 3 Then
            If Val(txtendip2.Text) >= 0 And Val(txtendip2.Text) <= 255 Then
                txtendip3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtendip2.Text = ""
                txtendip2.Focus()
                Exit Sub
            End If
        End If
    End Sub
    Private Sub txtendip3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtendip3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtendip4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtendip2.Focus()
        End If
    End Sub
    Private Sub txtendip3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtendip3.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then e.Handled = True
    End Sub
    Private Sub txtendip3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtendip3.TextChanged
        If Len(txtendip3.Text) >= 3 Then
            If Val(txtendip3.Text) >= 0 And Val(txtendip3.Text) <= 255 Then
                txtendip4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtendip3.Text = ""
                txtendip3.Focus()
                Exit Sub
            End If
        End If
    End Sub
    Private Sub txtendip4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtendip4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtendip3.Focus()
        End If
    End Sub
    Private Sub txtendip4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtendip4.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then e.Handled = True
    End Sub
    Private Sub txtendip4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtendip4.TextChanged
        If Len(txtendip4.Text) >= 3 Then
            If Val(txtendip4.Text) >= 0 And Val(txtendip4.Text) <= 255 Then
                ' Focus passes into the DNS server group. The full chain is network, mask, start,
                ' end, DNS, default router, then domain name.
                txtdnsserv1.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtendip4.Text = ""
                txtendip4.Focus()
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' DNS server group, same pattern; its fourth box moves on to the default router group.
    ''' </summary>
    Private Sub txtdnsserv1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdnsserv1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtdnsserv2.Focus()
        End If
    End Sub
    Private Sub txtdnsserv1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdnsserv1.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then e.Handled = True
    End Sub
    Private Sub txtdnsserv1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdnsserv1.TextChanged
        If Len(txtdnsserv1.Text) >= 3 Then
            If Val(txtdnsserv1.Text) >= 0 And Val(txtdnsserv1.Text) <= 255 Then
                txtdnsserv2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtdnsserv1.Text = ""
                txtdnsserv1.Focus()
                Exit Sub
            End If
        End If
    End Sub
    Private Sub txtdnsserv2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdnsserv2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtdnsserv3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtdnsserv1.Focus()
        End If
    End Sub
    Private Sub txtdnsserv2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdnsserv2.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then e.Handled = True
    End Sub
    Private Sub txtdnsserv2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdnsserv2.TextChanged
        If Len(txtdnsserv2.Text) >= 3 Then
            If Val(txtdnsserv2.Text) >= 0 And Val(txtdnsserv2.Text) <= 255 Then
                txtdnsserv3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtdnsserv2.Text = ""
                txtdnsserv2.Focus()
                Exit Sub
            End If
        End If
    End Sub
    Private Sub txtdnsserv3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdnsserv3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtdnsserv4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtdnsserv2.Focus()
        End If
    End Sub
    Private Sub txtdnsserv3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdnsserv3.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then e.Handled = True
    End Sub
    Private Sub txtdnsserv3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdnsserv3.TextChanged
        If Len(txtdnsserv3.Text) >= 3 Then
            If Val(txtdnsserv3.Text) >= 0 And Val(txtdnsserv3.Text) <= 255 Then
                txtdnsserv4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtdnsserv3.Text = ""
                txtdnsserv3.Focus()
                Exit Sub
            End If
        End If
    End Sub
    Private Sub txtdnsserv4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdnsserv4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtdnsserv3.Focus()
        End If
    End Sub
    Private Sub txtdnsserv4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdnsserv4.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then e.Handled = True
    End Sub
    Private Sub txtdnsserv4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdnsserv4.TextChanged
        If Len(txtdnsserv4.Text) >= 3 Then
            If Val(txtdnsserv4.Text) >= 0 And Val(txtdnsserv4.Text) <= 255 Then
                txtdef1.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtdnsserv4.Text = ""
                txtdnsserv4.Focus()
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Default router group, same pattern; its fourth box ends the octet chain.
    ''' </summary>
    Private Sub txtdef1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdef1.KeyDown
        If e.KeyCode = Keys.Right Then
            txtdef2.Focus()
        End If
    End Sub
    Private Sub txtdef1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdef1.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then e.Handled = True
    End Sub
    Private Sub txtdef1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdef1.TextChanged
        If Len(txtdef1.Text) >= 3 Then
            If Val(txtdef1.Text) >= 0 And Val(txtdef1.Text) <= 255 Then
                txtdef2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtdef1.Text = ""
                txtdef1.Focus()
                Exit Sub
            End If
        End If
    End Sub
    Private Sub txtdef2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdef2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtdef3.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtdef1.Focus()
        End If
    End Sub
    Private Sub txtdef2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdef2.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then e.Handled = True
    End Sub
    Private Sub txtdef2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdef2.TextChanged
        If Len(txtdef2.Text) >= 3 Then
            If Val(txtdef2.Text) >= 0 And Val(txtdef2.Text) <= 255 Then
                txtdef3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtdef2.Text = ""
                txtdef2.Focus()
                Exit Sub
            End If
        End If
    End Sub
    Private Sub txtdef3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdef3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtdef4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtdef2.Focus()
        End If
    End Sub
    Private Sub txtdef3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdef3.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then e.Handled = True
    End Sub
    Private Sub txtdef3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdef3.TextChanged
        If Len(txtdef3.Text) >= 3 Then
            If Val(txtdef3.Text) >= 0 And Val(txtdef3.Text) <= 255 Then
                txtdef4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtdef3.Text = ""
                txtdef3.Focus()
                Exit Sub
            End If
        End If
    End Sub
    Private Sub txtdef4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtdef4.KeyDown
        If e.KeyCode = Keys.Left Then
            txtdef3.Focus()
        End If
    End Sub
    Private Sub txtdef4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdef4.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then e.Handled = True
    End Sub
    Private Sub txtdef4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdef4.TextChanged
        If Len(txtdef4.Text) >= 3 Then
            If Val(txtdef4.Text) >= 0 And Val(txtdef4.Text) <= 255 Then
                ' Auto-advance ends at the free-text domain name box, which has no key filter in
                ' this class.
                txtdomainname.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", , "CYDEVEX")
                txtdef4.Text = ""
                txtdef4.Focus()
                Exit Sub
            End If
        End If
    End Sub

    Private Sub frmadddhcppool_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = e.Cancel
        Dim CloseReason As System.Windows.Forms.CloseReason = e.CloseReason
        ' Only a close with reason UserClosing resets blnbutendis; other reasons, such as Windows
        ' shutdown, leave it unchanged. The local Cancel copy is never written back, so this
        ' handler does not stop the close.
        If CloseReason = System.Windows.Forms.CloseReason.UserClosing Then
            blnbutendis = False
        End If
    End Sub

    Private Sub frmadddhcppool_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' "a" does nothing and "e" loads the saved pool; any other string also does nothing.
        If strtmptext = "a" Then
        ElseIf strtmptext = "e" Then
            fetch_dhcptableinfo()
        End If
    End Sub
    ''' <summary>
    ''' Loads a saved pool for the current device in two steps. The first column of the device-table
    ''' row gives a reference key, and dhcp_info_tbl is then searched for that key, skipping rows
    ''' whose next_hop_dev is 'UA'. Only the first matching row is used.
    ''' </summary>
    Private Sub fetch_dhcptableinfo()
        Dim cmdrdev As OleDb.OleDbCommand
        Dim dradmindb As OleDb.OleDbDataReader
        Dim tmpref As Integer
        Dim dhcpserver, dhcpdnsserver, strsubmask, dhcpname As String
        ' The table name in rdevtble is joined into the SQL text, while the device name goes
        ' through the ? placeholder. OleDb binds placeholders by position, so "@dev_name" is only
        ' a label, and If() sends an empty string when deviceused is Nothing.
        cmdrdev = New OleDb.OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmdrdev.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        dradmindb = cmdrdev.ExecuteReader
        ' If there is no device row, tmpref stays 0 and the second query searches for ref 0.
        If dradmindb.HasRows = True Then
            dradmindb.Read()
            tmpref = dradmindb.Item(0)
        End If
        dradmindb.Close()
        ' tmpref is an Integer, so joining it into the SQL adds only a number.
        cmdrdev = New OleDb.OleDbCommand("select * from dhcp_info_tbl where ref=" & tmpref & " and next_hop_dev<>'UA'", con)
        dradmindb = cmdrdev.ExecuteReader
        If dradmindb.HasRows = True Then
            dradmindb.Read()
            dhcpname = dradmindb.Item(0)
            ' A pool name of "UA" leaves every field empty, as in add mode.
            If dhcpname <> "UA" Then
                txtdhcppoolname.Text = dradmindb.Item(0)
                ' Column order as read here: 0 pool name, 1 network address, 2 mask, 3 DNS server,
                ' 4 default router, 5 domain name, 6 lease.
                txtdomainname.Text = dradmindb.Item(5)
                txtdays.Text = dradmindb.Item(6)

                dhcpserver = dradmindb.Item(1)
                ' Setting the network boxes fires their TextChanged handlers, so three-digit
                ' octets are range-checked and may move focus while they load.
                dispserveradd(dhcpserver)
                strsubmask = dradmindb.Item(2)
                dispsubnetmask(strsubmask)
                dhcpdnsserver = dradmindb.Item(3)

                dispdnsserveadd(dhcpdnsserver)
                dispdefrouteadd(dradmindb.Item(4))
            End If
        End If
        dradmindb.Close()
    End Sub
    Private Sub dispdhcp_endipadd(ByVal endipadd As String)
        Dim strarrserverip() As String
        Dim stripadd As String
        stripadd = ""
        strarrserverip = Split(endipadd, ".")
        If UBound(strarrserverip) > 0 Then
            txtendip1.Text = strarrserverip(0)
            txtendip2.Text = strarrserverip(1)
            txtendip3.Text = strarrserverip(2)
            txtendip4.Text = strarrserverip(3)

        End If
    End Sub
    ''' <summary>
    ''' Same split, filling the start-address boxes.
    ''' </summary>
    Private Sub dispdhcp_startipadd(ByVal startipadd As String)
        Dim strarrserverip() As String
        Dim stripadd As String
        stripadd = ""
        strarrserverip = Split(startipadd, ".")
        If UBound(strarrserverip) > 0 Then
            txtstartip1.Text = strarrserverip(0)
            txtstartip2.Text = strarrserverip(1)
            txtstartip3.Text = strarrserverip(2)
            txtstartip4.Text = strarrserverip(3)
        End If
    End Sub
    ''' <summary>
    ''' Same split, filling the DNS server boxes; fetch_dhcptableinfo passes it column 3.
    ''' </summary>
    Private Sub dispdnsserveadd(ByVal strdnsserv As String)
        Dim strarrserverip() As String
        Dim stripadd As String
        stripadd = ""
        strarrserverip = Split(strdnsserv, ".")
        If UBound(strarrserverip) > 0 Then
            txtdnsserv1.Text = strarrserverip(0)
            txtdnsserv2.Text = strarrserverip(1)
            txtdnsserv3.Text = strarrserverip(2)
            txtdnsserv4.Text = strarrserverip(3)
        End If
    End Sub
    ''' <summary>
    ''' Same split, filling the default router boxes; it receives column 4 straight from the reader.
    ''' </summary>
    Private Sub dispdefrouteadd(ByVal strdefroute As String)
        Dim strarrserverip() As String
        Dim stripadd As String
        stripadd = ""
        strarrserverip = Split(strdefroute, ".")
        If UBound(strarrserverip) > 0 Then
            txtdef1.Text = strarrserverip(0)
            txtdef2.Text = strarrserverip(1)
            txtdef3.Text = strarrserverip(2)
            txtdef4.Text = strarrserverip(3)
        End If
    End Sub
    ''' <summary>
    ''' Same split, filling the network boxes; it receives column 1.
    ''' </summary>
    Private Sub dispserveradd(ByVal servip As String)
        Dim stripadd As String
        Dim strarrserverip() As String
        stripadd = ""
        strarrserverip = Split(servip, ".")
        If UBound(strarrserverip) > 0 Then
            txtnet1.Text = strarrserverip(0)
            txtnet2.Text = strarrserverip(1)
            txtnet3.Text = strarrserverip(2)
            txtnet4.Text = strarrserverip(3)
        End If
    End Sub
    ''' <summary>
    ''' Same split, filling the mask boxes from column 2. All four mask boxes are set, so a later
    ''' visit to the first mask box keeps the loaded mask and does not apply the class default.
    ''' </summary>
    Private Sub dispsubnetmask(ByVal submaskadd As String)
        Dim stripadd As String
        Dim strarrserverip() As String
        stripadd = ""
        strarrserverip = Split(submaskadd, ".")
        If UBound(strarrserverip) > 0 Then
            txtsubmask1.Text = strarrserverip(0)
            txtsubmask2.Text = strarrserverip(1)
            txtsubmask3.Text = strarrserverip(2)
            txtsubmask4.Text = strarrserverip(3)
        End If
    End Sub

    ''' <summary>
    ''' Validation runs in a fixed order and stops at the first failure, focusing the field that
    ''' failed: lease, pool name, network, mask, DNS server, default router, then domain name. The
    ''' start and end address boxes are not checked here.
    ''' </summary>
    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        ' A blank lease is allowed and later means no lease command is sent. A non-blank lease
        ' must be a whole number from 1 to 31.
        If txtdays.Text <> "" Then
            If condtocheck_numeric_leasetime(txtdays.Text) = False Then
                MsgBox("Please enter valid lease time,Numeric only", , "CYDEVEX")
                txtdays.Focus()
                Exit Sub
            End If
        End If
        ' A blank name gets its own message before the character check, which would also reject
        ' it.
        If txtdhcppoolname.Text = "" Then
            MsgBox("please enter the pool name", , "CYDEVEX")
            txtdhcppoolname.Focus()
            Exit Sub
        End If
        ' Pool names may hold only ASCII letters and digits, up to 40 characters; "pool1" passes
        ' and "pool_1" fails.
        If condfor_poolname(txtdhcppoolname.Text) = False Then
            MsgBox("Enter valid pool name,up to 40 characters", , "CYDEVEX")
            txtdhcppoolname.Focus()
            Exit Sub
        End If

        ' Only emptiness is tested here; each octet's range was checked when it reached three
        ' digits.
        If txtnet1.Text = "" Or txtnet2.Text = "" Or txtnet3.Text = "" Or txtnet4.Text = "" Then
            MsgBox("Enter the dhcp pool network address", , "CYDEVEX")
            txtnet1.Focus()
            Exit Sub
        End If
        If txtsubmask1.Text = "" Or txtsubmask2.Text = "" Or txtsubmask3.Text = "" Or txtsubmask4.Text = "" Then
            MsgBox("Enter the mask address", , "CYDEVEX")
            txtsubmask1.Focus()
            Exit Sub
        End If
        If txtdnsserv1.Text = "" Or txtdnsserv2.Text = "" Or txtdnsserv3.Text = "" Or txtdnsserv4.Text = "" Then
            MsgBox("Enter the DNS server address", , "CYDEVEX")
            txtdnsserv1.Focus()
            Exit Sub
        End If
        If txtdef1.Text = "" Or txtdef2.Text = "" Or txtdef3.Text = "" Or txtdef4.Text = "" Then
            MsgBox("Enter the default router ipaddress", , "CYDEVEX")
            txtdef1.Focus()
            Exit Sub
        End If
        ' An empty domain name fails this check, so a domain is needed even though no blank test
        ' comes before it.
        If condfor_domainname(txtdomainname.Text) = False Then
            MsgBox("Enter the vald domain name", , "CYDEVEX")
            txtdomainname.Focus()
            Exit Sub
        End If

        ' Every check has passed; update_dhcptable sends the commands and closes the form itself
        ' unless a response stops it.
        update_dhcptable()
    End Sub
    ''' <summary>
    ''' Turns the form into router configuration commands. For each command it sets prompt and
    ''' query_rec, calls multicmdlevelcheck2, and then passes the value to checkforuserans so
    ''' matching lab answers are marked. The global commands run with prompt "(config)#", and the
    ''' pool sub-commands run only after prompt changes to "(config-dhcp)#".
    ''' </summary>
    Private Sub update_dhcptable()
        Dim cmdrdev As OleDb.OleDbCommand
        Dim dradmindb As OleDb.OleDbDataReader
        Dim tmpref As Integer
        Dim tmplease As Integer
        Dim dhcpname As String = "server"
        Dim dnsserve, domname, strdefaultrouter, igname, networkip, subnetmask, startip, endip As String
        ' Same device lookup as fetch_dhcptableinfo; the key goes into tmpref.
        cmdrdev = New OleDb.OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmdrdev.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        dradmindb = cmdrdev.ExecuteReader
        If dradmindb.HasRows = True Then
            dradmindb.Read()
            tmpref = dradmindb.Item(0)
        End If
        dradmindb.Close()
        networkip = txtnet1.Text & "." & txtnet2.Text & "." & txtnet3.Text & "." & txtnet4.Text
        subnetmask = txtsubmask1.Text & "." & txtsubmask2.Text & "." & txtsubmask3.Text & "." & txtsubmask4.Text
        startip = txtstartip1.Text & "." & txtstartip2.Text & "." & txtstartip3.Text & "." & txtstartip4.Text
        endip = txtendip1.Text & "." & txtendip2.Text & "." & txtendip3.Text & "." & txtendip4.Text
        dnsserve = txtdnsserv1.Text & "." & txtdnsserv2.Text & "." & txtdnsserv3.Text & "." & txtdnsserv4.Text
        strdefaultrouter = txtdef1.Text & "." & txtdef2.Text & "." & txtdef3.Text & "." & txtdef4.Text
        ' A blank lease becomes 0, which later skips the lease command. Otherwise CInt gets text
        ' that butok_Click has already limited to 1 through 31.
        If txtdays.Text = "" Then
            tmplease = 0
        Else
            tmplease = CInt(txtdays.Text)
        End If
        domname = txtdomainname.Text
        ' "service dhcp" goes out at the global prompt and is not scored, since checkforuserans is
        ' not called for it.
        prompt = "(config)#"
        query_rec = "service dhcp"
        multicmdlevelcheck2()
        ' The pool name goes out as typed, and checkforuserans compares it with the stored answers
        ' ignoring case.
        query_rec = "ip dhcp pool " & txtdhcppoolname.Text
        multicmdlevelcheck2()
        checkforuserans(txtdhcppoolname.Text)
        ' The commands from here on are pool sub-commands, so prompt changes before network is
        ' sent.
        prompt = "(config-dhcp)#"
        query_rec = "network " & networkip & " " & subnetmask
        multicmdlevelcheck2()
        checkforuserans(networkip & "#" & subnetmask)
        query_rec = "domain-name " & domname
        multicmdlevelcheck2()
        checkforuserans(domname)
        query_rec = "dns-server " & dnsserve
        multicmdlevelcheck2()
        checkforuserans(dnsserve)
        ' response is checked only after the DNS server and default router commands. Any text
        ' other than empty or "nill" is shown, and the method returns before the form closes;
        ' commands already sent stay sent.
        If response <> "nill" And response <> "" Then
            MsgBox(response)
            Exit Sub
        End If
        query_rec = "default-router " & strdefaultrouter
        multicmdlevelcheck2()
        checkforuserans(strdefaultrouter)
        ' Same stop for the default router command; stopping here also skips the lease command.
        If response <> "nill" And response <> "" Then
            MsgBox(response)
            Exit Sub
        End If
        ' The lease command is sent and scored only for a lease from 1 to 31; for 7 it sends
        ' "lease 7" and scores "7".
        If Not tmplease = 0 Then
            query_rec = "lease " & CStr(tmplease)
            multicmdlevelcheck2()
            checkforuserans(CStr(tmplease))
        End If
        ' The form closes only when every step above has run without a response stop.
        Me.Close()

    End Sub
    ''' <summary>
    ''' Marks the stored answers for the current lab and device whose value matches the user's
    ''' value, then checks whether all of them are now marked. In each row, column 1 is the device
    ''' name and column 3 the expected value.
    ''' </summary>
    Private Sub checkforuserans(ByVal tmpuservalue As String)
        ' The flag is reset on every call, so it is True afterwards only if this call is the one
        ' that marked the lab passed.
        gblnlabsuccess = False
        Dim cmdanskey1 As OleDb.OleDbCommand
        Dim cmdrcorans As OleDb.OleDbCommand
        Dim dranskey1 As OleDb.OleDbDataReader
        Dim tmpcorans, tmpdevname, tmpcmdname, tmpcmdvalue As String
        ' The lab index is joined into the SQL text, while the device name is bound through the ?
        ' placeholder.
        cmdanskey1 = New OleDb.OleDbCommand("select * from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmdanskey1.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dranskey1 = cmdanskey1.ExecuteReader
        While dranskey1.Read
            tmpdevname = dranskey1.Item(1)
            tmpcmdname = dranskey1.Item(2)
            tmpcmdvalue = dranskey1.Item(3)
            tmpcorans = dranskey1.Item(5)
            If tmpdevname = deviceused Then
                ' UCase on both sides makes "Pool1" match "POOL1".
                If UCase(tmpuservalue) = UCase(tmpcmdvalue) Then
                    ' The update marks every row whose corans column equals the matched column-3
                    ' value, so several rows with that value are marked at once.
                    cmdrcorans = New OleDb.OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=" & gintlabind & " and devname=? and corans=?", con)
                    cmdrcorans.Parameters.AddWithValue("@devname", If(deviceused, ""))
                    cmdrcorans.Parameters.AddWithValue("@corans", If(tmpcmdvalue, ""))
                    cmdrcorans.ExecuteNonQuery()
                    ' After each mark the rows are counted again; once every row for this lab and
                    ' device is marked, the pass is recorded.
                    If checkfor_corans() = True Then
                        update_labanswerstable()
                    End If

                End If
            End If
        End While
        dranskey1.Close()
    End Sub
    ''' <summary>
    ''' Records the lab as passed for the current device only once. If labsuccess is already true,
    ''' nothing is written and gblnlabsuccess stays False from the reset in checkforuserans.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim bblnlabsuccess As Boolean
        Dim cmd1 As OleDb.OleDbCommand
        Dim dr1 As OleDb.OleDbDataReader
        cmd1 = New OleDb.OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd1.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dr1 = cmd1.ExecuteReader
        If dr1.HasRows = True Then
            dr1.Read()
            bblnlabsuccess = dr1.Item(0)
        End If
        dr1.Close()
        ' A missing row also leaves bblnlabsuccess False, so the flag is still raised and the
        ' update runs, matching no row.
        If bblnlabsuccess = False Then
            gblnlabsuccess = True
            cmd1 = New OleDb.OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=" & gintlabind & " and devname=?", con)
            cmd1.Parameters.AddWithValue("@devname", If(deviceused, ""))
            cmd1.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Returns True when the count of answer rows for this lab and device equals the count already
    ''' marked: 5 of 5 gives True and 4 of 5 gives False. With no rows both counts are 0 and the
    ''' result is True, but checkforuserans calls this only right after marking a row.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim dbr As OleDb.OleDbDataReader
        Dim s1, s2 As Integer
        cmd = New OleDb.OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dbr = cmd.ExecuteReader()
        dbr.Read()
        s1 = dbr.Item(0)
        dbr.Close()
        cmd = New OleDb.OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=" & gintlabind & " and userans = yes and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dbr = cmd.ExecuteReader
        dbr.Read()
        s2 = dbr.Item(0)
        dbr.Close()
        If s1 = s2 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Accepts up to 40 characters drawn from ASCII letters, digits and the dot; "lab.local" passes
    ''' and "my-lab.local" stops at the hyphen. Each pass checks the first character of tmpcmdval1
    ''' and then drops it, so every character is checked once, in order.
    ''' </summary>
    Private Function condfor_domainname(ByVal strdomainname As String) As Boolean
        Dim tmpvar As Integer
        Dim bvalid As Boolean = True
        Dim decval As Boolean
        Dim schar As String
        Dim tmpcmdval1 As String = strdomainname
        ' An empty string skips the loop and leaves decval False, so an empty name is rejected.
        For i = 1 To Len(strdomainname)
            schar = Microsoft.VisualBasic.Left(tmpcmdval1, 1)
            tmpvar = Asc(schar)
            ' 48-57 are the digits, 65-90 uppercase letters, 97-122 lowercase letters and 46 the
            ' dot.
            If (tmpvar >= 48 And tmpvar <= 57) Or (tmpvar >= 65 And tmpvar <= 90) Or (tmpvar >= 97 And tmpvar <= 122) Or tmpvar = 46 Then
                decval = True
            Else
                decval = False
                Exit For
            End If
            tmpcmdval1 = Microsoft.VisualBasic.Right(tmpcmdval1, Len(tmpcmdval1) - 1)
        Next
        ' bvalid is reset here, so the result depends only on the length limit and the character
        ' scan.
        bvalid = False
        ' Length is measured on the original string, so a 41-character name made of valid
        ' characters still fails.
        If Len(strdomainname) <= 40 And decval = True Then
            bvalid = True
        End If
        Return bvalid
    End Function
    ''' <summary>
    ''' Same scan as condfor_domainname without the dot, so pool names are 1 to 40 letters and
    ''' digits. An empty name fails because decval starts False.
    ''' </summary>
    Private Function condfor_poolname(ByVal strpoolname As String) As Boolean
        Dim tmpvar As Integer
        Dim bvalid As Boolean = True
        Dim decval As Boolean
        Dim schar, tmpcmdval1 As String
        tmpcmdval1 = strpoolname
        For i = 1 To Len(strpoolname)
            schar = Microsoft.VisualBasic.Left(tmpcmdval1, 1)
            tmpvar = Asc(schar)
            If (tmpvar >= 48 And tmpvar <= 57) Or (tmpvar >= 65 And tmpvar <= 90) Or (tmpvar >= 97 And tmpvar <= 122) Then
                decval = True
            Else
                decval = False
                Exit For
            End If
            tmpcmdval1 = Microsoft.VisualBasic.Right(tmpcmdval1, Len(tmpcmdval1) - 1)
        Next
        bvalid = False
        If Len(strpoolname) <= 40 And decval = True Then
            bvalid = True
        End If
        Return bvalid
    End Function

    ''' <summary>
    ''' Returns True only for digit-only text with a value from 1 to 31, such as "7" or "31". "0",
    ''' "32", "7d" and empty return False, because blnretval keeps its default False when a test
    ''' fails.
    ''' </summary>
    Private Function condtocheck_numeric_leasetime(ByVal cmdval As String) As Boolean
        Dim bflgvalid As Boolean = False
        Dim blnretval As Boolean
        If cmdval <> "" Then
            Dim bnumeric As Boolean
            bnumeric = condtocheck_numeric(cmdval)
            If bnumeric = True Then
                bflgvalid = False
                ' cmdval is a String, and comparing it with integers turns it into a number, so
                ' "07" counts as 7.
                If cmdval >= 1 And cmdval <= 31 Then
                    bflgvalid = True
                End If
                blnretval = bflgvalid
            End If
        End If
        Return blnretval
    End Function

    ''' <summary>
    ''' True only when the string is non-empty and every character is an ASCII digit; the first
    ''' other character ends the loop with False. An empty string skips the loop and returns the
    ''' initial False.
    ''' </summary>
    Private Function condtocheck_numeric(ByVal cmdval As String) As Boolean
        Dim tmpvar As Integer
        Dim bvalid As Boolean = False
        Dim schar As String
        Dim tmpcmdval1 As String = cmdval
        For i = 1 To Len(cmdval)
            schar = Microsoft.VisualBasic.Left(tmpcmdval1, 1)
            tmpvar = Asc(schar)
            If tmpvar >= 48 And tmpvar <= 57 Then
                bvalid = True
            Else
                bvalid = False
                Exit For
            End If
            tmpcmdval1 = Microsoft.VisualBasic.Right(tmpcmdval1, Len(tmpcmdval1) - 1)
        Next
        Return bvalid
    End Function
End Class
