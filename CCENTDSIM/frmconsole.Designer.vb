<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmconsole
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
        Me.txtoutput = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txtinput = New System.Windows.Forms.TextBox()
        Me.lblprompt = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtoutput
        '
        Me.txtoutput.BackColor = System.Drawing.Color.Black
        Me.txtoutput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtoutput.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtoutput.ForeColor = System.Drawing.Color.White
        Me.txtoutput.Multiline = True
        Me.txtoutput.Name = "txtoutput"
        Me.txtoutput.ReadOnly = True
        Me.txtoutput.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtoutput.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txtinput)
        Me.Panel1.Controls.Add(Me.lblprompt)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(640, 24)
        '
        'txtinput
        '
        Me.txtinput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtinput.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtinput.Name = "txtinput"
        Me.txtinput.TabIndex = 0
        '
        'lblprompt
        '
        Me.lblprompt.AutoSize = True
        Me.lblprompt.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblprompt.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblprompt.Name = "lblprompt"
        Me.lblprompt.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        '
        'frmconsole
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(640, 420)
        Me.Controls.Add(Me.txtoutput)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "frmconsole"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Console"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtoutput As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtinput As System.Windows.Forms.TextBox
    Friend WithEvents lblprompt As System.Windows.Forms.Label
End Class
