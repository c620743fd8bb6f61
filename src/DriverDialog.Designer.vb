Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class DriverDialog
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Combo1 As System.Windows.Forms.ComboBox
    Public WithEvents Combo2 As System.Windows.Forms.ComboBox
    Public WithEvents Combo3 As System.Windows.Forms.ComboBox
    Public WithEvents _cboGroup_0 As System.Windows.Forms.ComboBox
    Public WithEvents _cboGroup_2 As System.Windows.Forms.ComboBox
    Public WithEvents cboGroup As Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray
    Public WithEvents chkWindowed As System.Windows.Forms.CheckBox
    Public WithEvents Check_Sound As System.Windows.Forms.CheckBox
    Public WithEvents HScroll1 As System.Windows.Forms.HScrollBar
    Public WithEvents HScroll2 As System.Windows.Forms.HScrollBar
    Public WithEvents HScroll3 As System.Windows.Forms.HScrollBar
    Public WithEvents HScrollLandscape As System.Windows.Forms.HScrollBar
    Public WithEvents HScrollRocks As System.Windows.Forms.HScrollBar
    Public WithEvents HScrollRockGraphic As System.Windows.Forms.HScrollBar
    Public WithEvents HScroll_MasterVolume As System.Windows.Forms.HScrollBar
    Public WithEvents Option_Joystick As System.Windows.Forms.RadioButton
    Public WithEvents Option_KeyBoard As System.Windows.Forms.RadioButton
    Public WithEvents Option_Mouse As System.Windows.Forms.RadioButton
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Command5 As System.Windows.Forms.Button
    Public WithEvents Command6 As System.Windows.Forms.Button
    Public WithEvents Command7 As System.Windows.Forms.Button
    Public WithEvents Command8 As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Combo1 = New System.Windows.Forms.ComboBox
        Me.Combo2 = New System.Windows.Forms.ComboBox
        Me.Combo3 = New System.Windows.Forms.ComboBox
        Me._cboGroup_0 = New System.Windows.Forms.ComboBox
        Me._cboGroup_2 = New System.Windows.Forms.ComboBox
        Me.cboGroup = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me.components)
        Me.chkWindowed = New System.Windows.Forms.CheckBox
        Me.Check_Sound = New System.Windows.Forms.CheckBox
        Me.HScroll1 = New System.Windows.Forms.HScrollBar
        Me.HScroll2 = New System.Windows.Forms.HScrollBar
        Me.HScroll3 = New System.Windows.Forms.HScrollBar
        Me.HScrollLandscape = New System.Windows.Forms.HScrollBar
        Me.HScrollRocks = New System.Windows.Forms.HScrollBar
        Me.HScrollRockGraphic = New System.Windows.Forms.HScrollBar
        Me.HScroll_MasterVolume = New System.Windows.Forms.HScrollBar
        Me.Option_Joystick = New System.Windows.Forms.RadioButton
        Me.Option_KeyBoard = New System.Windows.Forms.RadioButton
        Me.Option_Mouse = New System.Windows.Forms.RadioButton
        Me.Command1 = New System.Windows.Forms.Button
        Me.Command2 = New System.Windows.Forms.Button
        Me.Command3 = New System.Windows.Forms.Button
        Me.Command4 = New System.Windows.Forms.Button
        Me.Command5 = New System.Windows.Forms.Button
        Me.Command6 = New System.Windows.Forms.Button
        Me.Command7 = New System.Windows.Forms.Button
        Me.Command8 = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Left column: captions at x 12, fields at x 140
        '
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Size = New System.Drawing.Size(125, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Mission:"
        Me.Combo1.Location = New System.Drawing.Point(140, 9)
        Me.Combo1.Size = New System.Drawing.Size(200, 21)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Label2.Location = New System.Drawing.Point(12, 40)
        Me.Label2.Size = New System.Drawing.Size(125, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Flight:"
        Me.Combo2.Location = New System.Drawing.Point(140, 37)
        Me.Combo2.Size = New System.Drawing.Size(200, 21)
        Me.Combo2.Name = "Combo2"
        Me.Combo2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Label3.Location = New System.Drawing.Point(12, 68)
        Me.Label3.Size = New System.Drawing.Size(125, 17)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Start view:"
        Me.Combo3.Location = New System.Drawing.Point(140, 65)
        Me.Combo3.Size = New System.Drawing.Size(200, 21)
        Me.Combo3.Name = "Combo3"
        Me.Label4.Location = New System.Drawing.Point(12, 96)
        Me.Label4.Size = New System.Drawing.Size(125, 17)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "Video card:"
        Me._cboGroup_0.Location = New System.Drawing.Point(140, 93)
        Me._cboGroup_0.Size = New System.Drawing.Size(200, 21)
        Me._cboGroup_0.Name = "_cboGroup_0"
        Me.cboGroup.SetIndex(Me._cboGroup_0, CType(0, Short))
        Me.Label5.Location = New System.Drawing.Point(12, 124)
        Me.Label5.Size = New System.Drawing.Size(125, 17)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "Video mode:"
        Me._cboGroup_2.Location = New System.Drawing.Point(140, 121)
        Me._cboGroup_2.Size = New System.Drawing.Size(200, 21)
        Me._cboGroup_2.Name = "_cboGroup_2"
        Me.cboGroup.SetIndex(Me._cboGroup_2, CType(2, Short))
        Me.chkWindowed.Location = New System.Drawing.Point(140, 148)
        Me.chkWindowed.Size = New System.Drawing.Size(200, 20)
        Me.chkWindowed.Name = "chkWindowed"
        Me.chkWindowed.Text = "Windowed"
        '
        'Sliders: each HScrollBar has LargeChange 1 so that Maximum can be reached
        '
        Me.Label6.Location = New System.Drawing.Point(12, 178)
        Me.Label6.Size = New System.Drawing.Size(125, 17)
        Me.Label6.Name = "Label6"
        Me.Label6.Text = "Texture quality:"
        Me.HScroll1.Location = New System.Drawing.Point(140, 178)
        Me.HScroll1.Size = New System.Drawing.Size(200, 17)
        Me.HScroll1.Name = "HScroll1"
        Me.HScroll1.Maximum = 3
        Me.HScroll1.LargeChange = 1
        Me.Label8.Location = New System.Drawing.Point(12, 202)
        Me.Label8.Size = New System.Drawing.Size(125, 17)
        Me.Label8.Name = "Label8"
        Me.Label8.Text = "Shadows:"
        Me.HScroll2.Location = New System.Drawing.Point(140, 202)
        Me.HScroll2.Size = New System.Drawing.Size(200, 17)
        Me.HScroll2.Name = "HScroll2"
        Me.HScroll2.Maximum = 3
        Me.HScroll2.LargeChange = 1
        Me.Label9.Location = New System.Drawing.Point(12, 226)
        Me.Label9.Size = New System.Drawing.Size(125, 17)
        Me.Label9.Name = "Label9"
        Me.Label9.Text = "Moon texture quality:"
        Me.HScroll3.Location = New System.Drawing.Point(140, 226)
        Me.HScroll3.Size = New System.Drawing.Size(200, 17)
        Me.HScroll3.Name = "HScroll3"
        Me.HScroll3.Maximum = 3
        Me.HScroll3.LargeChange = 1
        Me.Label11.Location = New System.Drawing.Point(12, 250)
        Me.Label11.Size = New System.Drawing.Size(125, 17)
        Me.Label11.Name = "Label11"
        Me.Label11.Text = "Landscape detail:"
        Me.HScrollLandscape.Location = New System.Drawing.Point(140, 250)
        Me.HScrollLandscape.Size = New System.Drawing.Size(200, 17)
        Me.HScrollLandscape.Name = "HScrollLandscape"
        Me.HScrollLandscape.Minimum = 100
        Me.HScrollLandscape.Maximum = 2000
        Me.HScrollLandscape.LargeChange = 1
        Me.HScrollLandscape.Value = 1000
        Me.Label12.Location = New System.Drawing.Point(12, 274)
        Me.Label12.Size = New System.Drawing.Size(125, 17)
        Me.Label12.Name = "Label12"
        Me.Label12.Text = "Number of rocks:"
        Me.HScrollRocks.Location = New System.Drawing.Point(140, 274)
        Me.HScrollRocks.Size = New System.Drawing.Size(200, 17)
        Me.HScrollRocks.Name = "HScrollRocks"
        Me.HScrollRocks.Maximum = 1000
        Me.HScrollRocks.LargeChange = 1
        Me.Label14.Location = New System.Drawing.Point(12, 298)
        Me.Label14.Size = New System.Drawing.Size(125, 17)
        Me.Label14.Name = "Label14"
        Me.Label14.Text = "Rock detail:"
        Me.HScrollRockGraphic.Location = New System.Drawing.Point(140, 298)
        Me.HScrollRockGraphic.Size = New System.Drawing.Size(200, 17)
        Me.HScrollRockGraphic.Name = "HScrollRockGraphic"
        Me.HScrollRockGraphic.Maximum = 100
        Me.HScrollRockGraphic.LargeChange = 1
        Me.Label15.Location = New System.Drawing.Point(12, 322)
        Me.Label15.Size = New System.Drawing.Size(125, 17)
        Me.Label15.Name = "Label15"
        Me.Label15.Text = "Master volume:"
        Me.HScroll_MasterVolume.Location = New System.Drawing.Point(140, 322)
        Me.HScroll_MasterVolume.Size = New System.Drawing.Size(200, 17)
        Me.HScroll_MasterVolume.Name = "HScroll_MasterVolume"
        Me.HScroll_MasterVolume.Maximum = 100
        Me.HScroll_MasterVolume.LargeChange = 1
        Me.Check_Sound.Location = New System.Drawing.Point(140, 346)
        Me.Check_Sound.Size = New System.Drawing.Size(200, 20)
        Me.Check_Sound.Name = "Check_Sound"
        Me.Check_Sound.Text = "Sound"
        '
        'Right column: input device, dialogs, registration, start and exit
        '
        Me.Label16.Location = New System.Drawing.Point(364, 12)
        Me.Label16.Size = New System.Drawing.Size(180, 17)
        Me.Label16.Name = "Label16"
        Me.Label16.Text = "Controls:"
        Me.Option_Joystick.Location = New System.Drawing.Point(364, 30)
        Me.Option_Joystick.Size = New System.Drawing.Size(180, 20)
        Me.Option_Joystick.Name = "Option_Joystick"
        Me.Option_Joystick.Text = "Joystick"
        Me.Option_KeyBoard.Location = New System.Drawing.Point(364, 52)
        Me.Option_KeyBoard.Size = New System.Drawing.Size(180, 20)
        Me.Option_KeyBoard.Name = "Option_KeyBoard"
        Me.Option_KeyBoard.Text = "Keyboard"
        Me.Option_Mouse.Location = New System.Drawing.Point(364, 74)
        Me.Option_Mouse.Size = New System.Drawing.Size(180, 20)
        Me.Option_Mouse.Name = "Option_Mouse"
        Me.Option_Mouse.Text = "Mouse"
        Me.Command1.Location = New System.Drawing.Point(364, 100)
        Me.Command1.Size = New System.Drawing.Size(180, 25)
        Me.Command1.Name = "Command1"
        Me.Command1.Text = "Joystick assignments..."
        Me.Command1.Enabled = False
        Me.Command5.Location = New System.Drawing.Point(364, 140)
        Me.Command5.Size = New System.Drawing.Size(180, 25)
        Me.Command5.Name = "Command5"
        Me.Command5.Text = "Advanced graphics..."
        Me.Command6.Location = New System.Drawing.Point(364, 170)
        Me.Command6.Size = New System.Drawing.Size(180, 25)
        Me.Command6.Name = "Command6"
        Me.Command6.Text = "Stars..."
        Me.Command7.Location = New System.Drawing.Point(364, 200)
        Me.Command7.Size = New System.Drawing.Size(180, 25)
        Me.Command7.Name = "Command7"
        Me.Command7.Text = "Sound settings..."
        Me.Command4.Location = New System.Drawing.Point(364, 240)
        Me.Command4.Size = New System.Drawing.Size(180, 25)
        Me.Command4.Name = "Command4"
        Me.Command4.Text = "Registration..."
        Me.Label13.Location = New System.Drawing.Point(364, 272)
        Me.Label13.Size = New System.Drawing.Size(40, 17)
        Me.Label13.Name = "Label13"
        Me.Label7.Location = New System.Drawing.Point(404, 272)
        Me.Label7.Size = New System.Drawing.Size(140, 17)
        Me.Label7.Name = "Label7"
        Me.Label10.Location = New System.Drawing.Point(364, 292)
        Me.Label10.Size = New System.Drawing.Size(180, 17)
        Me.Label10.Name = "Label10"
        Me.Label10.Text = "Not registered"
        Me.Label17.Location = New System.Drawing.Point(364, 312)
        Me.Label17.Size = New System.Drawing.Size(180, 17)
        Me.Label17.Name = "Label17"
        Me.Label17.Text = "This flight will be scored."
        Me.Label17.Visible = False
        Me.Command8.Location = New System.Drawing.Point(364, 336)
        Me.Command8.Size = New System.Drawing.Size(180, 25)
        Me.Command8.Name = "Command8"
        Me.Command8.Text = "Pilots..."
        Me.Command2.Location = New System.Drawing.Point(364, 372)
        Me.Command2.Size = New System.Drawing.Size(85, 28)
        Me.Command2.Name = "Command2"
        Me.Command2.Text = "Start"
        Me.Command3.Location = New System.Drawing.Point(459, 372)
        Me.Command3.Size = New System.Drawing.Size(85, 28)
        Me.Command3.Name = "Command3"
        Me.Command3.Text = "Exit"
        '
        'DriverDialog
        '
        Me.ClientSize = New System.Drawing.Size(556, 412)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.Combo1, Me.Label2, Me.Combo2, _
            Me.Label3, Me.Combo3, Me.Label4, Me._cboGroup_0, Me.Label5, Me._cboGroup_2, Me.chkWindowed, _
            Me.Label6, Me.HScroll1, Me.Label8, Me.HScroll2, Me.Label9, Me.HScroll3, Me.Label11, Me.HScrollLandscape, _
            Me.Label12, Me.HScrollRocks, Me.Label14, Me.HScrollRockGraphic, Me.Label15, Me.HScroll_MasterVolume, _
            Me.Check_Sound, Me.Label16, Me.Option_Joystick, Me.Option_KeyBoard, Me.Option_Mouse, Me.Command1, _
            Me.Command5, Me.Command6, Me.Command7, Me.Command4, Me.Label13, Me.Label7, Me.Label10, Me.Label17, _
            Me.Command8, Me.Command2, Me.Command3})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "DriverDialog"
        Me.Text = "Lunar Module Landing Simulator"
        Me.ResumeLayout(False)
    End Sub
#End Region
End Class
