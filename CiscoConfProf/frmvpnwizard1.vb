''' <summary>
''' First step of a wizard: Cancel closes the form, and Next disposes it and then opens
''' frmvpnwizard2.
''' </summary>
Public Class frmvpnwizard1
    Private Sub butcancel_Click(sender As Object, e As EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub frmvpnwizard1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                ' The shared blnisfrunning flag is cleared only when the close reason is
                ' UserClosing.
                blnisfrunning = False
        End Select
    End Sub

    Private Sub butnext_Click(sender As Object, e As EventArgs) Handles butnext.Click
        Me.Dispose()
        Dim ofrminfo As New frmvpnwizard2
        ofrminfo.Show()
    End Sub

End Class
