''' <summary>
''' Shows the delivery of a wizard's commands (strcmddeldet). It is the last window of the wizard
''' chain, whose steps are disposed rather than closed, so closing it releases the main window.
''' </summary>
Public Class frmcomdel

    Private Sub frmcomdel_Load(sender As Object, e As EventArgs) Handles Me.Load
        txtcomdel.Text = strcmddeldet
        txtcomdel.SelectionStart = 0
    End Sub

    Private Sub butok_Click(sender As Object, e As EventArgs) Handles butok.Click
        Me.Close()
    End Sub

    Private Sub frmcomdel_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        strcmddeldet = ""
        blnisfrunning = False
    End Sub
End Class
