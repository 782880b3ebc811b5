<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmremcon
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbltext = New System.Windows.Forms.Label
        Me.lstRemInt = New System.Windows.Forms.ListBox
        Me.cmdremove = New System.Windows.Forms.Button
        Me.cmdclose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lbltext
        '
        Me.lbltext.AutoSize = True
        Me.lbltext.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltext.Location = New System.Drawing.Point(12, 9)
        Me.lbltext.Name = "lbltext"
        Me.lbltext.Size = New System.Drawing.Size(200, 16)
        Me.lbltext.TabIndex = 0
        Me.lbltext.Text = "Select the connection to remove"
        '
        'lstRemInt
        '
        Me.lstRemInt.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstRemInt.FormattingEnabled = True
        Me.lstRemInt.ItemHeight = 16
        Me.lstRemInt.Location = New System.Drawing.Point(12, 32)
        Me.lstRemInt.Name = "lstRemInt"
        Me.lstRemInt.Size = New System.Drawing.Size(236, 164)
        Me.lstRemInt.TabIndex = 1
        '
        'cmdremove
        '
        Me.cmdremove.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdremove.Location = New System.Drawing.Point(12, 210)
        Me.cmdremove.Name = "cmdremove"
        Me.cmdremove.Size = New System.Drawing.Size(113, 24)
        Me.cmdremove.TabIndex = 2
        Me.cmdremove.Text = "Remove"
        Me.cmdremove.UseVisualStyleBackColor = True
        '
        'cmdclose
        '
        Me.cmdclose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdclose.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdclose.Location = New System.Drawing.Point(135, 210)
        Me.cmdclose.Name = "cmdclose"
        Me.cmdclose.Size = New System.Drawing.Size(113, 24)
        Me.cmdclose.TabIndex = 3
        Me.cmdclose.Text = "Close"
        Me.cmdclose.UseVisualStyleBackColor = True
        '
        'frmremcon
        '
        Me.AcceptButton = Me.cmdremove
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.CancelButton = Me.cmdclose
        Me.ClientSize = New System.Drawing.Size(262, 246)
        Me.Controls.Add(Me.cmdclose)
        Me.Controls.Add(Me.cmdremove)
        Me.Controls.Add(Me.lstRemInt)
        Me.Controls.Add(Me.lbltext)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmremcon"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Remove Connection"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbltext As System.Windows.Forms.Label
    Friend WithEvents lstRemInt As System.Windows.Forms.ListBox
    Friend WithEvents cmdremove As System.Windows.Forms.Button
    Friend WithEvents cmdclose As System.Windows.Forms.Button
End Class
