''' <summary>
''' Shows the command summary held in the shared strcmddeldet string and routes the user onward:
''' Finish replaces that string with delivery status text and opens frmcomdel, while Back opens
''' frmdefaultroute.
''' </summary>
Public Class frminterfacesummary

    Private Sub frminterfacesummary_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                ' Only a close started by the user clears blnisfrunning; a close for any other
                ' reason leaves it unchanged.
                blnisfrunning = False
            Case Else
        End Select
    End Sub

    Private Sub frminterfacesummary_Load(sender As Object, e As EventArgs) Handles Me.Load
        If interfacetype_wizard <> "" Then
            Me.Text = interfacetype_wizard & " Wizard - " & interfacetype_wizard
        Else
            ' An empty interfacetype_wizard selects this title and disables Back.
            Me.Text = "Default Routing"
            butback.Enabled = False
        End If
        txtsummary.Text = strcmddeldet
        ' Putting the caret at position 0 keeps the first command in view.
        txtsummary.SelectionStart = 0 'Shows Start Command
    End Sub

    Private Sub butfinish_Click(sender As Object, e As EventArgs) Handles butfinish.Click
        strcmddeldet = ""
        ' The summary text is overwritten before frmcomdel is created.
        strcmddeldet = "Preparing commands for delivery " & vbCrLf & "Submitting commands" & vbCrLf & "Configuration delivered to router"
        Me.Dispose()
        Dim frmcomd As New frmcomdel
        frmcomd.Show()
    End Sub

    Private Sub butcancel_Click(sender As Object, e As EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub butback_Click(sender As Object, e As EventArgs) Handles butback.Click
        Me.Dispose()
        Dim defrt As New frmdefaultroute
        defrt.Show()
    End Sub
End Class
