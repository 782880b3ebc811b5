Imports System.Windows.Forms

' The VTY window of 003, driven from the main window on the default network. The six windows that
' stay unopened are listed, with the reasons, in the README (Not joined); Deliver Configuration to
' Router, one of them, is made here directly.
Public Class FormsTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        blnisfrunning = False : blnbutendis = False : gblnconsole = False
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close() : f.Dispose()
        Next
    End Sub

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
        main.cbocomumember.SelectedIndex = 0
        Assert.Equal({"VTY", "vty 0 4", "None"}, VtyGrid(main))

        main.butconsole.PerformClick()
        Dim console = GuiTests.Open(Of frmconsole)()
        For Each line In {"enable", "configure terminal", "line vty 0 4", "password cisco7", "end", "show running-config"}
            ConsoleTests.Type(console, line)
        Next
        Assert.Contains("line vty 0 4 " & vbCrLf & "Password cisco7", console.txtoutput.Text)
        console.Close()
        GuiTests.Raise(main, "OnActivated", EventArgs.Empty)

        Assert.Equal({"VTY", "vty 0 4", "cisco7"}, VtyGrid(main))
    End Sub

    <Fact>
    Public Sub DeliverWindowSavesTheStartupConfigOnDeliverNotOnTheTick()
        Dim main = GuiTests.OpenMain()
        main.cbocomumember.SelectedIndex = 0
        Dim startup = Function() Sql("select R1 from routervariables where Config_Variable='startup-config'").ToString()
        Dim before = startup()
        Dim deliver As New frmdeliverconftorouter
        deliver.Show()
        deliver.chksaveruntostart.Checked = True
        Assert.Equal(before, startup())
        deliver.butcancel.PerformClick()
        Assert.Equal(before, startup())

        deliver = New frmdeliverconftorouter
        deliver.Show()
        deliver.chksaveruntostart.Checked = True
        deliver.butdeliver.PerformClick()
        Assert.StartsWith("Building configuration", startup())
    End Sub
End Class
