Imports System.Windows.Forms

' The VTY window of 003, driven from the main window on the default network. The six windows that
' stay unopened are listed, with the reasons, in the README (Not joined); Deliver Configuration to
' Router and IPV4 Properties, two of them, are made here directly.
Public Class FormsTests
    Implements IDisposable

    ''' <summary>
    ''' Resets the three shared flags and closes and disposes every open form, so each test starts
    ''' with no leftover windows. The form list is copied with ToList first because closing a form
    ''' removes it from Application.OpenForms while the loop walks it.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        blnisfrunning = False : blnbutendis = False : gblnconsole = False
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close() : f.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Opens the VTY task through Configure and the tree, then reads the task label and the first
    ''' two cells of the grid's first row. It closes the task and raises Activated so the main
    ''' window unlocks its tree for the next click. It returns {label, lines, password}.
    ''' </summary>
    Private Shared Function VtyGrid(main As frmciscocp) As String()
        main.butconfigure.PerformClick()
        GuiTests.ClickNode(main, "VTY")
        Dim task = GuiTests.Open(Of frmadditionaltask)()
        Dim row = task.dgdeviceprop.Rows(0)
        Dim shown = {task.lbldevtext.Text, CStr(row.Cells(0).Value), CStr(row.Cells(1).Value)}
        task.butclose.PerformClick()
        GuiTests.Raise(main, "OnActivated", EventArgs.Empty)
        Return shown
    End Function

    <Fact>
    Public Sub VtyWindowListsTheLinesAndThePasswordSetInTheConsole()
        Dim main = GuiTests.OpenMain()
        ' Index 0 is R1, the first host name in the default list.
        main.cbocomumember.SelectedIndex = 0
        Assert.Equal({"VTY", "vty 0 4", "None"}, VtyGrid(main))

        main.butconsole.PerformClick()
        Dim console = GuiTests.Open(Of frmconsole)()
        ' The lines go through privileged mode and global configuration to the vty lines, set a
        ' password, then print the running configuration so it can be checked below.
        For Each line In {"enable", "configure terminal", "line vty 0 4", "password cisco7", "end", "show running-config"}
            ConsoleTests.Type(console, line)
        Next
        ' The running configuration must hold the line and its password together, with a space
        ' before the line break.
        Assert.Contains("line vty 0 4 " & vbCrLf & "Password cisco7", console.txtoutput.Text)
        console.Close()
        GuiTests.Raise(main, "OnActivated", EventArgs.Empty)

        ' After the console changes, the same grid shows the new password where it first showed
        ' None.
        Assert.Equal({"VTY", "vty 0 4", "cisco7"}, VtyGrid(main))
    End Sub

    <Fact>
    Public Sub DeliverWindowSavesTheStartupConfigOnDeliverNotOnTheTick()
        Dim main = GuiTests.OpenMain()
        main.cbocomumember.SelectedIndex = 0
        ' Each call runs the query again, so the stored startup configuration can be compared
        ' before and after each step.
        Dim startup = Function() Sql("select R1 from routervariables where Config_Variable='startup-config'").ToString()
        Dim before = startup()
        Dim deliver As New frmdeliverconftorouter
        deliver.Show()
        deliver.chksaveruntostart.Checked = True
        ' Ticking the box alone must not write anything, and Cancel must leave the value unchanged
        ' as well.
        Assert.Equal(before, startup())
        deliver.butcancel.PerformClick()
        Assert.Equal(before, startup())

        deliver = New frmdeliverconftorouter
        deliver.Show()
        deliver.chksaveruntostart.Checked = True
        deliver.butdeliver.PerformClick()
        ' Only Deliver with the box ticked writes the startup configuration.
        Assert.StartsWith("Building configuration", startup())
    End Sub

    <Fact>
    Public Sub PcAddressWindowKeepsTheManualAddressThenTheAutomaticChoice()
        Dim main = GuiTests.OpenMain()
        main.cbocomumember.SelectedItem = "PC1"
        Dim ipv4 As New frmpcipproperties
        ipv4.Show()
        ipv4.optusefolloipadd.PerformClick()
        ' Each entry pairs a box-name prefix with an address. Octet i goes into the box named
        ' prefix & i, so 192 goes into txtstartipadd1 and 10 into txtstartipadd4. Controls.Find
        ' with True also searches nested containers.
        For Each box In {"txtstartipadd|192.168.1.10", "txtsubnetmask|255.255.255.0", "txtdefgate|192.168.1.1"}
            For i = 1 To 4
                ipv4.Controls.Find(box.Split("|"c)(0) & i, True)(0).Text = box.Split("|"c)(1).Split("."c)(i - 1)
            Next
        Next
        ' On the False pass, OK saves the manual address without a message box, and a new window
        ' opens with the manual choice checked. The pass then picks automatic. On the True pass,
        ' the next new window must open with automatic checked.
        For Each automatic In {False, True}
            Assert.Empty(GuiTests.Answering(Sub() ipv4.butok.PerformClick()))
            ipv4 = New frmpcipproperties
            ipv4.Show()
            Assert.Equal({Not automatic, automatic}, {ipv4.optusefolloipadd.Checked, ipv4.optipaddautomatically.Checked})
            ipv4.optipaddautomatically.PerformClick()
        Next
    End Sub
End Class
