''' <summary>
''' Shows the opening page of a WAN interface wizard, filling its labels from the shared
''' interfacetype_wizard string. Next and Back dispose this form and open frmencapsulation or
''' frminterfacesandconnections. Cancel closes it, and a user-initiated close clears the shared
''' blnisfrunning flag.
''' </summary>
Public Class frminterfaceconfwizard

    Private Sub frminterfaceconfwizard_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Other close reasons leave blnisfrunning as it was.
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnisfrunning = False
        End Select
    End Sub

    Private Sub frminterfaceconfwizard_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Text = interfacetype_wizard + " Wizard"
        lbltextdes1.Text = "Welcome to the " + interfacetype_wizard + " WAN configuration wizard"
        lbltextdes2.Text = "This wizard allow you to configure a " + interfacetype_wizard + " interface for connectivity"
        ' Matching ignores case and looks for a substring, so "Serial0/0" matches "SERIAL". If
        ' neither word is found, the type-specific labels keep their designer text.
        If InStr(UCase(interfacetype_wizard), "SERIAL") > 0 Then
            lbltextdes3.Text = "Three types of Serial WAN connections are supported"
            lblintcon1.Text = " Frame Relay"
            lblintcon2.Text = "HDLC"
            lblintcon3.Text = "PPP"
        ElseIf InStr(UCase(interfacetype_wizard), "ETHERNET") > 0 Then
            lbltextdes3.Text = "Two types of Ethernet WAN connections are supported"
            lblintcon1.Text = "PPoE"
            lblintcon2.Text = "Unencapsulated Routing"
            ' Ethernet has only two options, so the third label is hidden.
            lblintcon3.Visible = False
        End If
        lbltextdes4.Text = "To continue, click Next."
    End Sub

    Private Sub butnext_Click(sender As Object, e As EventArgs) Handles butnext.Click
        ' The form is disposed before its successor is created, so nothing on this form can be
        ' read afterward.
        Me.Dispose()
        Dim frmencapsulation As frmencapsulation = New frmencapsulation()
        frmencapsulation.Show()

    End Sub

    Private Sub butcancel_Click(sender As Object, e As EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub butback_Click(sender As Object, e As EventArgs) Handles butback.Click
        Me.Dispose()
        Dim frminterfacesandconnections As frminterfacesandconnections = New frminterfacesandconnections()
        frminterfacesandconnections.Show()
    End Sub
End Class
