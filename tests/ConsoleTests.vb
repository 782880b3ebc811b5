Imports System.Windows.Forms

' The console window opened from the main window on the default network, as a user types into
' it: each line through the window's own Enter, Tab and "?" handling.
Public Class ConsoleTests
    ' A line typed into the console's text box, then Enter, as the box hands its keys to the form.
    Friend Shared Sub Type(frm As frmconsole, text As String)
        frm.txtinput.Text = text
        GuiTests.Raise(frm.txtinput, "OnKeyDown", New KeyEventArgs(Keys.Enter))
    End Sub

    <Fact>
    Public Sub ConsoleConfiguresARouterAndAnswersEveryFlag()
        Dim main = GuiTests.OpenMain()
        main.cbocomumember.SelectedIndex = 0
        main.butconsole.PerformClick()
        Assert.False(main.butconfigure.Enabled Or main.trdevconf.Enabled)
        strconsoleres1 = ""
        Dim frm = GuiTests.Open(Of frmconsole)()
        Assert.Equal("R1>", frm.lblprompt.Text)
        For Each line In {"enable", "configure terminal", "hostname R7", "interface fastethernet 0/0",
                          "ip address 192.168.5.1 255.255.255.0", "no shutdown", "end"}
            Type(frm, line)
        Next
        Assert.Equal("R7#", frm.lblprompt.Text)
        ' Spaces between the words count as one.
        Type(frm, "show   running-config")
        Assert.Contains("hostname R7", frm.txtoutput.Text)
        Assert.Contains("ip address 192.168.5.1 255.255.255.0", frm.txtoutput.Text)
        Assert.Contains("R1(config)#hostname R7", strconsoleres1)
        Type(frm, "show ip interface brief")
        Assert.Matches("FastEthernet0/0 +192\.168\.5\.1 .* up +up", frm.txtoutput.Text)
        Type(frm, "show history")
        Assert.Contains("configure terminal" & vbCrLf & "hostname R7", frm.txtoutput.Text)

        ' A wrong or extra word, a bad value, a missing argument, an ambiguous prefix: what each line answers.
        Dim invalid = "% Invalid input detected at '^' marker."
        For Each pair In {"shw run|" & invalid, "show version extra|" & invalid, "ping|% Incomplete command.",
                          "c|% Ambiguous command:  ""c""", "sh i|% Ambiguous command:  ""sh i""",
                          "configure terminal|Enter configuration commands, one per line.  End with CNTL/Z.", "hostname R#9|" & invalid,
                          "interface fastethernet 0/0|", "ip address 192.168.5.300 255.255.255.0|" & invalid,
                          "ip address|% Incomplete command.", "end|"}
            Dim line = pair.Split("|"c)
            Type(frm, line(0))
            Assert.EndsWith("#" & line(0) & vbCrLf & If(line(1) = "", "", line(1) & vbCrLf), frm.txtoutput.Text)
        Next

        frm.txtinput.Text = "sh"
        GuiTests.Raise(frm.txtinput, "OnKeyDown", New KeyEventArgs(Keys.Tab))
        Assert.Equal("show ", frm.txtinput.Text)
        GuiTests.Raise(frm.txtinput, "OnKeyPress", New KeyPressEventArgs("?"c))
        Assert.Matches("R7#show \?\r\nPossible completions\r\n(.*\r\n)*running-config +\r\n", frm.txtoutput.Text)
        Type(frm, "configure terminal")
        frm.txtinput.Text = "interface fastethernet "
        GuiTests.Raise(frm.txtinput, "OnKeyPress", New KeyPressEventArgs("?"c))
        Assert.Contains("<SLOT_NUMBER1>/<PORT_NUMBER1>.<SUBINT_NUM1> ", frm.txtoutput.Text)

        frm.Close()
        Assert.False(gblnconsole)
        GuiTests.Raise(main, "OnActivated", EventArgs.Empty)
        Assert.True(main.butconfigure.Enabled)
        main.Close()
    End Sub

    <Fact>
    Public Sub TelnetAsksForTheVtyPasswordOfTheFarRouter()
        Dim main = GuiTests.OpenMain()
        For Each member In {1, 0}
            main.cbocomumember.SelectedIndex = member
            main.butconsole.PerformClick()
            Dim frm = GuiTests.Open(Of frmconsole)()
            For Each line In {"enable", "configure terminal", "interface serial 0/0", "no shutdown", "exit", "line vty 0 4", "password cisco", "end"}
                Type(frm, line)
            Next
            If member = 0 Then
                Type(frm, "telnet 10.0.0.2")
                Assert.Equal("password:", frm.lblprompt.Text)
                Type(frm, "wrong")
                Assert.EndsWith("% Bad passwords" & vbCrLf, frm.txtoutput.Text)
                Type(frm, "cisco")
                Assert.Equal("R2#", frm.lblprompt.Text)
            End If
            frm.Close()
        Next
        main.Close()
    End Sub
End Class
