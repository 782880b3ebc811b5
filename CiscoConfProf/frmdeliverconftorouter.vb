' Dialog that shows prepared router commands and can save the running configuration to startup.
' Deliver shows the shared text strcmddeldet, replaces it with a fixed status message, optionally
' sets shared query_rec and prompt before calling multicmdlevelcheck2, then opens frmcomdel.
' Closing clears the shared blnisfrunning flag.
Imports System.Windows.Forms

Public Class frmdeliverconftorouter

    '=========================================================================================================================
    Private Sub butdeliver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butdeliver.Click
        txtcmddel.Text = strcmddeldet
        txtcmddel.SelectionStart = 0
        ' A later Deliver click shows this fixed message, not the earlier text.
        strcmddeldet = "Preparing commands for delivery " & vbCrLf & "Submitting commands" & vbCrLf & "Configuration delivered to router"
        ' A ticked box sends the copy command on Deliver; Cancel leaves the startup config as it is.
        If chksaveruntostart.Checked = True Then
            ' multicmdlevelcheck2 takes no arguments, so the command and the "#" prompt are set in
            ' these shared fields first.
            query_rec = "copy running-config startup-config"
            prompt = "#"
            multicmdlevelcheck2()
        End If
        Dim frmcomdel As New frmcomdel
        frmcomdel.Show()
    End Sub

    '=================================================================================================================
    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    '==================================================================================================================
    Private Sub frmdeliverconftorouter_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim cancel As Boolean = e.Cancel
        ' Cleared on every close, whatever the close reason.
        blnisfrunning = False

        Select Case e.CloseReason
            Case CloseReason.UserClosing
                ' Dispose is queued to run after this handler returns, not while the close event
                ' is still running.
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Dispose))
            Case Else

        End Select
    End Sub

End Class
