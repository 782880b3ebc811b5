<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmaclassociateinterface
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmaclassociateinterface))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblacl = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbointerfacetype = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdoinbound = New System.Windows.Forms.RadioButton()
        Me.rdooutbound = New System.Windows.Forms.RadioButton()
        Me.butok = New System.Windows.Forms.Button()
        Me.butcancel = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(22, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Access List:"
        '
        'lblacl
        '
        Me.lblacl.AutoSize = True
        Me.lblacl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblacl.Location = New System.Drawing.Point(130, 20)
        Me.lblacl.Name = "lblacl"
        Me.lblacl.Size = New System.Drawing.Size(15, 16)
        Me.lblacl.TabIndex = 1
        Me.lblacl.Text = "X"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(22, 54)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Interface:"
        '
        'cbointerfacetype
        '
        Me.cbointerfacetype.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbointerfacetype.FormattingEnabled = True
        Me.cbointerfacetype.Location = New System.Drawing.Point(130, 51)
        Me.cbointerfacetype.Name = "cbointerfacetype"
        Me.cbointerfacetype.Size = New System.Drawing.Size(180, 24)
        Me.cbointerfacetype.TabIndex = 3
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdoinbound)
        Me.GroupBox1.Controls.Add(Me.rdooutbound)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(25, 88)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(285, 55)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Direction"
        '
        'rdoinbound
        '
        Me.rdoinbound.AutoSize = True
        Me.rdoinbound.Checked = True
        Me.rdoinbound.Location = New System.Drawing.Point(20, 22)
        Me.rdoinbound.Name = "rdoinbound"
        Me.rdoinbound.Size = New System.Drawing.Size(73, 20)
        Me.rdoinbound.TabIndex = 0
        Me.rdoinbound.TabStop = True
        Me.rdoinbound.Text = "Inbound"
        Me.rdoinbound.UseVisualStyleBackColor = True
        '
        'rdooutbound
        '
        Me.rdooutbound.AutoSize = True
        Me.rdooutbound.Location = New System.Drawing.Point(150, 22)
        Me.rdooutbound.Name = "rdooutbound"
        Me.rdooutbound.Size = New System.Drawing.Size(84, 20)
        Me.rdooutbound.TabIndex = 1
        Me.rdooutbound.Text = "Outbound"
        Me.rdooutbound.UseVisualStyleBackColor = True
        '
        'butok
        '
        Me.butok.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butok.Location = New System.Drawing.Point(142, 158)
        Me.butok.Name = "butok"
        Me.butok.Size = New System.Drawing.Size(81, 27)
        Me.butok.TabIndex = 5
        Me.butok.Text = "OK"
        Me.butok.UseVisualStyleBackColor = True
        '
        'butcancel
        '
        Me.butcancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butcancel.Location = New System.Drawing.Point(229, 158)
        Me.butcancel.Name = "butcancel"
        Me.butcancel.Size = New System.Drawing.Size(81, 27)
        Me.butcancel.TabIndex = 6
        Me.butcancel.Text = "Cancel"
        Me.butcancel.UseVisualStyleBackColor = True
        '
        'frmaclassociateinterface
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(336, 201)
        Me.Controls.Add(Me.butcancel)
        Me.Controls.Add(Me.butok)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cbointerfacetype)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblacl)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmaclassociateinterface"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Associate Access List to Interface"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblacl As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbointerfacetype As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdoinbound As System.Windows.Forms.RadioButton
    Friend WithEvents rdooutbound As System.Windows.Forms.RadioButton
    Friend WithEvents butok As System.Windows.Forms.Button
    Friend WithEvents butcancel As System.Windows.Forms.Button
End Class
