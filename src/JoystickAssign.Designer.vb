Partial Friend Class JoystickAssign
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JoystickAssign))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command2 = New System.Windows.Forms.Button
        Me.Check2 = New System.Windows.Forms.CheckBox
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me._Option2_27 = New System.Windows.Forms.RadioButton
        Me._Option2_26 = New System.Windows.Forms.RadioButton
        Me._Option2_25 = New System.Windows.Forms.RadioButton
        Me._Option2_24 = New System.Windows.Forms.RadioButton
        Me._Option2_23 = New System.Windows.Forms.RadioButton
        Me._Option2_22 = New System.Windows.Forms.RadioButton
        Me._Option2_21 = New System.Windows.Forms.RadioButton
        Me._Option2_20 = New System.Windows.Forms.RadioButton
        Me._Option2_19 = New System.Windows.Forms.RadioButton
        Me._Option2_18 = New System.Windows.Forms.RadioButton
        Me._Option2_17 = New System.Windows.Forms.RadioButton
        Me._Option2_16 = New System.Windows.Forms.RadioButton
        Me._Option2_15 = New System.Windows.Forms.RadioButton
        Me._Option2_14 = New System.Windows.Forms.RadioButton
        Me._Option2_13 = New System.Windows.Forms.RadioButton
        Me._Option2_12 = New System.Windows.Forms.RadioButton
        Me._Option2_11 = New System.Windows.Forms.RadioButton
        Me._Option2_10 = New System.Windows.Forms.RadioButton
        Me._Option2_0 = New System.Windows.Forms.RadioButton
        Me._Option2_1 = New System.Windows.Forms.RadioButton
        Me._Option2_2 = New System.Windows.Forms.RadioButton
        Me._Option2_3 = New System.Windows.Forms.RadioButton
        Me._Option2_4 = New System.Windows.Forms.RadioButton
        Me._Option2_5 = New System.Windows.Forms.RadioButton
        Me._Option2_6 = New System.Windows.Forms.RadioButton
        Me._Option2_7 = New System.Windows.Forms.RadioButton
        Me._Option2_8 = New System.Windows.Forms.RadioButton
        Me._Option2_9 = New System.Windows.Forms.RadioButton
        Me.Text1 = New System.Windows.Forms.TextBox
        Me.Combo1 = New System.Windows.Forms.ComboBox
        Me.Picture1 = New System.Windows.Forms.PictureBox
        Me.Command1 = New System.Windows.Forms.Button
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me._Combo2_7 = New System.Windows.Forms.ComboBox
        Me._Combo2_6 = New System.Windows.Forms.ComboBox
        Me._Combo2_5 = New System.Windows.Forms.ComboBox
        Me._Combo2_4 = New System.Windows.Forms.ComboBox
        Me._Combo2_3 = New System.Windows.Forms.ComboBox
        Me._Combo2_2 = New System.Windows.Forms.ComboBox
        Me._Combo2_1 = New System.Windows.Forms.ComboBox
        Me._Combo2_0 = New System.Windows.Forms.ComboBox
        Me._Check1_7 = New System.Windows.Forms.CheckBox
        Me._Picture5_7 = New System.Windows.Forms.Panel
        Me._Picture6_7 = New System.Windows.Forms.PictureBox
        Me._Picture5_6 = New System.Windows.Forms.Panel
        Me._Picture6_6 = New System.Windows.Forms.PictureBox
        Me._Check1_6 = New System.Windows.Forms.CheckBox
        Me._Picture5_5 = New System.Windows.Forms.Panel
        Me._Picture6_5 = New System.Windows.Forms.PictureBox
        Me._Check1_5 = New System.Windows.Forms.CheckBox
        Me._Check1_4 = New System.Windows.Forms.CheckBox
        Me._Picture5_4 = New System.Windows.Forms.Panel
        Me._Picture6_4 = New System.Windows.Forms.PictureBox
        Me._Picture5_0 = New System.Windows.Forms.Panel
        Me._Picture6_0 = New System.Windows.Forms.PictureBox
        Me._Check1_0 = New System.Windows.Forms.CheckBox
        Me._Check1_1 = New System.Windows.Forms.CheckBox
        Me._Picture5_1 = New System.Windows.Forms.Panel
        Me._Picture6_1 = New System.Windows.Forms.PictureBox
        Me._Picture5_2 = New System.Windows.Forms.Panel
        Me._Picture6_2 = New System.Windows.Forms.PictureBox
        Me._Picture5_3 = New System.Windows.Forms.Panel
        Me._Picture6_3 = New System.Windows.Forms.PictureBox
        Me._Check1_2 = New System.Windows.Forms.CheckBox
        Me._Check1_3 = New System.Windows.Forms.CheckBox
        Me._Label1_13 = New System.Windows.Forms.Label
        Me._Label1_11 = New System.Windows.Forms.Label
        Me._Label1_10 = New System.Windows.Forms.Label
        Me._Label1_9 = New System.Windows.Forms.Label
        Me._Label1_6 = New System.Windows.Forms.Label
        Me._Label1_7 = New System.Windows.Forms.Label
        Me._Label1_8 = New System.Windows.Forms.Label
        Me._Label1_0 = New System.Windows.Forms.Label
        Me._Label1_1 = New System.Windows.Forms.Label
        Me._Label1_2 = New System.Windows.Forms.Label
        Me._Label1_3 = New System.Windows.Forms.Label
        Me._Label1_4 = New System.Windows.Forms.Label
        Me.List2 = New System.Windows.Forms.ListBox
        Me._Label1_12 = New System.Windows.Forms.Label
        Me._Label1_5 = New System.Windows.Forms.Label
        Me._Image1_8 = New System.Windows.Forms.PictureBox
        Me._Image1_7 = New System.Windows.Forms.PictureBox
        Me._Image1_6 = New System.Windows.Forms.PictureBox
        Me._Image1_5 = New System.Windows.Forms.PictureBox
        Me._Image1_4 = New System.Windows.Forms.PictureBox
        Me._Image1_3 = New System.Windows.Forms.PictureBox
        Me._Image1_2 = New System.Windows.Forms.PictureBox
        Me._Image1_1 = New System.Windows.Forms.PictureBox
        Me._Image1_0 = New System.Windows.Forms.PictureBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Check1 = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
        Me.Combo2 = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me.components)
        Me.Image1 = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
        Me.Label1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.Option2 = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.Picture5 = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
        Me.Picture6 = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
        Me.Frame2.SuspendLayout()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame1.SuspendLayout()
        Me._Picture5_7.SuspendLayout()
        CType(Me._Picture6_7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._Picture5_6.SuspendLayout()
        CType(Me._Picture6_6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._Picture5_5.SuspendLayout()
        CType(Me._Picture6_5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._Picture5_4.SuspendLayout()
        CType(Me._Picture6_4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._Picture5_0.SuspendLayout()
        CType(Me._Picture6_0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._Picture5_1.SuspendLayout()
        CType(Me._Picture6_1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._Picture5_2.SuspendLayout()
        CType(Me._Picture6_2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._Picture5_3.SuspendLayout()
        CType(Me._Picture6_3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._Image1_8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._Image1_7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._Image1_6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._Image1_5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._Image1_4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._Image1_3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._Image1_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._Image1_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._Image1_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Check1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Combo2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Option2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(440, 16)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(89, 19)
        Me.Command2.TabIndex = 44
        Me.Command2.Text = "Calibrate"
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Check2
        '
        Me.Check2.BackColor = System.Drawing.SystemColors.Control
        Me.Check2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check2.Location = New System.Drawing.Point(504, 403)
        Me.Check2.Name = "Check2"
        Me.Check2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check2.Size = New System.Drawing.Size(94, 30)
        Me.Check2.TabIndex = 38
        Me.Check2.Text = "Use POV"
        Me.Check2.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me._Option2_27)
        Me.Frame2.Controls.Add(Me._Option2_26)
        Me.Frame2.Controls.Add(Me._Option2_25)
        Me.Frame2.Controls.Add(Me._Option2_24)
        Me.Frame2.Controls.Add(Me._Option2_23)
        Me.Frame2.Controls.Add(Me._Option2_22)
        Me.Frame2.Controls.Add(Me._Option2_21)
        Me.Frame2.Controls.Add(Me._Option2_20)
        Me.Frame2.Controls.Add(Me._Option2_19)
        Me.Frame2.Controls.Add(Me._Option2_18)
        Me.Frame2.Controls.Add(Me._Option2_17)
        Me.Frame2.Controls.Add(Me._Option2_16)
        Me.Frame2.Controls.Add(Me._Option2_15)
        Me.Frame2.Controls.Add(Me._Option2_14)
        Me.Frame2.Controls.Add(Me._Option2_13)
        Me.Frame2.Controls.Add(Me._Option2_12)
        Me.Frame2.Controls.Add(Me._Option2_11)
        Me.Frame2.Controls.Add(Me._Option2_10)
        Me.Frame2.Controls.Add(Me._Option2_0)
        Me.Frame2.Controls.Add(Me._Option2_1)
        Me.Frame2.Controls.Add(Me._Option2_2)
        Me.Frame2.Controls.Add(Me._Option2_3)
        Me.Frame2.Controls.Add(Me._Option2_4)
        Me.Frame2.Controls.Add(Me._Option2_5)
        Me.Frame2.Controls.Add(Me._Option2_6)
        Me.Frame2.Controls.Add(Me._Option2_7)
        Me.Frame2.Controls.Add(Me._Option2_8)
        Me.Frame2.Controls.Add(Me._Option2_9)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(8, 341)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(236, 124)
        Me.Frame2.TabIndex = 26
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Button Assignments to Functions"
        '
        '_Option2_27
        '
        Me._Option2_27.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_27.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_27.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_27.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_27.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_27, CType(27, Short))
        Me._Option2_27.Location = New System.Drawing.Point(200, 96)
        Me._Option2_27.Name = "_Option2_27"
        Me._Option2_27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_27.Size = New System.Drawing.Size(27, 20)
        Me._Option2_27.TabIndex = 57
        Me._Option2_27.TabStop = True
        Me._Option2_27.Text = "28"
        Me._Option2_27.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_27.UseVisualStyleBackColor = False
        '
        '_Option2_26
        '
        Me._Option2_26.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_26.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_26.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_26.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_26.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_26, CType(26, Short))
        Me._Option2_26.Location = New System.Drawing.Point(168, 96)
        Me._Option2_26.Name = "_Option2_26"
        Me._Option2_26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_26.Size = New System.Drawing.Size(27, 20)
        Me._Option2_26.TabIndex = 56
        Me._Option2_26.TabStop = True
        Me._Option2_26.Text = "27"
        Me._Option2_26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_26.UseVisualStyleBackColor = False
        '
        '_Option2_25
        '
        Me._Option2_25.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_25.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_25.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_25.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_25.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_25, CType(25, Short))
        Me._Option2_25.Location = New System.Drawing.Point(136, 96)
        Me._Option2_25.Name = "_Option2_25"
        Me._Option2_25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_25.Size = New System.Drawing.Size(27, 20)
        Me._Option2_25.TabIndex = 55
        Me._Option2_25.TabStop = True
        Me._Option2_25.Text = "26"
        Me._Option2_25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_25.UseVisualStyleBackColor = False
        '
        '_Option2_24
        '
        Me._Option2_24.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_24.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_24.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_24.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_24, CType(24, Short))
        Me._Option2_24.Location = New System.Drawing.Point(104, 96)
        Me._Option2_24.Name = "_Option2_24"
        Me._Option2_24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_24.Size = New System.Drawing.Size(27, 20)
        Me._Option2_24.TabIndex = 54
        Me._Option2_24.TabStop = True
        Me._Option2_24.Text = "25"
        Me._Option2_24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_24.UseVisualStyleBackColor = False
        '
        '_Option2_23
        '
        Me._Option2_23.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_23.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_23.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_23.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_23.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_23, CType(23, Short))
        Me._Option2_23.Location = New System.Drawing.Point(72, 96)
        Me._Option2_23.Name = "_Option2_23"
        Me._Option2_23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_23.Size = New System.Drawing.Size(27, 20)
        Me._Option2_23.TabIndex = 53
        Me._Option2_23.TabStop = True
        Me._Option2_23.Text = "24"
        Me._Option2_23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_23.UseVisualStyleBackColor = False
        '
        '_Option2_22
        '
        Me._Option2_22.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_22.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_22.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_22.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_22, CType(22, Short))
        Me._Option2_22.Location = New System.Drawing.Point(40, 96)
        Me._Option2_22.Name = "_Option2_22"
        Me._Option2_22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_22.Size = New System.Drawing.Size(27, 20)
        Me._Option2_22.TabIndex = 52
        Me._Option2_22.TabStop = True
        Me._Option2_22.Text = "23"
        Me._Option2_22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_22.UseVisualStyleBackColor = False
        '
        '_Option2_21
        '
        Me._Option2_21.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_21.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_21.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_21.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_21, CType(21, Short))
        Me._Option2_21.Location = New System.Drawing.Point(8, 96)
        Me._Option2_21.Name = "_Option2_21"
        Me._Option2_21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_21.Size = New System.Drawing.Size(27, 20)
        Me._Option2_21.TabIndex = 51
        Me._Option2_21.TabStop = True
        Me._Option2_21.Text = "22"
        Me._Option2_21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_21.UseVisualStyleBackColor = False
        '
        '_Option2_20
        '
        Me._Option2_20.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_20.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_20.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_20.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_20, CType(20, Short))
        Me._Option2_20.Location = New System.Drawing.Point(200, 72)
        Me._Option2_20.Name = "_Option2_20"
        Me._Option2_20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_20.Size = New System.Drawing.Size(27, 20)
        Me._Option2_20.TabIndex = 50
        Me._Option2_20.TabStop = True
        Me._Option2_20.Text = "21"
        Me._Option2_20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_20.UseVisualStyleBackColor = False
        '
        '_Option2_19
        '
        Me._Option2_19.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_19.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_19.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_19.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_19, CType(19, Short))
        Me._Option2_19.Location = New System.Drawing.Point(168, 72)
        Me._Option2_19.Name = "_Option2_19"
        Me._Option2_19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_19.Size = New System.Drawing.Size(27, 20)
        Me._Option2_19.TabIndex = 49
        Me._Option2_19.TabStop = True
        Me._Option2_19.Text = "20"
        Me._Option2_19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_19.UseVisualStyleBackColor = False
        '
        '_Option2_18
        '
        Me._Option2_18.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_18.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_18.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_18.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_18, CType(18, Short))
        Me._Option2_18.Location = New System.Drawing.Point(136, 72)
        Me._Option2_18.Name = "_Option2_18"
        Me._Option2_18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_18.Size = New System.Drawing.Size(27, 20)
        Me._Option2_18.TabIndex = 48
        Me._Option2_18.TabStop = True
        Me._Option2_18.Text = "19"
        Me._Option2_18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_18.UseVisualStyleBackColor = False
        '
        '_Option2_17
        '
        Me._Option2_17.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_17.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_17.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_17.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_17, CType(17, Short))
        Me._Option2_17.Location = New System.Drawing.Point(104, 72)
        Me._Option2_17.Name = "_Option2_17"
        Me._Option2_17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_17.Size = New System.Drawing.Size(27, 20)
        Me._Option2_17.TabIndex = 47
        Me._Option2_17.TabStop = True
        Me._Option2_17.Text = "18"
        Me._Option2_17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_17.UseVisualStyleBackColor = False
        '
        '_Option2_16
        '
        Me._Option2_16.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_16.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_16.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_16.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_16, CType(16, Short))
        Me._Option2_16.Location = New System.Drawing.Point(72, 72)
        Me._Option2_16.Name = "_Option2_16"
        Me._Option2_16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_16.Size = New System.Drawing.Size(27, 20)
        Me._Option2_16.TabIndex = 46
        Me._Option2_16.TabStop = True
        Me._Option2_16.Text = "17"
        Me._Option2_16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_16.UseVisualStyleBackColor = False
        '
        '_Option2_15
        '
        Me._Option2_15.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_15.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_15.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_15.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_15, CType(15, Short))
        Me._Option2_15.Location = New System.Drawing.Point(40, 72)
        Me._Option2_15.Name = "_Option2_15"
        Me._Option2_15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_15.Size = New System.Drawing.Size(27, 20)
        Me._Option2_15.TabIndex = 45
        Me._Option2_15.TabStop = True
        Me._Option2_15.Text = "16"
        Me._Option2_15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_15.UseVisualStyleBackColor = False
        '
        '_Option2_14
        '
        Me._Option2_14.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_14.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_14.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_14.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_14, CType(14, Short))
        Me._Option2_14.Location = New System.Drawing.Point(8, 72)
        Me._Option2_14.Name = "_Option2_14"
        Me._Option2_14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_14.Size = New System.Drawing.Size(27, 20)
        Me._Option2_14.TabIndex = 43
        Me._Option2_14.TabStop = True
        Me._Option2_14.Text = "15"
        Me._Option2_14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_14.UseVisualStyleBackColor = False
        '
        '_Option2_13
        '
        Me._Option2_13.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_13.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_13.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_13.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_13, CType(13, Short))
        Me._Option2_13.Location = New System.Drawing.Point(200, 48)
        Me._Option2_13.Name = "_Option2_13"
        Me._Option2_13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_13.Size = New System.Drawing.Size(27, 20)
        Me._Option2_13.TabIndex = 42
        Me._Option2_13.TabStop = True
        Me._Option2_13.Text = "14"
        Me._Option2_13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_13.UseVisualStyleBackColor = False
        '
        '_Option2_12
        '
        Me._Option2_12.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_12.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_12.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_12.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_12, CType(12, Short))
        Me._Option2_12.Location = New System.Drawing.Point(168, 48)
        Me._Option2_12.Name = "_Option2_12"
        Me._Option2_12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_12.Size = New System.Drawing.Size(27, 20)
        Me._Option2_12.TabIndex = 41
        Me._Option2_12.TabStop = True
        Me._Option2_12.Text = "13"
        Me._Option2_12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_12.UseVisualStyleBackColor = False
        '
        '_Option2_11
        '
        Me._Option2_11.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_11.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_11.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_11, CType(11, Short))
        Me._Option2_11.Location = New System.Drawing.Point(136, 48)
        Me._Option2_11.Name = "_Option2_11"
        Me._Option2_11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_11.Size = New System.Drawing.Size(27, 20)
        Me._Option2_11.TabIndex = 40
        Me._Option2_11.TabStop = True
        Me._Option2_11.Text = "12"
        Me._Option2_11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_11.UseVisualStyleBackColor = False
        '
        '_Option2_10
        '
        Me._Option2_10.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_10.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_10, CType(10, Short))
        Me._Option2_10.Location = New System.Drawing.Point(104, 48)
        Me._Option2_10.Name = "_Option2_10"
        Me._Option2_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_10.Size = New System.Drawing.Size(27, 20)
        Me._Option2_10.TabIndex = 39
        Me._Option2_10.TabStop = True
        Me._Option2_10.Text = "11"
        Me._Option2_10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_10.UseVisualStyleBackColor = False
        '
        '_Option2_0
        '
        Me._Option2_0.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_0.BackColor = System.Drawing.Color.Red
        Me._Option2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_0, CType(0, Short))
        Me._Option2_0.Location = New System.Drawing.Point(8, 24)
        Me._Option2_0.Name = "_Option2_0"
        Me._Option2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_0.Size = New System.Drawing.Size(27, 20)
        Me._Option2_0.TabIndex = 36
        Me._Option2_0.TabStop = True
        Me._Option2_0.Text = "1"
        Me._Option2_0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_0.UseVisualStyleBackColor = False
        '
        '_Option2_1
        '
        Me._Option2_1.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_1.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_1, CType(1, Short))
        Me._Option2_1.Location = New System.Drawing.Point(40, 24)
        Me._Option2_1.Name = "_Option2_1"
        Me._Option2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_1.Size = New System.Drawing.Size(27, 20)
        Me._Option2_1.TabIndex = 35
        Me._Option2_1.TabStop = True
        Me._Option2_1.Text = "2"
        Me._Option2_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_1.UseVisualStyleBackColor = False
        '
        '_Option2_2
        '
        Me._Option2_2.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_2.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_2, CType(2, Short))
        Me._Option2_2.Location = New System.Drawing.Point(72, 26)
        Me._Option2_2.Name = "_Option2_2"
        Me._Option2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_2.Size = New System.Drawing.Size(27, 20)
        Me._Option2_2.TabIndex = 34
        Me._Option2_2.TabStop = True
        Me._Option2_2.Text = "3"
        Me._Option2_2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_2.UseVisualStyleBackColor = False
        '
        '_Option2_3
        '
        Me._Option2_3.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_3.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_3, CType(3, Short))
        Me._Option2_3.Location = New System.Drawing.Point(104, 26)
        Me._Option2_3.Name = "_Option2_3"
        Me._Option2_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_3.Size = New System.Drawing.Size(27, 20)
        Me._Option2_3.TabIndex = 33
        Me._Option2_3.TabStop = True
        Me._Option2_3.Text = "4"
        Me._Option2_3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_3.UseVisualStyleBackColor = False
        '
        '_Option2_4
        '
        Me._Option2_4.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_4.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_4, CType(4, Short))
        Me._Option2_4.Location = New System.Drawing.Point(136, 24)
        Me._Option2_4.Name = "_Option2_4"
        Me._Option2_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_4.Size = New System.Drawing.Size(27, 20)
        Me._Option2_4.TabIndex = 32
        Me._Option2_4.TabStop = True
        Me._Option2_4.Text = "5"
        Me._Option2_4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_4.UseVisualStyleBackColor = False
        '
        '_Option2_5
        '
        Me._Option2_5.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_5.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_5, CType(5, Short))
        Me._Option2_5.Location = New System.Drawing.Point(168, 24)
        Me._Option2_5.Name = "_Option2_5"
        Me._Option2_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_5.Size = New System.Drawing.Size(27, 20)
        Me._Option2_5.TabIndex = 31
        Me._Option2_5.TabStop = True
        Me._Option2_5.Text = "6"
        Me._Option2_5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_5.UseVisualStyleBackColor = False
        '
        '_Option2_6
        '
        Me._Option2_6.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_6.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_6, CType(6, Short))
        Me._Option2_6.Location = New System.Drawing.Point(200, 24)
        Me._Option2_6.Name = "_Option2_6"
        Me._Option2_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_6.Size = New System.Drawing.Size(27, 20)
        Me._Option2_6.TabIndex = 30
        Me._Option2_6.TabStop = True
        Me._Option2_6.Text = "7"
        Me._Option2_6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_6.UseVisualStyleBackColor = False
        '
        '_Option2_7
        '
        Me._Option2_7.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_7.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_7, CType(7, Short))
        Me._Option2_7.Location = New System.Drawing.Point(8, 48)
        Me._Option2_7.Name = "_Option2_7"
        Me._Option2_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_7.Size = New System.Drawing.Size(27, 20)
        Me._Option2_7.TabIndex = 29
        Me._Option2_7.TabStop = True
        Me._Option2_7.Text = "8"
        Me._Option2_7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_7.UseVisualStyleBackColor = False
        '
        '_Option2_8
        '
        Me._Option2_8.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_8.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_8, CType(8, Short))
        Me._Option2_8.Location = New System.Drawing.Point(40, 48)
        Me._Option2_8.Name = "_Option2_8"
        Me._Option2_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_8.Size = New System.Drawing.Size(27, 20)
        Me._Option2_8.TabIndex = 28
        Me._Option2_8.TabStop = True
        Me._Option2_8.Text = "9"
        Me._Option2_8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_8.UseVisualStyleBackColor = False
        '
        '_Option2_9
        '
        Me._Option2_9.Appearance = System.Windows.Forms.Appearance.Button
        Me._Option2_9.BackColor = System.Drawing.SystemColors.Control
        Me._Option2_9.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option2_9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option2_9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.SetIndex(Me._Option2_9, CType(9, Short))
        Me._Option2_9.Location = New System.Drawing.Point(72, 48)
        Me._Option2_9.Name = "_Option2_9"
        Me._Option2_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option2_9.Size = New System.Drawing.Size(27, 20)
        Me._Option2_9.TabIndex = 27
        Me._Option2_9.TabStop = True
        Me._Option2_9.Text = "10"
        Me._Option2_9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._Option2_9.UseVisualStyleBackColor = False
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.BackColor = System.Drawing.SystemColors.Window
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text1.Location = New System.Drawing.Point(721, 448)
        Me.Text1.MaxLength = 0
        Me.Text1.Name = "Text1"
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.Size = New System.Drawing.Size(59, 20)
        Me.Text1.TabIndex = 25
        Me.Text1.Text = "Text1"
        '
        'Combo1
        '
        Me.Combo1.BackColor = System.Drawing.SystemColors.Window
        Me.Combo1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Combo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo1.Location = New System.Drawing.Point(13, 13)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo1.Size = New System.Drawing.Size(264, 22)
        Me.Combo1.TabIndex = 24
        Me.Combo1.Text = "Combo1"
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.SystemColors.Window
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture1.Location = New System.Drawing.Point(328, 40)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(281, 295)
        Me.Picture1.TabIndex = 23
        Me.Picture1.TabStop = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(512, 437)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(89, 25)
        Me.Command1.TabIndex = 22
        Me.Command1.Text = "Exit"
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me._Combo2_7)
        Me.Frame1.Controls.Add(Me._Combo2_6)
        Me.Frame1.Controls.Add(Me._Combo2_5)
        Me.Frame1.Controls.Add(Me._Combo2_4)
        Me.Frame1.Controls.Add(Me._Combo2_3)
        Me.Frame1.Controls.Add(Me._Combo2_2)
        Me.Frame1.Controls.Add(Me._Combo2_1)
        Me.Frame1.Controls.Add(Me._Combo2_0)
        Me.Frame1.Controls.Add(Me._Check1_7)
        Me.Frame1.Controls.Add(Me._Picture5_7)
        Me.Frame1.Controls.Add(Me._Picture5_6)
        Me.Frame1.Controls.Add(Me._Check1_6)
        Me.Frame1.Controls.Add(Me._Picture5_5)
        Me.Frame1.Controls.Add(Me._Check1_5)
        Me.Frame1.Controls.Add(Me._Check1_4)
        Me.Frame1.Controls.Add(Me._Picture5_4)
        Me.Frame1.Controls.Add(Me._Picture5_0)
        Me.Frame1.Controls.Add(Me._Check1_0)
        Me.Frame1.Controls.Add(Me._Check1_1)
        Me.Frame1.Controls.Add(Me._Picture5_1)
        Me.Frame1.Controls.Add(Me._Picture5_2)
        Me.Frame1.Controls.Add(Me._Picture5_3)
        Me.Frame1.Controls.Add(Me._Check1_2)
        Me.Frame1.Controls.Add(Me._Check1_3)
        Me.Frame1.Controls.Add(Me._Label1_13)
        Me.Frame1.Controls.Add(Me._Label1_11)
        Me.Frame1.Controls.Add(Me._Label1_10)
        Me.Frame1.Controls.Add(Me._Label1_9)
        Me.Frame1.Controls.Add(Me._Label1_6)
        Me.Frame1.Controls.Add(Me._Label1_7)
        Me.Frame1.Controls.Add(Me._Label1_8)
        Me.Frame1.Controls.Add(Me._Label1_0)
        Me.Frame1.Controls.Add(Me._Label1_1)
        Me.Frame1.Controls.Add(Me._Label1_2)
        Me.Frame1.Controls.Add(Me._Label1_3)
        Me.Frame1.Controls.Add(Me._Label1_4)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(8, 40)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(316, 295)
        Me.Frame1.TabIndex = 1
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Axis Assignments to Functions"
        '
        '_Combo2_7
        '
        Me._Combo2_7.BackColor = System.Drawing.SystemColors.Window
        Me._Combo2_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._Combo2_7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Combo2_7.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo2.SetIndex(Me._Combo2_7, CType(7, Short))
        Me._Combo2_7.Items.AddRange(New Object() {"Roll", "Pitch", "Throttle", "Yaw", "TranslateX", "TranslateY", "TranslateZ", "None"})
        Me._Combo2_7.Location = New System.Drawing.Point(8, 264)
        Me._Combo2_7.Name = "_Combo2_7"
        Me._Combo2_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Combo2_7.Size = New System.Drawing.Size(105, 22)
        Me._Combo2_7.TabIndex = 83
        Me._Combo2_7.Text = "Combo2"
        '
        '_Combo2_6
        '
        Me._Combo2_6.BackColor = System.Drawing.SystemColors.Window
        Me._Combo2_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._Combo2_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Combo2_6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo2.SetIndex(Me._Combo2_6, CType(6, Short))
        Me._Combo2_6.Items.AddRange(New Object() {"Roll", "Pitch", "Throttle", "Yaw", "TranslateX", "TranslateY", "TranslateZ", "None"})
        Me._Combo2_6.Location = New System.Drawing.Point(8, 232)
        Me._Combo2_6.Name = "_Combo2_6"
        Me._Combo2_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Combo2_6.Size = New System.Drawing.Size(105, 22)
        Me._Combo2_6.TabIndex = 82
        Me._Combo2_6.Text = "Combo2"
        '
        '_Combo2_5
        '
        Me._Combo2_5.BackColor = System.Drawing.SystemColors.Window
        Me._Combo2_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._Combo2_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Combo2_5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo2.SetIndex(Me._Combo2_5, CType(5, Short))
        Me._Combo2_5.Items.AddRange(New Object() {"Roll", "Pitch", "Throttle", "Yaw", "TranslateX", "TranslateY", "TranslateZ", "None"})
        Me._Combo2_5.Location = New System.Drawing.Point(8, 200)
        Me._Combo2_5.Name = "_Combo2_5"
        Me._Combo2_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Combo2_5.Size = New System.Drawing.Size(105, 22)
        Me._Combo2_5.TabIndex = 81
        Me._Combo2_5.Text = "Combo2"
        '
        '_Combo2_4
        '
        Me._Combo2_4.BackColor = System.Drawing.SystemColors.Window
        Me._Combo2_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Combo2_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Combo2_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo2.SetIndex(Me._Combo2_4, CType(4, Short))
        Me._Combo2_4.Items.AddRange(New Object() {"Roll", "Pitch", "Throttle", "Yaw", "TranslateX", "TranslateY", "TranslateZ", "None"})
        Me._Combo2_4.Location = New System.Drawing.Point(8, 168)
        Me._Combo2_4.Name = "_Combo2_4"
        Me._Combo2_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Combo2_4.Size = New System.Drawing.Size(105, 22)
        Me._Combo2_4.TabIndex = 80
        Me._Combo2_4.Text = "Combo2"
        '
        '_Combo2_3
        '
        Me._Combo2_3.BackColor = System.Drawing.SystemColors.Window
        Me._Combo2_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Combo2_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Combo2_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo2.SetIndex(Me._Combo2_3, CType(3, Short))
        Me._Combo2_3.Items.AddRange(New Object() {"Roll", "Pitch", "Throttle", "Yaw", "TranslateX", "TranslateY", "TranslateZ", "None"})
        Me._Combo2_3.Location = New System.Drawing.Point(8, 136)
        Me._Combo2_3.Name = "_Combo2_3"
        Me._Combo2_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Combo2_3.Size = New System.Drawing.Size(105, 22)
        Me._Combo2_3.TabIndex = 79
        Me._Combo2_3.Text = "Combo2"
        '
        '_Combo2_2
        '
        Me._Combo2_2.BackColor = System.Drawing.SystemColors.Window
        Me._Combo2_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Combo2_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Combo2_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo2.SetIndex(Me._Combo2_2, CType(2, Short))
        Me._Combo2_2.Items.AddRange(New Object() {"Roll", "Pitch", "Throttle", "Yaw", "TranslateX", "TranslateY", "TranslateZ", "None"})
        Me._Combo2_2.Location = New System.Drawing.Point(8, 104)
        Me._Combo2_2.Name = "_Combo2_2"
        Me._Combo2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Combo2_2.Size = New System.Drawing.Size(105, 22)
        Me._Combo2_2.TabIndex = 78
        Me._Combo2_2.Text = "Combo2"
        '
        '_Combo2_1
        '
        Me._Combo2_1.BackColor = System.Drawing.SystemColors.Window
        Me._Combo2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Combo2_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Combo2_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo2.SetIndex(Me._Combo2_1, CType(1, Short))
        Me._Combo2_1.Items.AddRange(New Object() {"Roll", "Pitch", "Throttle", "Yaw", "TranslateX", "TranslateY", "TranslateZ", "None"})
        Me._Combo2_1.Location = New System.Drawing.Point(8, 72)
        Me._Combo2_1.Name = "_Combo2_1"
        Me._Combo2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Combo2_1.Size = New System.Drawing.Size(105, 22)
        Me._Combo2_1.TabIndex = 77
        Me._Combo2_1.Text = "Combo2"
        '
        '_Combo2_0
        '
        Me._Combo2_0.BackColor = System.Drawing.SystemColors.Window
        Me._Combo2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Combo2_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Combo2_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo2.SetIndex(Me._Combo2_0, CType(0, Short))
        Me._Combo2_0.Items.AddRange(New Object() {"Roll", "Pitch", "Throttle", "Yaw", "TranslateX", "TranslateY", "TranslateZ", "None"})
        Me._Combo2_0.Location = New System.Drawing.Point(8, 40)
        Me._Combo2_0.Name = "_Combo2_0"
        Me._Combo2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Combo2_0.Size = New System.Drawing.Size(105, 22)
        Me._Combo2_0.TabIndex = 76
        Me._Combo2_0.Text = "Combo2"
        '
        '_Check1_7
        '
        Me._Check1_7.BackColor = System.Drawing.SystemColors.Control
        Me._Check1_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._Check1_7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Check1_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check1.SetIndex(Me._Check1_7, CType(7, Short))
        Me._Check1_7.Location = New System.Drawing.Point(288, 264)
        Me._Check1_7.Name = "_Check1_7"
        Me._Check1_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Check1_7.Size = New System.Drawing.Size(20, 20)
        Me._Check1_7.TabIndex = 74
        Me._Check1_7.UseVisualStyleBackColor = False
        '
        '_Picture5_7
        '
        Me._Picture5_7.BackColor = System.Drawing.SystemColors.Control
        Me._Picture5_7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._Picture5_7.Controls.Add(Me._Picture6_7)
        Me._Picture5_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._Picture5_7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Picture5_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture5.SetIndex(Me._Picture5_7, CType(7, Short))
        Me._Picture5_7.Location = New System.Drawing.Point(120, 272)
        Me._Picture5_7.Name = "_Picture5_7"
        Me._Picture5_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Picture5_7.Size = New System.Drawing.Size(155, 12)
        Me._Picture5_7.TabIndex = 72
        Me._Picture5_7.TabStop = True
        '
        '_Picture6_7
        '
        Me._Picture6_7.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Picture6_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._Picture6_7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Picture6_7.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture6.SetIndex(Me._Picture6_7, CType(7, Short))
        Me._Picture6_7.Location = New System.Drawing.Point(0, 0)
        Me._Picture6_7.Name = "_Picture6_7"
        Me._Picture6_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Picture6_7.Size = New System.Drawing.Size(123, 20)
        Me._Picture6_7.TabIndex = 73
        Me._Picture6_7.TabStop = False
        '
        '_Picture5_6
        '
        Me._Picture5_6.BackColor = System.Drawing.SystemColors.Control
        Me._Picture5_6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._Picture5_6.Controls.Add(Me._Picture6_6)
        Me._Picture5_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._Picture5_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Picture5_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture5.SetIndex(Me._Picture5_6, CType(6, Short))
        Me._Picture5_6.Location = New System.Drawing.Point(120, 240)
        Me._Picture5_6.Name = "_Picture5_6"
        Me._Picture5_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Picture5_6.Size = New System.Drawing.Size(155, 12)
        Me._Picture5_6.TabIndex = 68
        Me._Picture5_6.TabStop = True
        '
        '_Picture6_6
        '
        Me._Picture6_6.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Picture6_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._Picture6_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Picture6_6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture6.SetIndex(Me._Picture6_6, CType(6, Short))
        Me._Picture6_6.Location = New System.Drawing.Point(-6, 0)
        Me._Picture6_6.Name = "_Picture6_6"
        Me._Picture6_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Picture6_6.Size = New System.Drawing.Size(123, 20)
        Me._Picture6_6.TabIndex = 69
        Me._Picture6_6.TabStop = False
        '
        '_Check1_6
        '
        Me._Check1_6.BackColor = System.Drawing.SystemColors.Control
        Me._Check1_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._Check1_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Check1_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check1.SetIndex(Me._Check1_6, CType(6, Short))
        Me._Check1_6.Location = New System.Drawing.Point(288, 232)
        Me._Check1_6.Name = "_Check1_6"
        Me._Check1_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Check1_6.Size = New System.Drawing.Size(20, 20)
        Me._Check1_6.TabIndex = 67
        Me._Check1_6.UseVisualStyleBackColor = False
        '
        '_Picture5_5
        '
        Me._Picture5_5.BackColor = System.Drawing.SystemColors.Control
        Me._Picture5_5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._Picture5_5.Controls.Add(Me._Picture6_5)
        Me._Picture5_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._Picture5_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Picture5_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture5.SetIndex(Me._Picture5_5, CType(5, Short))
        Me._Picture5_5.Location = New System.Drawing.Point(119, 208)
        Me._Picture5_5.Name = "_Picture5_5"
        Me._Picture5_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Picture5_5.Size = New System.Drawing.Size(155, 12)
        Me._Picture5_5.TabIndex = 64
        Me._Picture5_5.TabStop = True
        '
        '_Picture6_5
        '
        Me._Picture6_5.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Picture6_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._Picture6_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Picture6_5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture6.SetIndex(Me._Picture6_5, CType(5, Short))
        Me._Picture6_5.Location = New System.Drawing.Point(0, 0)
        Me._Picture6_5.Name = "_Picture6_5"
        Me._Picture6_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Picture6_5.Size = New System.Drawing.Size(123, 20)
        Me._Picture6_5.TabIndex = 65
        Me._Picture6_5.TabStop = False
        '
        '_Check1_5
        '
        Me._Check1_5.BackColor = System.Drawing.SystemColors.Control
        Me._Check1_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._Check1_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Check1_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check1.SetIndex(Me._Check1_5, CType(5, Short))
        Me._Check1_5.Location = New System.Drawing.Point(288, 200)
        Me._Check1_5.Name = "_Check1_5"
        Me._Check1_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Check1_5.Size = New System.Drawing.Size(20, 20)
        Me._Check1_5.TabIndex = 63
        Me._Check1_5.UseVisualStyleBackColor = False
        '
        '_Check1_4
        '
        Me._Check1_4.BackColor = System.Drawing.SystemColors.Control
        Me._Check1_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Check1_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Check1_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check1.SetIndex(Me._Check1_4, CType(4, Short))
        Me._Check1_4.Location = New System.Drawing.Point(288, 168)
        Me._Check1_4.Name = "_Check1_4"
        Me._Check1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Check1_4.Size = New System.Drawing.Size(20, 20)
        Me._Check1_4.TabIndex = 61
        Me._Check1_4.UseVisualStyleBackColor = False
        '
        '_Picture5_4
        '
        Me._Picture5_4.BackColor = System.Drawing.SystemColors.Control
        Me._Picture5_4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._Picture5_4.Controls.Add(Me._Picture6_4)
        Me._Picture5_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Picture5_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Picture5_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture5.SetIndex(Me._Picture5_4, CType(4, Short))
        Me._Picture5_4.Location = New System.Drawing.Point(120, 176)
        Me._Picture5_4.Name = "_Picture5_4"
        Me._Picture5_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Picture5_4.Size = New System.Drawing.Size(155, 12)
        Me._Picture5_4.TabIndex = 59
        Me._Picture5_4.TabStop = True
        '
        '_Picture6_4
        '
        Me._Picture6_4.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Picture6_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Picture6_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Picture6_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture6.SetIndex(Me._Picture6_4, CType(4, Short))
        Me._Picture6_4.Location = New System.Drawing.Point(0, 0)
        Me._Picture6_4.Name = "_Picture6_4"
        Me._Picture6_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Picture6_4.Size = New System.Drawing.Size(123, 20)
        Me._Picture6_4.TabIndex = 60
        Me._Picture6_4.TabStop = False
        '
        '_Picture5_0
        '
        Me._Picture5_0.BackColor = System.Drawing.SystemColors.Control
        Me._Picture5_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._Picture5_0.Controls.Add(Me._Picture6_0)
        Me._Picture5_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Picture5_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Picture5_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture5.SetIndex(Me._Picture5_0, CType(0, Short))
        Me._Picture5_0.Location = New System.Drawing.Point(120, 45)
        Me._Picture5_0.Name = "_Picture5_0"
        Me._Picture5_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Picture5_0.Size = New System.Drawing.Size(155, 12)
        Me._Picture5_0.TabIndex = 12
        Me._Picture5_0.TabStop = True
        '
        '_Picture6_0
        '
        Me._Picture6_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Picture6_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Picture6_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Picture6_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture6.SetIndex(Me._Picture6_0, CType(0, Short))
        Me._Picture6_0.Location = New System.Drawing.Point(0, 0)
        Me._Picture6_0.Name = "_Picture6_0"
        Me._Picture6_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Picture6_0.Size = New System.Drawing.Size(123, 20)
        Me._Picture6_0.TabIndex = 13
        Me._Picture6_0.TabStop = False
        '
        '_Check1_0
        '
        Me._Check1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Check1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Check1_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Check1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check1.SetIndex(Me._Check1_0, CType(0, Short))
        Me._Check1_0.Location = New System.Drawing.Point(288, 40)
        Me._Check1_0.Name = "_Check1_0"
        Me._Check1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Check1_0.Size = New System.Drawing.Size(20, 20)
        Me._Check1_0.TabIndex = 11
        Me._Check1_0.UseVisualStyleBackColor = False
        '
        '_Check1_1
        '
        Me._Check1_1.BackColor = System.Drawing.SystemColors.Control
        Me._Check1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Check1_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Check1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check1.SetIndex(Me._Check1_1, CType(1, Short))
        Me._Check1_1.Location = New System.Drawing.Point(288, 72)
        Me._Check1_1.Name = "_Check1_1"
        Me._Check1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Check1_1.Size = New System.Drawing.Size(20, 20)
        Me._Check1_1.TabIndex = 10
        Me._Check1_1.UseVisualStyleBackColor = False
        '
        '_Picture5_1
        '
        Me._Picture5_1.BackColor = System.Drawing.SystemColors.Control
        Me._Picture5_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._Picture5_1.Controls.Add(Me._Picture6_1)
        Me._Picture5_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Picture5_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Picture5_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture5.SetIndex(Me._Picture5_1, CType(1, Short))
        Me._Picture5_1.Location = New System.Drawing.Point(120, 80)
        Me._Picture5_1.Name = "_Picture5_1"
        Me._Picture5_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Picture5_1.Size = New System.Drawing.Size(155, 12)
        Me._Picture5_1.TabIndex = 8
        Me._Picture5_1.TabStop = True
        '
        '_Picture6_1
        '
        Me._Picture6_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Picture6_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Picture6_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Picture6_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture6.SetIndex(Me._Picture6_1, CType(1, Short))
        Me._Picture6_1.Location = New System.Drawing.Point(0, 0)
        Me._Picture6_1.Name = "_Picture6_1"
        Me._Picture6_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Picture6_1.Size = New System.Drawing.Size(123, 20)
        Me._Picture6_1.TabIndex = 9
        Me._Picture6_1.TabStop = False
        '
        '_Picture5_2
        '
        Me._Picture5_2.BackColor = System.Drawing.SystemColors.Control
        Me._Picture5_2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._Picture5_2.Controls.Add(Me._Picture6_2)
        Me._Picture5_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Picture5_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Picture5_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture5.SetIndex(Me._Picture5_2, CType(2, Short))
        Me._Picture5_2.Location = New System.Drawing.Point(120, 112)
        Me._Picture5_2.Name = "_Picture5_2"
        Me._Picture5_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Picture5_2.Size = New System.Drawing.Size(155, 11)
        Me._Picture5_2.TabIndex = 6
        Me._Picture5_2.TabStop = True
        '
        '_Picture6_2
        '
        Me._Picture6_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Picture6_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Picture6_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Picture6_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture6.SetIndex(Me._Picture6_2, CType(2, Short))
        Me._Picture6_2.Location = New System.Drawing.Point(0, 0)
        Me._Picture6_2.Name = "_Picture6_2"
        Me._Picture6_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Picture6_2.Size = New System.Drawing.Size(123, 20)
        Me._Picture6_2.TabIndex = 7
        Me._Picture6_2.TabStop = False
        '
        '_Picture5_3
        '
        Me._Picture5_3.BackColor = System.Drawing.SystemColors.Control
        Me._Picture5_3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._Picture5_3.Controls.Add(Me._Picture6_3)
        Me._Picture5_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Picture5_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Picture5_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture5.SetIndex(Me._Picture5_3, CType(3, Short))
        Me._Picture5_3.Location = New System.Drawing.Point(120, 144)
        Me._Picture5_3.Name = "_Picture5_3"
        Me._Picture5_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Picture5_3.Size = New System.Drawing.Size(155, 12)
        Me._Picture5_3.TabIndex = 4
        Me._Picture5_3.TabStop = True
        '
        '_Picture6_3
        '
        Me._Picture6_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._Picture6_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Picture6_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Picture6_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture6.SetIndex(Me._Picture6_3, CType(3, Short))
        Me._Picture6_3.Location = New System.Drawing.Point(0, 0)
        Me._Picture6_3.Name = "_Picture6_3"
        Me._Picture6_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Picture6_3.Size = New System.Drawing.Size(123, 20)
        Me._Picture6_3.TabIndex = 5
        Me._Picture6_3.TabStop = False
        '
        '_Check1_2
        '
        Me._Check1_2.BackColor = System.Drawing.SystemColors.Control
        Me._Check1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Check1_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Check1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check1.SetIndex(Me._Check1_2, CType(2, Short))
        Me._Check1_2.Location = New System.Drawing.Point(288, 104)
        Me._Check1_2.Name = "_Check1_2"
        Me._Check1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Check1_2.Size = New System.Drawing.Size(20, 20)
        Me._Check1_2.TabIndex = 3
        Me._Check1_2.UseVisualStyleBackColor = False
        '
        '_Check1_3
        '
        Me._Check1_3.BackColor = System.Drawing.SystemColors.Control
        Me._Check1_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Check1_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Check1_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check1.SetIndex(Me._Check1_3, CType(3, Short))
        Me._Check1_3.Location = New System.Drawing.Point(288, 136)
        Me._Check1_3.Name = "_Check1_3"
        Me._Check1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Check1_3.Size = New System.Drawing.Size(20, 20)
        Me._Check1_3.TabIndex = 2
        Me._Check1_3.UseVisualStyleBackColor = False
        '
        '_Label1_13
        '
        Me._Label1_13.AutoSize = True
        Me._Label1_13.BackColor = System.Drawing.Color.Transparent
        Me._Label1_13.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_13.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_13, CType(13, Short))
        Me._Label1_13.Location = New System.Drawing.Point(180, 256)
        Me._Label1_13.Name = "_Label1_13"
        Me._Label1_13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_13.Size = New System.Drawing.Size(43, 14)
        Me._Label1_13.TabIndex = 75
        Me._Label1_13.Text = "Slider 1"
        '
        '_Label1_11
        '
        Me._Label1_11.AutoSize = True
        Me._Label1_11.BackColor = System.Drawing.Color.Transparent
        Me._Label1_11.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_11, CType(11, Short))
        Me._Label1_11.Location = New System.Drawing.Point(180, 224)
        Me._Label1_11.Name = "_Label1_11"
        Me._Label1_11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_11.Size = New System.Drawing.Size(43, 14)
        Me._Label1_11.TabIndex = 70
        Me._Label1_11.Text = "Slider 0"
        '
        '_Label1_10
        '
        Me._Label1_10.AutoSize = True
        Me._Label1_10.BackColor = System.Drawing.Color.Transparent
        Me._Label1_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_10, CType(10, Short))
        Me._Label1_10.Location = New System.Drawing.Point(175, 191)
        Me._Label1_10.Name = "_Label1_10"
        Me._Label1_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_10.Size = New System.Drawing.Size(56, 14)
        Me._Label1_10.TabIndex = 66
        Me._Label1_10.Text = "Rotation Z"
        '
        '_Label1_9
        '
        Me._Label1_9.AutoSize = True
        Me._Label1_9.BackColor = System.Drawing.Color.Transparent
        Me._Label1_9.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_9, CType(9, Short))
        Me._Label1_9.Location = New System.Drawing.Point(175, 159)
        Me._Label1_9.Name = "_Label1_9"
        Me._Label1_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_9.Size = New System.Drawing.Size(57, 14)
        Me._Label1_9.TabIndex = 62
        Me._Label1_9.Text = "Rotation Y"
        '
        '_Label1_6
        '
        Me._Label1_6.AutoSize = True
        Me._Label1_6.BackColor = System.Drawing.Color.Transparent
        Me._Label1_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_6, CType(6, Short))
        Me._Label1_6.Location = New System.Drawing.Point(186, 32)
        Me._Label1_6.Name = "_Label1_6"
        Me._Label1_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_6.Size = New System.Drawing.Size(39, 14)
        Me._Label1_6.TabIndex = 21
        Me._Label1_6.Text = "Axis X"
        '
        '_Label1_7
        '
        Me._Label1_7.AutoSize = True
        Me._Label1_7.BackColor = System.Drawing.Color.Transparent
        Me._Label1_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_7, CType(7, Short))
        Me._Label1_7.Location = New System.Drawing.Point(186, 64)
        Me._Label1_7.Name = "_Label1_7"
        Me._Label1_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_7.Size = New System.Drawing.Size(40, 14)
        Me._Label1_7.TabIndex = 20
        Me._Label1_7.Text = "Axis Y"
        '
        '_Label1_8
        '
        Me._Label1_8.AutoSize = True
        Me._Label1_8.BackColor = System.Drawing.Color.Transparent
        Me._Label1_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_8, CType(8, Short))
        Me._Label1_8.Location = New System.Drawing.Point(184, 96)
        Me._Label1_8.Name = "_Label1_8"
        Me._Label1_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_8.Size = New System.Drawing.Size(39, 14)
        Me._Label1_8.TabIndex = 19
        Me._Label1_8.Text = "Axis Z"
        '
        '_Label1_0
        '
        Me._Label1_0.AutoSize = True
        Me._Label1_0.BackColor = System.Drawing.Color.Transparent
        Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_0, CType(0, Short))
        Me._Label1_0.Location = New System.Drawing.Point(128, 26)
        Me._Label1_0.Name = "_Label1_0"
        Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_0.Size = New System.Drawing.Size(29, 14)
        Me._Label1_0.TabIndex = 18
        Me._Label1_0.Text = "Low"
        '
        '_Label1_1
        '
        Me._Label1_1.AutoSize = True
        Me._Label1_1.BackColor = System.Drawing.Color.Transparent
        Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_1, CType(1, Short))
        Me._Label1_1.Location = New System.Drawing.Point(250, 26)
        Me._Label1_1.Name = "_Label1_1"
        Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_1.Size = New System.Drawing.Size(28, 14)
        Me._Label1_1.TabIndex = 17
        Me._Label1_1.Text = "High"
        '
        '_Label1_2
        '
        Me._Label1_2.AutoSize = True
        Me._Label1_2.BackColor = System.Drawing.Color.Transparent
        Me._Label1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_2, CType(2, Short))
        Me._Label1_2.Location = New System.Drawing.Point(176, 128)
        Me._Label1_2.Name = "_Label1_2"
        Me._Label1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_2.Size = New System.Drawing.Size(56, 14)
        Me._Label1_2.TabIndex = 16
        Me._Label1_2.Text = "Rotation X"
        '
        '_Label1_3
        '
        Me._Label1_3.AutoSize = True
        Me._Label1_3.BackColor = System.Drawing.Color.Transparent
        Me._Label1_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_3, CType(3, Short))
        Me._Label1_3.Location = New System.Drawing.Point(288, 24)
        Me._Label1_3.Name = "_Label1_3"
        Me._Label1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_3.Size = New System.Drawing.Size(26, 14)
        Me._Label1_3.TabIndex = 15
        Me._Label1_3.Text = "Rvs"
        '
        '_Label1_4
        '
        Me._Label1_4.AutoSize = True
        Me._Label1_4.BackColor = System.Drawing.Color.Transparent
        Me._Label1_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_4, CType(4, Short))
        Me._Label1_4.Location = New System.Drawing.Point(3, 24)
        Me._Label1_4.Name = "_Label1_4"
        Me._Label1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_4.Size = New System.Drawing.Size(37, 14)
        Me._Label1_4.TabIndex = 14
        Me._Label1_4.Text = "Select"
        '
        'List2
        '
        Me.List2.BackColor = System.Drawing.SystemColors.Window
        Me.List2.Cursor = System.Windows.Forms.Cursors.Default
        Me.List2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.List2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.List2.ItemHeight = 14
        Me.List2.Location = New System.Drawing.Point(328, 341)
        Me.List2.Name = "List2"
        Me.List2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.List2.Size = New System.Drawing.Size(151, 116)
        Me.List2.TabIndex = 0
        '
        '_Label1_12
        '
        Me._Label1_12.AutoSize = True
        Me._Label1_12.BackColor = System.Drawing.Color.Transparent
        Me._Label1_12.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_12.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_12, CType(12, Short))
        Me._Label1_12.Location = New System.Drawing.Point(128, 304)
        Me._Label1_12.Name = "_Label1_12"
        Me._Label1_12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_12.Size = New System.Drawing.Size(39, 14)
        Me._Label1_12.TabIndex = 71
        Me._Label1_12.Text = "Axis Z"
        '
        '_Label1_5
        '
        Me._Label1_5.AutoSize = True
        Me._Label1_5.BackColor = System.Drawing.Color.Transparent
        Me._Label1_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_5, CType(5, Short))
        Me._Label1_5.Location = New System.Drawing.Point(135, 264)
        Me._Label1_5.Name = "_Label1_5"
        Me._Label1_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_5.Size = New System.Drawing.Size(31, 14)
        Me._Label1_5.TabIndex = 58
        Me._Label1_5.Text = "Yaw"
        '
        '_Image1_8
        '
        Me._Image1_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._Image1_8.Image = CType(resources.GetObject("_Image1_8.Image"), System.Drawing.Image)
        Me.Image1.SetIndex(Me._Image1_8, CType(8, Short))
        Me._Image1_8.Location = New System.Drawing.Point(678, 378)
        Me._Image1_8.Name = "_Image1_8"
        Me._Image1_8.Size = New System.Drawing.Size(64, 64)
        Me._Image1_8.TabIndex = 72
        Me._Image1_8.TabStop = False
        '
        '_Image1_7
        '
        Me._Image1_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._Image1_7.Image = CType(resources.GetObject("_Image1_7.Image"), System.Drawing.Image)
        Me.Image1.SetIndex(Me._Image1_7, CType(7, Short))
        Me._Image1_7.Location = New System.Drawing.Point(678, 326)
        Me._Image1_7.Name = "_Image1_7"
        Me._Image1_7.Size = New System.Drawing.Size(64, 64)
        Me._Image1_7.TabIndex = 73
        Me._Image1_7.TabStop = False
        '
        '_Image1_6
        '
        Me._Image1_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._Image1_6.Image = CType(resources.GetObject("_Image1_6.Image"), System.Drawing.Image)
        Me.Image1.SetIndex(Me._Image1_6, CType(6, Short))
        Me._Image1_6.Location = New System.Drawing.Point(678, 269)
        Me._Image1_6.Name = "_Image1_6"
        Me._Image1_6.Size = New System.Drawing.Size(64, 64)
        Me._Image1_6.TabIndex = 74
        Me._Image1_6.TabStop = False
        '
        '_Image1_5
        '
        Me._Image1_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._Image1_5.Image = CType(resources.GetObject("_Image1_5.Image"), System.Drawing.Image)
        Me.Image1.SetIndex(Me._Image1_5, CType(5, Short))
        Me._Image1_5.Location = New System.Drawing.Point(678, 218)
        Me._Image1_5.Name = "_Image1_5"
        Me._Image1_5.Size = New System.Drawing.Size(64, 64)
        Me._Image1_5.TabIndex = 75
        Me._Image1_5.TabStop = False
        '
        '_Image1_4
        '
        Me._Image1_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Image1_4.Image = CType(resources.GetObject("_Image1_4.Image"), System.Drawing.Image)
        Me.Image1.SetIndex(Me._Image1_4, CType(4, Short))
        Me._Image1_4.Location = New System.Drawing.Point(678, 166)
        Me._Image1_4.Name = "_Image1_4"
        Me._Image1_4.Size = New System.Drawing.Size(64, 64)
        Me._Image1_4.TabIndex = 76
        Me._Image1_4.TabStop = False
        '
        '_Image1_3
        '
        Me._Image1_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Image1_3.Image = CType(resources.GetObject("_Image1_3.Image"), System.Drawing.Image)
        Me.Image1.SetIndex(Me._Image1_3, CType(3, Short))
        Me._Image1_3.Location = New System.Drawing.Point(678, 115)
        Me._Image1_3.Name = "_Image1_3"
        Me._Image1_3.Size = New System.Drawing.Size(64, 64)
        Me._Image1_3.TabIndex = 77
        Me._Image1_3.TabStop = False
        '
        '_Image1_2
        '
        Me._Image1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Image1_2.Image = CType(resources.GetObject("_Image1_2.Image"), System.Drawing.Image)
        Me.Image1.SetIndex(Me._Image1_2, CType(2, Short))
        Me._Image1_2.Location = New System.Drawing.Point(678, 64)
        Me._Image1_2.Name = "_Image1_2"
        Me._Image1_2.Size = New System.Drawing.Size(64, 64)
        Me._Image1_2.TabIndex = 78
        Me._Image1_2.TabStop = False
        '
        '_Image1_1
        '
        Me._Image1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Image1_1.Image = CType(resources.GetObject("_Image1_1.Image"), System.Drawing.Image)
        Me.Image1.SetIndex(Me._Image1_1, CType(1, Short))
        Me._Image1_1.Location = New System.Drawing.Point(678, 13)
        Me._Image1_1.Name = "_Image1_1"
        Me._Image1_1.Size = New System.Drawing.Size(64, 64)
        Me._Image1_1.TabIndex = 79
        Me._Image1_1.TabStop = False
        '
        '_Image1_0
        '
        Me._Image1_0.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me._Image1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Image1_0.Image = CType(resources.GetObject("_Image1_0.Image"), System.Drawing.Image)
        Me.Image1.SetIndex(Me._Image1_0, CType(0, Short))
        Me._Image1_0.Location = New System.Drawing.Point(504, 338)
        Me._Image1_0.Name = "_Image1_0"
        Me._Image1_0.Size = New System.Drawing.Size(64, 64)
        Me._Image1_0.TabIndex = 80
        Me._Image1_0.TabStop = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(288, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(136, 14)
        Me.Label2.TabIndex = 37
        Me.Label2.Text = "Force Feedback Joystick"
        Me.Label2.Visible = False
        '
        'JoystickAssign
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(619, 469)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Check2)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.Combo1)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.List2)
        Me.Controls.Add(Me._Label1_12)
        Me.Controls.Add(Me._Label1_5)
        Me.Controls.Add(Me._Image1_8)
        Me.Controls.Add(Me._Image1_7)
        Me.Controls.Add(Me._Image1_6)
        Me.Controls.Add(Me._Image1_5)
        Me.Controls.Add(Me._Image1_4)
        Me.Controls.Add(Me._Image1_3)
        Me.Controls.Add(Me._Image1_2)
        Me.Controls.Add(Me._Image1_1)
        Me.Controls.Add(Me._Image1_0)
        Me.Controls.Add(Me.Label2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(2, 34)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "JoystickAssign"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Joystick Assignments"
        Me.Frame2.ResumeLayout(False)
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me._Picture5_7.ResumeLayout(False)
        CType(Me._Picture6_7, System.ComponentModel.ISupportInitialize).EndInit()
        Me._Picture5_6.ResumeLayout(False)
        CType(Me._Picture6_6, System.ComponentModel.ISupportInitialize).EndInit()
        Me._Picture5_5.ResumeLayout(False)
        CType(Me._Picture6_5, System.ComponentModel.ISupportInitialize).EndInit()
        Me._Picture5_4.ResumeLayout(False)
        CType(Me._Picture6_4, System.ComponentModel.ISupportInitialize).EndInit()
        Me._Picture5_0.ResumeLayout(False)
        CType(Me._Picture6_0, System.ComponentModel.ISupportInitialize).EndInit()
        Me._Picture5_1.ResumeLayout(False)
        CType(Me._Picture6_1, System.ComponentModel.ISupportInitialize).EndInit()
        Me._Picture5_2.ResumeLayout(False)
        CType(Me._Picture6_2, System.ComponentModel.ISupportInitialize).EndInit()
        Me._Picture5_3.ResumeLayout(False)
        CType(Me._Picture6_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._Image1_8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._Image1_7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._Image1_6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._Image1_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._Image1_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._Image1_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._Image1_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._Image1_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._Image1_0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Check1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Combo2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Option2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
