''' <summary>
''' The typed IOS command line of the device in deviceused: each line goes to the engine and its
''' answer is printed under it, followed by the next prompt.
''' </summary>
Public Class frmconsole
    Private Sub frmconsole_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If ifacetype = "" Then ifacetype = "nill"
        If cmdhis Is Nothing Then ReDim cmdhis(0)
        showprompt()
    End Sub

    Private Sub showprompt()
        If linepass = True Then
            lblprompt.Text = prompt1
            txtinput.PasswordChar = "*"c
        Else
            lblprompt.Text = device & prompt
            txtinput.PasswordChar = Nothing
        End If
        txtinput.Clear()
    End Sub

    Private Sub printline(ByVal strtext As String)
        txtoutput.AppendText(strtext & vbCrLf)
    End Sub

    ''' <summary>
    ''' Runs one typed line: the telnet password while one is asked for, else the engine's command
    ''' check, then prints what the engine answered and the IOS message for its flags.
    ''' </summary>
    Private Sub runline(ByVal strtyped As String)
        Dim strline As String = Trim_spaces(Trim(strtyped))
        If linepass = True Then
            printline(lblprompt.Text)
            If strline = pass Then
                linepass = False
                telnetpass = False
            Else
                printline("% Bad passwords")
            End If
            showprompt()
            Exit Sub
        End If
        printline(lblprompt.Text & strtyped)
        If strline <> "" Then
            ReDim Preserve cmdhis(UBound(cmdhis) + 1)
            cmdhis(UBound(cmdhis)) = strline
            Dim strlineprompt As String = prompt
            query_rec = strline
            response = ""
            buffer1 = ""
            commandcheck1()
            If cmdfnd = False Then
                printline("% Invalid input detected at '^' marker.")
            ElseIf ambcmd = True Then
                printline("% Ambiguous command:  """ & strline & """")
            ElseIf incompcmd = True Then
                printline("% Incomplete command.")
            Else
                If InStr(strlineprompt, "config") > 0 Then proctostore_usertyped_command()
                If response <> "nill" And response <> "" Then printline(response)
                If buffer1 <> "" Then printline(buffer1)
            End If
        End If
        showprompt()
    End Sub

    Private Sub txtinput_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles txtinput.PreviewKeyDown
        If e.KeyCode = Keys.Tab Then e.IsInputKey = True
    End Sub

    Private Sub txtinput_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtinput.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            runline(txtinput.Text)
        ElseIf e.KeyCode = Keys.Tab And linepass = False Then
            e.SuppressKeyPress = True
            completeline()
        End If
    End Sub

    Private Sub txtinput_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtinput.KeyPress
        If e.KeyChar = "?"c And linepass = False Then
            e.Handled = True
            listhelp()
        End If
    End Sub

    ''' <summary>
    ''' Tab: the engine completes the last word into cmd_left, or says why it cannot.
    ''' </summary>
    Private Sub completeline()
        Dim strline As String = Trim_spaces(Trim(txtinput.Text))
        If strline = "" Then Exit Sub
        commandcomplete(strline)
        If cmd_left = "" Or cmd_left = "Command not found" Or cmd_left = "Ambigiuos Command" Then
            If cmd_left <> "" Then printline(lblprompt.Text & txtinput.Text & vbCrLf & cmd_left)
        Else
            txtinput.Text = Strings.Left(strline, InStrRev(" " & strline, " ") - 1) & cmd_left & " "
            txtinput.SelectionStart = Len(txtinput.Text)
        End If
    End Sub

    ''' <summary>
    ''' "?": the engine lists what may follow the typed words into cmd_help.
    ''' </summary>
    Private Sub listhelp()
        cmd_help = ""
        proctolist_availablecmds1(txtinput.Text)
        printline(lblprompt.Text & txtinput.Text & "?")
        If cmd_help <> "" Then printline(cmd_help)
        txtinput.SelectionStart = Len(txtinput.Text)
    End Sub
End Class
