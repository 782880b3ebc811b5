Partial Public Class frmaddaclruleentry
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmaddaclruleentry))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.butcancel = New System.Windows.Forms.Button()
        Me.butok = New System.Windows.Forms.Button()
        Me.chklog = New System.Windows.Forms.CheckBox()
        Me.grphostprotservice = New System.Windows.Forms.GroupBox()
        Me.grpdestport = New System.Windows.Forms.GroupBox()
        Me.cbodestporttype = New System.Windows.Forms.ComboBox()
        Me.cbodestportnum = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.grpsourceport = New System.Windows.Forms.GroupBox()
        Me.cbosourceporttype = New System.Windows.Forms.ComboBox()
        Me.cbosourceportnum = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.rdoip = New System.Windows.Forms.RadioButton()
        Me.rdoicmp = New System.Windows.Forms.RadioButton()
        Me.rdoudp = New System.Windows.Forms.RadioButton()
        Me.rdotcp = New System.Windows.Forms.RadioButton()
        Me.grpdestnetwork = New System.Windows.Forms.GroupBox()
        Me.grpdwmask = New System.Windows.Forms.GroupBox()
        Me.txtdwmask4 = New System.Windows.Forms.TextBox()
        Me.txtdwmask1 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtdwmask3 = New System.Windows.Forms.TextBox()
        Me.txtdwmask2 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.grpdestipadd = New System.Windows.Forms.GroupBox()
        Me.txtdipadd4 = New System.Windows.Forms.TextBox()
        Me.txtdipadd1 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtdipadd3 = New System.Windows.Forms.TextBox()
        Me.txtdipadd2 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lbldestwildmask = New System.Windows.Forms.Label()
        Me.lbldestipadd = New System.Windows.Forms.Label()
        Me.cbodesttype = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.grphostnetwork = New System.Windows.Forms.GroupBox()
        Me.grpswmask = New System.Windows.Forms.GroupBox()
        Me.txtswmask4 = New System.Windows.Forms.TextBox()
        Me.txtswmask1 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtswmask3 = New System.Windows.Forms.TextBox()
        Me.txtswmask2 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.grpsourceipadd = New System.Windows.Forms.GroupBox()
        Me.txtsipadd4 = New System.Windows.Forms.TextBox()
        Me.txtsipadd1 = New System.Windows.Forms.TextBox()
        Me.lblstartipadd3 = New System.Windows.Forms.Label()
        Me.lblstartipadd1 = New System.Windows.Forms.Label()
        Me.txtsipadd3 = New System.Windows.Forms.TextBox()
        Me.txtsipadd2 = New System.Windows.Forms.TextBox()
        Me.lblstartipadd2 = New System.Windows.Forms.Label()
        Me.lblsourcemask = New System.Windows.Forms.Label()
        Me.lblsourceipadd = New System.Windows.Forms.Label()
        Me.cbosourcetype = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtacldes = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cboaction = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.grphostprotservice.SuspendLayout()
        Me.grpdestport.SuspendLayout()
        Me.grpsourceport.SuspendLayout()
        Me.grpdestnetwork.SuspendLayout()
        Me.grpdwmask.SuspendLayout()
        Me.grpdestipadd.SuspendLayout()
        Me.grphostnetwork.SuspendLayout()
        Me.grpswmask.SuspendLayout()
        Me.grpsourceipadd.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Snow
        Me.Panel1.Controls.Add(Me.butcancel)
        Me.Panel1.Controls.Add(Me.butok)
        Me.Panel1.Controls.Add(Me.chklog)
        Me.Panel1.Controls.Add(Me.grphostprotservice)
        Me.Panel1.Controls.Add(Me.grpdestnetwork)
        Me.Panel1.Controls.Add(Me.grphostnetwork)
        Me.Panel1.Controls.Add(Me.GroupBox2)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Location = New System.Drawing.Point(6, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(669, 439)
        Me.Panel1.TabIndex = 1
        '
        'butcancel
        '
        Me.butcancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butcancel.Location = New System.Drawing.Point(547, 405)
        Me.butcancel.Name = "butcancel"
        Me.butcancel.Size = New System.Drawing.Size(64, 27)
        Me.butcancel.TabIndex = 7
        Me.butcancel.Text = "Cancel"
        Me.butcancel.UseVisualStyleBackColor = True
        '
        'butok
        '
        Me.butok.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butok.Location = New System.Drawing.Point(477, 405)
        Me.butok.Name = "butok"
        Me.butok.Size = New System.Drawing.Size(64, 27)
        Me.butok.TabIndex = 6
        Me.butok.Text = "OK"
        Me.butok.UseVisualStyleBackColor = True
        '
        'chklog
        '
        Me.chklog.AutoSize = True
        Me.chklog.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chklog.Location = New System.Drawing.Point(17, 405)
        Me.chklog.Name = "chklog"
        Me.chklog.Size = New System.Drawing.Size(206, 20)
        Me.chklog.TabIndex = 5
        Me.chklog.Text = "Log matches against this entry"
        Me.chklog.UseVisualStyleBackColor = True
        '
        'grphostprotservice
        '
        Me.grphostprotservice.Controls.Add(Me.grpdestport)
        Me.grphostprotservice.Controls.Add(Me.grpsourceport)
        Me.grphostprotservice.Controls.Add(Me.rdoip)
        Me.grphostprotservice.Controls.Add(Me.rdoicmp)
        Me.grphostprotservice.Controls.Add(Me.rdoudp)
        Me.grphostprotservice.Controls.Add(Me.rdotcp)
        Me.grphostprotservice.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grphostprotservice.Location = New System.Drawing.Point(17, 257)
        Me.grphostprotservice.Name = "grphostprotservice"
        Me.grphostprotservice.Size = New System.Drawing.Size(594, 121)
        Me.grphostprotservice.TabIndex = 4
        Me.grphostprotservice.TabStop = False
        Me.grphostprotservice.Text = "Protocol and Service"
        '
        'grpdestport
        '
        Me.grpdestport.Controls.Add(Me.cbodestporttype)
        Me.grpdestport.Controls.Add(Me.cbodestportnum)
        Me.grpdestport.Controls.Add(Me.Label3)
        Me.grpdestport.Location = New System.Drawing.Point(309, 49)
        Me.grpdestport.Name = "grpdestport"
        Me.grpdestport.Size = New System.Drawing.Size(274, 48)
        Me.grpdestport.TabIndex = 6
        Me.grpdestport.TabStop = False
        Me.grpdestport.Text = "Destination Port"
        '
        'cbodestporttype
        '
        Me.cbodestporttype.FormattingEnabled = True
        Me.cbodestporttype.Items.AddRange(New Object() {"telnet", "ftp", "tftp", "http", "pop3"})
        Me.cbodestporttype.Location = New System.Drawing.Point(168, 17)
        Me.cbodestporttype.Name = "cbodestporttype"
        Me.cbodestporttype.Size = New System.Drawing.Size(71, 24)
        Me.cbodestporttype.TabIndex = 6
        '
        'cbodestportnum
        '
        Me.cbodestportnum.FormattingEnabled = True
        Me.cbodestportnum.Items.AddRange(New Object() {"=", ">", "<", "<>"})
        Me.cbodestportnum.Location = New System.Drawing.Point(91, 17)
        Me.cbodestportnum.Name = "cbodestportnum"
        Me.cbodestportnum.Size = New System.Drawing.Size(71, 24)
        Me.cbodestportnum.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 21)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 16)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Service"
        '
        'grpsourceport
        '
        Me.grpsourceport.Controls.Add(Me.cbosourceporttype)
        Me.grpsourceport.Controls.Add(Me.cbosourceportnum)
        Me.grpsourceport.Controls.Add(Me.Label2)
        Me.grpsourceport.Location = New System.Drawing.Point(17, 49)
        Me.grpsourceport.Name = "grpsourceport"
        Me.grpsourceport.Size = New System.Drawing.Size(274, 48)
        Me.grpsourceport.TabIndex = 5
        Me.grpsourceport.TabStop = False
        Me.grpsourceport.Text = "Source Port"
        '
        'cbosourceporttype
        '
        Me.cbosourceporttype.FormattingEnabled = True
        Me.cbosourceporttype.Items.AddRange(New Object() {"telnet", "ftp", "tftp", "http", "pop3"})
        Me.cbosourceporttype.Location = New System.Drawing.Point(171, 21)
        Me.cbosourceporttype.Name = "cbosourceporttype"
        Me.cbosourceporttype.Size = New System.Drawing.Size(55, 24)
        Me.cbosourceporttype.TabIndex = 5
        '
        'cbosourceportnum
        '
        Me.cbosourceportnum.FormattingEnabled = True
        Me.cbosourceportnum.Items.AddRange(New Object() {"=", ">", "<"})
        Me.cbosourceportnum.Location = New System.Drawing.Point(91, 20)
        Me.cbosourceportnum.Name = "cbosourceportnum"
        Me.cbosourceportnum.Size = New System.Drawing.Size(71, 24)
        Me.cbosourceportnum.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Service"
        '
        'rdoip
        '
        Me.rdoip.AutoSize = True
        Me.rdoip.Location = New System.Drawing.Point(388, 23)
        Me.rdoip.Name = "rdoip"
        Me.rdoip.Size = New System.Drawing.Size(38, 20)
        Me.rdoip.TabIndex = 3
        Me.rdoip.TabStop = True
        Me.rdoip.Text = "IP"
        Me.rdoip.UseVisualStyleBackColor = True
        '
        'rdoicmp
        '
        Me.rdoicmp.AutoSize = True
        Me.rdoicmp.Location = New System.Drawing.Point(259, 23)
        Me.rdoicmp.Name = "rdoicmp"
        Me.rdoicmp.Size = New System.Drawing.Size(58, 20)
        Me.rdoicmp.TabIndex = 2
        Me.rdoicmp.TabStop = True
        Me.rdoicmp.Text = "ICMP"
        Me.rdoicmp.UseVisualStyleBackColor = True
        '
        'rdoudp
        '
        Me.rdoudp.AutoSize = True
        Me.rdoudp.Location = New System.Drawing.Point(151, 23)
        Me.rdoudp.Name = "rdoudp"
        Me.rdoudp.Size = New System.Drawing.Size(55, 20)
        Me.rdoudp.TabIndex = 1
        Me.rdoudp.TabStop = True
        Me.rdoudp.Text = "UDP"
        Me.rdoudp.UseVisualStyleBackColor = True
        '
        'rdotcp
        '
        Me.rdotcp.AutoSize = True
        Me.rdotcp.Location = New System.Drawing.Point(17, 23)
        Me.rdotcp.Name = "rdotcp"
        Me.rdotcp.Size = New System.Drawing.Size(53, 20)
        Me.rdotcp.TabIndex = 0
        Me.rdotcp.TabStop = True
        Me.rdotcp.Text = "TCP"
        Me.rdotcp.UseVisualStyleBackColor = True
        '
        'grpdestnetwork
        '
        Me.grpdestnetwork.Controls.Add(Me.grpdwmask)
        Me.grpdestnetwork.Controls.Add(Me.grpdestipadd)
        Me.grpdestnetwork.Controls.Add(Me.lbldestwildmask)
        Me.grpdestnetwork.Controls.Add(Me.lbldestipadd)
        Me.grpdestnetwork.Controls.Add(Me.cbodesttype)
        Me.grpdestnetwork.Controls.Add(Me.Label8)
        Me.grpdestnetwork.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpdestnetwork.Location = New System.Drawing.Point(342, 86)
        Me.grpdestnetwork.Name = "grpdestnetwork"
        Me.grpdestnetwork.Size = New System.Drawing.Size(301, 157)
        Me.grpdestnetwork.TabIndex = 3
        Me.grpdestnetwork.TabStop = False
        Me.grpdestnetwork.Text = "Destination Host/Network"
        '
        'grpdwmask
        '
        Me.grpdwmask.BackColor = System.Drawing.SystemColors.Window
        Me.grpdwmask.Controls.Add(Me.txtdwmask4)
        Me.grpdwmask.Controls.Add(Me.txtdwmask1)
        Me.grpdwmask.Controls.Add(Me.Label12)
        Me.grpdwmask.Controls.Add(Me.Label13)
        Me.grpdwmask.Controls.Add(Me.txtdwmask3)
        Me.grpdwmask.Controls.Add(Me.txtdwmask2)
        Me.grpdwmask.Controls.Add(Me.Label14)
        Me.grpdwmask.Location = New System.Drawing.Point(129, 105)
        Me.grpdwmask.Margin = New System.Windows.Forms.Padding(4)
        Me.grpdwmask.Name = "grpdwmask"
        Me.grpdwmask.Padding = New System.Windows.Forms.Padding(4)
        Me.grpdwmask.Size = New System.Drawing.Size(165, 32)
        Me.grpdwmask.TabIndex = 15
        Me.grpdwmask.TabStop = False
        '
        'txtdwmask4
        '
        Me.txtdwmask4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtdwmask4.Location = New System.Drawing.Point(133, 12)
        Me.txtdwmask4.Margin = New System.Windows.Forms.Padding(4)
        Me.txtdwmask4.MaxLength = 3
        Me.txtdwmask4.Name = "txtdwmask4"
        Me.txtdwmask4.Size = New System.Drawing.Size(25, 15)
        Me.txtdwmask4.TabIndex = 7
        '
        'txtdwmask1
        '
        Me.txtdwmask1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtdwmask1.Location = New System.Drawing.Point(8, 12)
        Me.txtdwmask1.Margin = New System.Windows.Forms.Padding(4)
        Me.txtdwmask1.MaxLength = 3
        Me.txtdwmask1.Name = "txtdwmask1"
        Me.txtdwmask1.Size = New System.Drawing.Size(25, 15)
        Me.txtdwmask1.TabIndex = 4
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(119, 12)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(11, 16)
        Me.Label12.TabIndex = 5
        Me.Label12.Text = "."
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(37, 12)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(11, 16)
        Me.Label13.TabIndex = 1
        Me.Label13.Text = "."
        '
        'txtdwmask3
        '
        Me.txtdwmask3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtdwmask3.Location = New System.Drawing.Point(92, 12)
        Me.txtdwmask3.Margin = New System.Windows.Forms.Padding(4)
        Me.txtdwmask3.MaxLength = 3
        Me.txtdwmask3.Name = "txtdwmask3"
        Me.txtdwmask3.Size = New System.Drawing.Size(23, 15)
        Me.txtdwmask3.TabIndex = 6
        '
        'txtdwmask2
        '
        Me.txtdwmask2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtdwmask2.Location = New System.Drawing.Point(51, 12)
        Me.txtdwmask2.Margin = New System.Windows.Forms.Padding(4)
        Me.txtdwmask2.MaxLength = 3
        Me.txtdwmask2.Name = "txtdwmask2"
        Me.txtdwmask2.Size = New System.Drawing.Size(23, 15)
        Me.txtdwmask2.TabIndex = 5
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(80, 12)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(11, 16)
        Me.Label14.TabIndex = 3
        Me.Label14.Text = "."
        '
        'grpdestipadd
        '
        Me.grpdestipadd.BackColor = System.Drawing.SystemColors.Window
        Me.grpdestipadd.Controls.Add(Me.txtdipadd4)
        Me.grpdestipadd.Controls.Add(Me.txtdipadd1)
        Me.grpdestipadd.Controls.Add(Me.Label5)
        Me.grpdestipadd.Controls.Add(Me.Label6)
        Me.grpdestipadd.Controls.Add(Me.txtdipadd3)
        Me.grpdestipadd.Controls.Add(Me.txtdipadd2)
        Me.grpdestipadd.Controls.Add(Me.Label7)
        Me.grpdestipadd.Location = New System.Drawing.Point(127, 65)
        Me.grpdestipadd.Margin = New System.Windows.Forms.Padding(4)
        Me.grpdestipadd.Name = "grpdestipadd"
        Me.grpdestipadd.Padding = New System.Windows.Forms.Padding(4)
        Me.grpdestipadd.Size = New System.Drawing.Size(165, 32)
        Me.grpdestipadd.TabIndex = 14
        Me.grpdestipadd.TabStop = False
        '
        'txtdipadd4
        '
        Me.txtdipadd4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtdipadd4.Location = New System.Drawing.Point(133, 12)
        Me.txtdipadd4.Margin = New System.Windows.Forms.Padding(4)
        Me.txtdipadd4.MaxLength = 3
        Me.txtdipadd4.Name = "txtdipadd4"
        Me.txtdipadd4.Size = New System.Drawing.Size(25, 15)
        Me.txtdipadd4.TabIndex = 7
        '
        'txtdipadd1
        '
        Me.txtdipadd1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtdipadd1.Location = New System.Drawing.Point(8, 12)
        Me.txtdipadd1.Margin = New System.Windows.Forms.Padding(4)
        Me.txtdipadd1.MaxLength = 3
        Me.txtdipadd1.Name = "txtdipadd1"
        Me.txtdipadd1.Size = New System.Drawing.Size(25, 15)
        Me.txtdipadd1.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(119, 12)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(11, 16)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "."
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(37, 12)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(11, 16)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "."
        '
        'txtdipadd3
        '
        Me.txtdipadd3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtdipadd3.Location = New System.Drawing.Point(92, 12)
        Me.txtdipadd3.Margin = New System.Windows.Forms.Padding(4)
        Me.txtdipadd3.MaxLength = 3
        Me.txtdipadd3.Name = "txtdipadd3"
        Me.txtdipadd3.Size = New System.Drawing.Size(23, 15)
        Me.txtdipadd3.TabIndex = 6
        '
        'txtdipadd2
        '
        Me.txtdipadd2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtdipadd2.Location = New System.Drawing.Point(51, 12)
        Me.txtdipadd2.Margin = New System.Windows.Forms.Padding(4)
        Me.txtdipadd2.MaxLength = 3
        Me.txtdipadd2.Name = "txtdipadd2"
        Me.txtdipadd2.Size = New System.Drawing.Size(23, 15)
        Me.txtdipadd2.TabIndex = 5
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(80, 12)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(11, 16)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "."
        '
        'lbldestwildmask
        '
        Me.lbldestwildmask.AutoSize = True
        Me.lbldestwildmask.Location = New System.Drawing.Point(13, 115)
        Me.lbldestwildmask.Name = "lbldestwildmask"
        Me.lbldestwildmask.Size = New System.Drawing.Size(104, 16)
        Me.lbldestwildmask.TabIndex = 5
        Me.lbldestwildmask.Text = "Wildcard Mask :"
        '
        'lbldestipadd
        '
        Me.lbldestipadd.AutoSize = True
        Me.lbldestipadd.Location = New System.Drawing.Point(13, 73)
        Me.lbldestipadd.Name = "lbldestipadd"
        Me.lbldestipadd.Size = New System.Drawing.Size(80, 16)
        Me.lbldestipadd.TabIndex = 3
        Me.lbldestipadd.Text = "IP Address :"
        '
        'cbodesttype
        '
        Me.cbodesttype.FormattingEnabled = True
        Me.cbodesttype.Location = New System.Drawing.Point(127, 29)
        Me.cbodesttype.Name = "cbodesttype"
        Me.cbodesttype.Size = New System.Drawing.Size(165, 24)
        Me.cbodesttype.TabIndex = 2
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(13, 29)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(46, 16)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Type :"
        '
        'grphostnetwork
        '
        Me.grphostnetwork.Controls.Add(Me.grpswmask)
        Me.grphostnetwork.Controls.Add(Me.grpsourceipadd)
        Me.grphostnetwork.Controls.Add(Me.lblsourcemask)
        Me.grphostnetwork.Controls.Add(Me.lblsourceipadd)
        Me.grphostnetwork.Controls.Add(Me.cbosourcetype)
        Me.grphostnetwork.Controls.Add(Me.Label4)
        Me.grphostnetwork.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grphostnetwork.Location = New System.Drawing.Point(17, 86)
        Me.grphostnetwork.Name = "grphostnetwork"
        Me.grphostnetwork.Size = New System.Drawing.Size(304, 157)
        Me.grphostnetwork.TabIndex = 2
        Me.grphostnetwork.TabStop = False
        Me.grphostnetwork.Text = "Source Host/Network"
        '
        'grpswmask
        '
        Me.grpswmask.BackColor = System.Drawing.SystemColors.Window
        Me.grpswmask.Controls.Add(Me.txtswmask4)
        Me.grpswmask.Controls.Add(Me.txtswmask1)
        Me.grpswmask.Controls.Add(Me.Label9)
        Me.grpswmask.Controls.Add(Me.Label10)
        Me.grpswmask.Controls.Add(Me.txtswmask3)
        Me.grpswmask.Controls.Add(Me.txtswmask2)
        Me.grpswmask.Controls.Add(Me.Label11)
        Me.grpswmask.Location = New System.Drawing.Point(120, 96)
        Me.grpswmask.Margin = New System.Windows.Forms.Padding(4)
        Me.grpswmask.Name = "grpswmask"
        Me.grpswmask.Padding = New System.Windows.Forms.Padding(4)
        Me.grpswmask.Size = New System.Drawing.Size(165, 32)
        Me.grpswmask.TabIndex = 15
        Me.grpswmask.TabStop = False
        '
        'txtswmask4
        '
        Me.txtswmask4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtswmask4.Location = New System.Drawing.Point(133, 12)
        Me.txtswmask4.Margin = New System.Windows.Forms.Padding(4)
        Me.txtswmask4.MaxLength = 3
        Me.txtswmask4.Name = "txtswmask4"
        Me.txtswmask4.Size = New System.Drawing.Size(25, 15)
        Me.txtswmask4.TabIndex = 7
        '
        'txtswmask1
        '
        Me.txtswmask1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtswmask1.Location = New System.Drawing.Point(8, 12)
        Me.txtswmask1.Margin = New System.Windows.Forms.Padding(4)
        Me.txtswmask1.MaxLength = 3
        Me.txtswmask1.Name = "txtswmask1"
        Me.txtswmask1.Size = New System.Drawing.Size(25, 15)
        Me.txtswmask1.TabIndex = 4
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(119, 12)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(11, 16)
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "."
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(37, 12)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(11, 16)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "."
        '
        'txtswmask3
        '
        Me.txtswmask3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtswmask3.Location = New System.Drawing.Point(92, 12)
        Me.txtswmask3.Margin = New System.Windows.Forms.Padding(4)
        Me.txtswmask3.MaxLength = 3
        Me.txtswmask3.Name = "txtswmask3"
        Me.txtswmask3.Size = New System.Drawing.Size(23, 15)
        Me.txtswmask3.TabIndex = 6
        '
        'txtswmask2
        '
        Me.txtswmask2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtswmask2.Location = New System.Drawing.Point(51, 12)
        Me.txtswmask2.Margin = New System.Windows.Forms.Padding(4)
        Me.txtswmask2.MaxLength = 3
        Me.txtswmask2.Name = "txtswmask2"
        Me.txtswmask2.Size = New System.Drawing.Size(23, 15)
        Me.txtswmask2.TabIndex = 5
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(80, 12)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(11, 16)
        Me.Label11.TabIndex = 3
        Me.Label11.Text = "."
        '
        'grpsourceipadd
        '
        Me.grpsourceipadd.BackColor = System.Drawing.SystemColors.Window
        Me.grpsourceipadd.Controls.Add(Me.txtsipadd4)
        Me.grpsourceipadd.Controls.Add(Me.txtsipadd1)
        Me.grpsourceipadd.Controls.Add(Me.lblstartipadd3)
        Me.grpsourceipadd.Controls.Add(Me.lblstartipadd1)
        Me.grpsourceipadd.Controls.Add(Me.txtsipadd3)
        Me.grpsourceipadd.Controls.Add(Me.txtsipadd2)
        Me.grpsourceipadd.Controls.Add(Me.lblstartipadd2)
        Me.grpsourceipadd.Location = New System.Drawing.Point(120, 57)
        Me.grpsourceipadd.Margin = New System.Windows.Forms.Padding(4)
        Me.grpsourceipadd.Name = "grpsourceipadd"
        Me.grpsourceipadd.Padding = New System.Windows.Forms.Padding(4)
        Me.grpsourceipadd.Size = New System.Drawing.Size(165, 32)
        Me.grpsourceipadd.TabIndex = 14
        Me.grpsourceipadd.TabStop = False
        '
        'txtsipadd4
        '
        Me.txtsipadd4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtsipadd4.Location = New System.Drawing.Point(133, 12)
        Me.txtsipadd4.Margin = New System.Windows.Forms.Padding(4)
        Me.txtsipadd4.MaxLength = 3
        Me.txtsipadd4.Name = "txtsipadd4"
        Me.txtsipadd4.Size = New System.Drawing.Size(25, 15)
        Me.txtsipadd4.TabIndex = 7
        '
        'txtsipadd1
        '
        Me.txtsipadd1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtsipadd1.Location = New System.Drawing.Point(8, 12)
        Me.txtsipadd1.Margin = New System.Windows.Forms.Padding(4)
        Me.txtsipadd1.MaxLength = 3
        Me.txtsipadd1.Name = "txtsipadd1"
        Me.txtsipadd1.Size = New System.Drawing.Size(25, 15)
        Me.txtsipadd1.TabIndex = 4
        '
        'lblstartipadd3
        '
        Me.lblstartipadd3.AutoSize = True
        Me.lblstartipadd3.Location = New System.Drawing.Point(119, 12)
        Me.lblstartipadd3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblstartipadd3.Name = "lblstartipadd3"
        Me.lblstartipadd3.Size = New System.Drawing.Size(11, 16)
        Me.lblstartipadd3.TabIndex = 5
        Me.lblstartipadd3.Text = "."
        '
        'lblstartipadd1
        '
        Me.lblstartipadd1.AutoSize = True
        Me.lblstartipadd1.Location = New System.Drawing.Point(37, 12)
        Me.lblstartipadd1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblstartipadd1.Name = "lblstartipadd1"
        Me.lblstartipadd1.Size = New System.Drawing.Size(11, 16)
        Me.lblstartipadd1.TabIndex = 1
        Me.lblstartipadd1.Text = "."
        '
        'txtsipadd3
        '
        Me.txtsipadd3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtsipadd3.Location = New System.Drawing.Point(92, 12)
        Me.txtsipadd3.Margin = New System.Windows.Forms.Padding(4)
        Me.txtsipadd3.MaxLength = 3
        Me.txtsipadd3.Name = "txtsipadd3"
        Me.txtsipadd3.Size = New System.Drawing.Size(23, 15)
        Me.txtsipadd3.TabIndex = 6
        '
        'txtsipadd2
        '
        Me.txtsipadd2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtsipadd2.Location = New System.Drawing.Point(51, 12)
        Me.txtsipadd2.Margin = New System.Windows.Forms.Padding(4)
        Me.txtsipadd2.MaxLength = 3
        Me.txtsipadd2.Name = "txtsipadd2"
        Me.txtsipadd2.Size = New System.Drawing.Size(23, 15)
        Me.txtsipadd2.TabIndex = 5
        '
        'lblstartipadd2
        '
        Me.lblstartipadd2.AutoSize = True
        Me.lblstartipadd2.Location = New System.Drawing.Point(80, 12)
        Me.lblstartipadd2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblstartipadd2.Name = "lblstartipadd2"
        Me.lblstartipadd2.Size = New System.Drawing.Size(11, 16)
        Me.lblstartipadd2.TabIndex = 3
        Me.lblstartipadd2.Text = "."
        '
        'lblsourcemask
        '
        Me.lblsourcemask.AutoSize = True
        Me.lblsourcemask.Location = New System.Drawing.Point(6, 107)
        Me.lblsourcemask.Name = "lblsourcemask"
        Me.lblsourcemask.Size = New System.Drawing.Size(104, 16)
        Me.lblsourcemask.TabIndex = 4
        Me.lblsourcemask.Text = "Wildcard Mask :"
        '
        'lblsourceipadd
        '
        Me.lblsourceipadd.AutoSize = True
        Me.lblsourceipadd.Location = New System.Drawing.Point(7, 67)
        Me.lblsourceipadd.Name = "lblsourceipadd"
        Me.lblsourceipadd.Size = New System.Drawing.Size(80, 16)
        Me.lblsourceipadd.TabIndex = 2
        Me.lblsourceipadd.Text = "IP Address :"
        '
        'cbosourcetype
        '
        Me.cbosourcetype.FormattingEnabled = True
        Me.cbosourcetype.Location = New System.Drawing.Point(120, 26)
        Me.cbosourcetype.Name = "cbosourcetype"
        Me.cbosourcetype.Size = New System.Drawing.Size(165, 24)
        Me.cbosourcetype.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 29)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(46, 16)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Type :"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtacldes)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(276, 17)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(367, 60)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Description"
        Me.GroupBox2.Visible = False
        '
        'txtacldes
        '
        Me.txtacldes.Location = New System.Drawing.Point(6, 21)
        Me.txtacldes.Multiline = True
        Me.txtacldes.Name = "txtacldes"
        Me.txtacldes.Size = New System.Drawing.Size(338, 33)
        Me.txtacldes.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cboaction)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(13, 17)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(256, 62)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Action"
        '
        'cboaction
        '
        Me.cboaction.FormattingEnabled = True
        Me.cboaction.Items.AddRange(New Object() {"permit", "deny"})
        Me.cboaction.Location = New System.Drawing.Point(124, 19)
        Me.cboaction.Name = "cboaction"
        Me.cboaction.Size = New System.Drawing.Size(119, 24)
        Me.cboaction.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(103, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select an action"
        '
        'frmaddaclruleentry
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(681, 444)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmaddaclruleentry"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ACL Rule Entry"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.grphostprotservice.ResumeLayout(False)
        Me.grphostprotservice.PerformLayout()
        Me.grpdestport.ResumeLayout(False)
        Me.grpdestport.PerformLayout()
        Me.grpsourceport.ResumeLayout(False)
        Me.grpsourceport.PerformLayout()
        Me.grpdestnetwork.ResumeLayout(False)
        Me.grpdestnetwork.PerformLayout()
        Me.grpdwmask.ResumeLayout(False)
        Me.grpdwmask.PerformLayout()
        Me.grpdestipadd.ResumeLayout(False)
        Me.grpdestipadd.PerformLayout()
        Me.grphostnetwork.ResumeLayout(False)
        Me.grphostnetwork.PerformLayout()
        Me.grpswmask.ResumeLayout(False)
        Me.grpswmask.PerformLayout()
        Me.grpsourceipadd.ResumeLayout(False)
        Me.grpsourceipadd.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
