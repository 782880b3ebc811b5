' Lets the user pick a device command from a list, builds the full command text with an optional
' port or DLCI suffix, and shows the result in a text box. The device indicator dev_used_ind
' decides which list is loaded and which port control is shown. After each run the command is
' checked against the expected answers stored for the current lab and device. When every expected
' answer for the device is marked as given, the lab is flagged as successful in a second table.
Option Explicit On

Imports System.Data.OleDb

Public Class frmiosshowcommands

    ''' <summary>
    ''' Only a close started by the user clears blnisfrunning; closes for any other reason leave the
    ''' flag as it was.
    ''' </summary>
    Private Sub frmiosshowcommands_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Select Case e.CloseReason

            Case Windows.Forms.CloseReason.UserClosing

                blnisfrunning = False

        End Select

    End Sub

    ''' <summary>
    ''' The list is filled once on load, so dev_used_ind must already be set before the form opens.
    ''' The port controls start hidden until a command that needs them is chosen.
    ''' </summary>
    Private Sub fromiosshowcommands_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Call fillshowcmdsin_combobox()

        lblportnum.Visible = False
        txtportnumber.Visible = False
        cbointport.Visible = False

    End Sub
    ''' <summary>
    ''' Clears the list first, so calling this again does not add duplicate entries.
    ''' </summary>
    Private Sub fillshowcmdsin_combobox()

        'procedure to fill commands in combobox

        cboshowcmd.Items.Clear()

        ' Indicator 1 loads the long list and indicator 2 the short one. Any other value leaves
        ' the list empty, so the button can only report that no command is selected.
        If dev_used_ind = 1 Then

            cboshowcmd.Items.Add("show version")
            cboshowcmd.Items.Add("show running-config")
            cboshowcmd.Items.Add("show startup-config")
            cboshowcmd.Items.Add("show flash")
            cboshowcmd.Items.Add("show interfaces")
            cboshowcmd.Items.Add("show interfaces serial")
            cboshowcmd.Items.Add("show interfaces ethernet")
            cboshowcmd.Items.Add("show interfaces fastethernet")
            cboshowcmd.Items.Add("show interfaces loopback")
            cboshowcmd.Items.Add("show protocols")
            cboshowcmd.Items.Add("show cdp interface")
            cboshowcmd.Items.Add("show cdp neighbors")
            cboshowcmd.Items.Add("show cdp traffic")
            cboshowcmd.Items.Add("show hosts")
            cboshowcmd.Items.Add("show access-list")
            cboshowcmd.Items.Add("show sessions")
            cboshowcmd.Items.Add("clear arp")
            cboshowcmd.Items.Add("copy running-config startup-config")
            cboshowcmd.Items.Add("show clock")
            cboshowcmd.Items.Add("show banner")
            cboshowcmd.Items.Add("show compress")
            cboshowcmd.Items.Add("show arp")
            cboshowcmd.Items.Add("show users")
            cboshowcmd.Items.Add("show ip protocols")
            cboshowcmd.Items.Add("show ip route")
            cboshowcmd.Items.Add("show ip arp")
            cboshowcmd.Items.Add("show ip nat translations")
            cboshowcmd.Items.Add("show ip dhcp binding")
            cboshowcmd.Items.Add("show ip interface brief")
            cboshowcmd.Items.Add("show ip interface")
            cboshowcmd.Items.Add("show mpls interfaces")
            cboshowcmd.Items.Add("show mpls ldp neighbor")
            cboshowcmd.Items.Add("show ip cef")
            cboshowcmd.Items.Add("show ip cef summary")
            cboshowcmd.Items.Add("show mpls forwarding-table")
            cboshowcmd.Items.Add("erase startup-config")
            cboshowcmd.Items.Add("show ip ospf")
            cboshowcmd.Items.Add("show ip ospf database")
            cboshowcmd.Items.Add("show ip ospf interface")
            cboshowcmd.Items.Add("show ip ospf neighbor")
            cboshowcmd.Items.Add("show ipv6 interface serial")
            cboshowcmd.Items.Add("show ipv6 interface ethernet")
            cboshowcmd.Items.Add("show ipv6 interface fastethernet")
            cboshowcmd.Items.Add("show ipv6 rip")
            cboshowcmd.Items.Add("show ipv6 protocols")
            cboshowcmd.Items.Add("show ipv6 route")
            cboshowcmd.Items.Add("show ipv6 ospf")
        ElseIf dev_used_ind = 2 Then

            ' Some commands, such as the fastethernet ones, appear in both lists, but for
            ' indicator 2 they take their port from the cbointport list instead of the free-text
            ' box.
            cboshowcmd.Items.Add("show version")
            cboshowcmd.Items.Add("show interfaces")
            cboshowcmd.Items.Add("show flash")
            cboshowcmd.Items.Add("show running-config")
            cboshowcmd.Items.Add("show startup-config")
            cboshowcmd.Items.Add("show ip interface brief")
            cboshowcmd.Items.Add("show banner")
            cboshowcmd.Items.Add("show vlan")
            cboshowcmd.Items.Add("show vtp status")
            cboshowcmd.Items.Add("show vlan-membership")
            cboshowcmd.Items.Add("show mac-address-table")
            cboshowcmd.Items.Add("show interfaces trunk")
            cboshowcmd.Items.Add("show interfaces fastethernet")
            cboshowcmd.Items.Add("show port-security")
            cboshowcmd.Items.Add("show port-security interface fastethernet")
            
        End If

    End Sub

    Private Function setcondforshowcmd(ByVal buffer As String) As String


    End Function

    ''' <summary>
    ''' Works in two passes. The first pass shows the port control the chosen command needs. The
    ''' second pass checks that control, builds query_rec, and then runs the shared check and the
    ''' answer check.
    ''' </summary>
    Private Sub butshowcmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butshowcmd.Click

        Dim strcmdtyped As String = ""

        ' Clears the output buffer and hides every port control, so nothing from a previous
        ' command is carried into this run.
        buffer1 = ""
        lblportnum.Visible = False
        txtportnumber.Visible = False
        cbointport.Visible = False
        txtshowcmd.Text = ""

        ' The KeyPress handler blocks typing, so the text is empty only when nothing has been
        ' selected.
        If cboshowcmd.Text = "" Then

            MsgBox("Please select the any 'show' command from the list", MsgBoxStyle.OkOnly, "CYDEVEX")
            cboshowcmd.Focus()
            Exit Sub

        End If

        strcmdtyped = cboshowcmd.Text
        
        ' This condition repeats the one used in the second pass. That way the control tested
        ' there has always just been made visible.
        If ((strcmdtyped = "show interfaces serial") Or (strcmdtyped = "show interfaces ethernet") Or (strcmdtyped = "show ipv6 interface serial") Or _
                (strcmdtyped = "show ipv6 interface ethernet") Or (strcmdtyped = "show interfaces fastethernet") Or (strcmdtyped = "show ipv6 interface fastethernet")) And _
                (dev_used_ind = 1) Then

            lblportnum.Visible = True
            lblportnum.Text = "Port Number :"
            txtportnumber.Visible = True
            cbointport.Visible = False

        ElseIf strcmdtyped = "show frame-relay pvc" Then

            lblportnum.Visible = True
            txtportnumber.Visible = True
            cbointport.Visible = False
            lblportnum.Text = "DLCI Number:"

        ElseIf (strcmdtyped = "show interfaces fastethernet" Or strcmdtyped = "show port-security interface fastethernet") And _
            dev_used_ind = 2 Then

            lblportnum.Visible = True
            txtportnumber.Visible = False
            cbointport.Visible = True

        End If

        ' The branch is chosen by the same tests as above, so the visibility checks inside it hold
        ' whenever that branch is reached.
        If ((strcmdtyped = "show interfaces serial") Or (strcmdtyped = "show interfaces ethernet") Or (strcmdtyped = "show ipv6 interface serial") Or _
            (strcmdtyped = "show ipv6 interface ethernet") Or (strcmdtyped = "show interfaces fastethernet") Or (strcmdtyped = "show ipv6 interface fastethernet")) And _
            (dev_used_ind = 1) Then

            If txtportnumber.Visible = True Then

                If txtportnumber.Text = "" Then

                    MsgBox("Please enter the port number for the interface", MsgBoxStyle.OkOnly, "CYDEVEX")
                    txtportnumber.Focus()
                    Exit Sub
                Else
                    ' For indicator 1, "show interfaces serial" with port "0/0" gives the query
                    ' "show interfaces serial 0/0".
                    query_rec = cboshowcmd.Text & " " & txtportnumber.Text
                End If

            End If

        ElseIf strcmdtyped = "show frame-relay pvc" Then

            If txtportnumber.Visible = True Then

            If txtportnumber.Text = "" Then
                MsgBox("Please enter the DLCI number", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtportnumber.Focus()
                Exit Sub
            Else
                query_rec = cboshowcmd.Text & " " & txtportnumber.Text
            End If

            End If

        ElseIf ((strcmdtyped = "show interfaces fastethernet") Or (strcmdtyped = "show port-security interface fastethernet")) And dev_used_ind = 2 Then

            ' The choice comes from a fixed list, so only an empty selection has to be rejected
            ' here.
            If cbointport.Visible = True Then
                If cbointport.Text = "" Then
                    MsgBox("select interface port", MsgBoxStyle.OkOnly, "CYDEVEX")
                    cbointport.Focus()
                    Exit Sub
                End If
            End If

            ' For example, "show interfaces fastethernet" with port "0/1" gives "show interfaces
            ' fastethernet 0/1 switchport", while the port-security command gets no suffix.
            If strcmdtyped = "show interfaces fastethernet" Then
                query_rec = cboshowcmd.Text & " " & cbointport.Text & " switchport"
            ElseIf strcmdtyped = "show port-security interface fastethernet" Then
                query_rec = cboshowcmd.Text & " " & cbointport.Text
            End If

        Else

            ' Commands that need no argument are sent exactly as listed.
            query_rec = cboshowcmd.Text

        End If

        ' The prompt is set to "#" before both calls. checkfor_userans gets the full query text,
        ' suffix included, so it only matches an answer stored with exactly that string.
        prompt = "#"
        Call multicmdlevelcheck2()
        Call checkfor_userans(query_rec)

        txtshowcmd.Clear()
        ' The output shows the device name and prompt on the first line, followed by whatever
        ' buffer1 holds after the two calls.
        txtshowcmd.Text = device & prompt & vbCrLf & buffer1
        Exit Sub


    End Sub

    ''' <summary>
    ''' Blocking every key means the text can only come from choosing an item in the list.
    ''' </summary>
    Private Sub cboshowcmd_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboshowcmd.KeyPress

        e.Handled = True

    End Sub

    ''' <summary>
    ''' Reacts at the moment of selection, so the port field appears before the button is pressed.
    ''' The button repeats the same decisions, so both handlers must be kept in step.
    ''' </summary>
    Private Sub cboshowcmd_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboshowcmd.SelectedIndexChanged

        If cboshowcmd.SelectedIndex > -1 And cboshowcmd.SelectedItem <> String.Empty Then

            ' The fastethernet command matches here only for indicator 1. For indicator 2 it falls
            ' through to the branch below, which uses the port list instead.
            If cboshowcmd.SelectedItem = "show interfaces serial" Or cboshowcmd.SelectedItem = "show interfaces ethernet" Or _
                cboshowcmd.SelectedItem = "show frame-relay pvc" Or cboshowcmd.SelectedItem = "show ipv6 interface serial" Or _
                (cboshowcmd.SelectedItem = "show interfaces fastethernet" And dev_used_ind = 1) Or cboshowcmd.SelectedItem = "show ipv6 interface ethernet" Or _
                cboshowcmd.SelectedItem = "show ipv6 interface fastethernet" Then

                If dev_used_ind = 1 Then

                    lblportnum.Visible = True
                    txtportnumber.Visible = True
                    ' Clearing the port box on each selection stops a value typed for one
                    ' interface from being reused for another.
                    txtportnumber.Text = ""

                    If cboshowcmd.SelectedItem = "show frame-relay pvc" Then
                        lblportnum.Text = "DLCI Number:"
                    Else
                        lblportnum.Text = "Port Number:"
                    End If

                End If


            ElseIf (cboshowcmd.SelectedItem = "show interfaces fastethernet" Or cboshowcmd.SelectedItem = "show port-security interface fastethernet") And _
                    dev_used_ind = 2 Then

                ' The free-text box is hidden so that only a port from the list can be used for
                ' indicator 2 devices.
                lblportnum.Visible = True
                txtportnumber.Visible = False
                cbointport.Visible = True
                lblportnum.Text = "Port Number:"
            End If

        End If

    End Sub


    Private Sub butclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butclose.Click

        'close this form

        Me.Close()

    End Sub

    ''' <summary>
    ''' Like the command list, the port list accepts only picked items, so its text always matches
    ''' one of its entries.
    ''' </summary>
    Private Sub cbointport_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbointport.KeyPress

        e.Handled = True

    End Sub
    ''' <summary>
    ''' Reads every expected answer for the current lab and device. Each row whose command text
    ''' equals the given string is marked as answered, and after each such mark the method checks
    ''' whether the whole lab is now complete.
    ''' </summary>
    Private Sub checkfor_userans(ByVal strcmdtyped As String)

        Dim intcnt As Integer
        Dim cmd As OleDb.OleDbCommand
        Dim cmd1 As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader

        Dim stredbcmdtyped As String
        Dim straddbdevname As String

        ' Reset on every check, so the flag is True only when this call marks the lab successful
        ' for the first time.
        gblnlabsuccess = False

        ' The lab number is joined into the SQL text, while the device name is passed as a
        ' parameter. A Nothing device name is sent as an empty string.
        cmd = New OleDb.OleDbCommand("select * from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))

        reader = cmd.ExecuteReader()

        Do While reader.Read()

            ' Columns are read by position, with index 1 as the device name and index 3 as the
            ' command text. The value from index 3 is then used as the corans filter in the update
            ' below.
            straddbdevname = reader(1)
            stredbcmdtyped = reader(3)

            If straddbdevname = deviceused Then
                If strcmdtyped = stredbcmdtyped Then

                    ' The update sets userans on every row with that device and command text, so
                    ' duplicate rows are all marked at once.
                    cmd1 = New OleDb.OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=" _
                        & gintlabind & " and devname=? and corans=?", con)
                    cmd1.Parameters.AddWithValue("@devname", If(deviceused, ""))
                    cmd1.Parameters.AddWithValue("@corans", If(stredbcmdtyped, ""))
                    cmd1.ExecuteNonQuery()

                    'after updating the Lab_GUIAnswer make a check "Lab was Successful" 

                    If checkfor_corans() Then
                        ' Runs only when checkfor_corans reports that every row for the device is
                        ' answered.
                        Call update_labanswerstable()
                    End If

                End If
            End If

        Loop

        reader.Close()

    End Sub
    ''' <summary>
    ''' Returns True when the number of rows for this lab and device equals the number of those rows
    ''' with userans set. It is called only after a row has been marked, so the first count is at
    ''' least one.
    ''' </summary>
    Private Function checkfor_corans() As Boolean

        Dim cmd As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader

        Dim intnorecordsinCorAnswers As Integer
        Dim intnorecordsinIncorrectAnswers As Integer

        'check total number of correct answers in CorAnswers table
        cmd = New OleDb.OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        reader = cmd.ExecuteReader()
        reader.Read()
        intnorecordsinCorAnswers = reader(0)
        reader.Close()

        ' Despite the variable name, this counts the rows already marked as answered, not wrong
        ' answers.
        cmd = New OleDb.OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=" & gintlabind & " and userans = yes and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        reader = cmd.ExecuteReader()
        reader.Read()
        intnorecordsinIncorrectAnswers = reader(0)
        reader.Close()

        'if number of correct answers equals no of net answers given for device 
        'under consideration then we can conlude that Lab completed Successfully

        If intnorecordsinCorAnswers = intnorecordsinIncorrectAnswers Then
            ' For example, with 3 expected rows and 3 marked the result is True, while 3 and 2
            ' give False.
            checkfor_corans = True
        Else
            checkfor_corans = False
        End If
    End Function

    ''' <summary>
    ''' Marks the device's lab as successful only if it is not already marked. The global flag is
    ''' raised only on that first change, and repeat completions are ignored.
    ''' </summary>
    Private Sub update_labanswerstable()

        Dim blnchklabsuccess As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader

        cmd = New OleDb.OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        reader = cmd.ExecuteReader()

        ' When no row exists, blnchklabsuccess keeps its default of False. The flag is then set,
        ' and the update that follows matches no rows.
        If reader.HasRows Then

            reader.Read()

            blnchklabsuccess = reader(0)

        End If

        reader.Close()
        'only if the labsuccess field is false then check if all answers given
        'to update all commands that make up correct answers then lab is successful

        If blnchklabsuccess = False Then

            ' The flag is raised before the update runs, so it is set even when the update finds
            ' no row to change.
            gblnlabsuccess = True

            cmd = New OleDb.OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=" & gintlabind & " and devname=?", con)
            cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
            cmd.ExecuteNonQuery()

        End If

    End Sub

End Class
