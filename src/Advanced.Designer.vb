Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Advanced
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
    Public WithEvents Check1 As System.Windows.Forms.CheckBox
    Public WithEvents Check2 As System.Windows.Forms.CheckBox
    Public WithEvents Check3 As System.Windows.Forms.CheckBox
    Public WithEvents Check4 As System.Windows.Forms.CheckBox
    Public WithEvents Check5 As System.Windows.Forms.CheckBox
    Public WithEvents Check6 As System.Windows.Forms.CheckBox
    Public WithEvents Check7 As System.Windows.Forms.CheckBox
    Public WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Public WithEvents Combo1 As System.Windows.Forms.ComboBox
    Public WithEvents Combo2 As System.Windows.Forms.ComboBox
    Public WithEvents Combo3 As System.Windows.Forms.ComboBox
    Public WithEvents Combo6 As System.Windows.Forms.ComboBox
    Public WithEvents Combo7 As System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Command1 As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim Filters() As Object = {"None", "Nearestpoint", "Bilinear", "Trilinear", "Anisotropic", "Flatcubic", "Gaussiancubic"}
        Me.components = New System.ComponentModel.Container
        Me.Check1 = New System.Windows.Forms.CheckBox
        Me.Check2 = New System.Windows.Forms.CheckBox
        Me.Check3 = New System.Windows.Forms.CheckBox
        Me.Check4 = New System.Windows.Forms.CheckBox
        Me.Check5 = New System.Windows.Forms.CheckBox
        Me.Check6 = New System.Windows.Forms.CheckBox
        Me.Check7 = New System.Windows.Forms.CheckBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.Combo1 = New System.Windows.Forms.ComboBox
        Me.Combo2 = New System.Windows.Forms.ComboBox
        Me.Combo3 = New System.Windows.Forms.ComboBox
        Me.Combo6 = New System.Windows.Forms.ComboBox
        Me.Combo7 = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Command1 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Check boxes
        '
        Me.Check1.Location = New System.Drawing.Point(12, 12)
        Me.Check1.Size = New System.Drawing.Size(200, 20)
        Me.Check1.Name = "Check1"
        Me.Check1.Text = "Simple cockpit"
        Me.Check2.Location = New System.Drawing.Point(12, 34)
        Me.Check2.Size = New System.Drawing.Size(200, 20)
        Me.Check2.Name = "Check2"
        Me.Check2.Text = "Simple lunar module"
        Me.Check3.Location = New System.Drawing.Point(12, 56)
        Me.Check3.Size = New System.Drawing.Size(200, 20)
        Me.Check3.Name = "Check3"
        Me.Check3.Text = "Display frame rate"
        Me.Check4.Location = New System.Drawing.Point(12, 78)
        Me.Check4.Size = New System.Drawing.Size(200, 20)
        Me.Check4.Name = "Check4"
        Me.Check4.Text = "Vertical sync"
        Me.Check5.Location = New System.Drawing.Point(12, 100)
        Me.Check5.Size = New System.Drawing.Size(200, 20)
        Me.Check5.Name = "Check5"
        Me.Check5.Text = "Specular lighting"
        Me.Check6.Location = New System.Drawing.Point(12, 122)
        Me.Check6.Size = New System.Drawing.Size(200, 20)
        Me.Check6.Name = "Check6"
        Me.Check6.Text = "Graphics debug log"
        Me.Check7.Location = New System.Drawing.Point(12, 144)
        Me.Check7.Size = New System.Drawing.Size(200, 20)
        Me.Check7.Name = "Check7"
        Me.Check7.Text = "Alternate dust blending"
        Me.CheckBox1.Location = New System.Drawing.Point(12, 166)
        Me.CheckBox1.Size = New System.Drawing.Size(200, 20)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Text = "Multithreading"
        '
        'Combo boxes with their captions; the items are the texts the settings code compares
        '
        Me.Label1.Location = New System.Drawing.Point(230, 15)
        Me.Label1.Size = New System.Drawing.Size(120, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "3D texture filter:"
        Me.Combo1.Location = New System.Drawing.Point(350, 12)
        Me.Combo1.Size = New System.Drawing.Size(130, 21)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.Items.AddRange(Filters)
        Me.Label7.Location = New System.Drawing.Point(230, 43)
        Me.Label7.Size = New System.Drawing.Size(120, 17)
        Me.Label7.Name = "Label7"
        Me.Label7.Text = "2D texture filter:"
        Me.Combo7.Location = New System.Drawing.Point(350, 40)
        Me.Combo7.Size = New System.Drawing.Size(130, 21)
        Me.Combo7.Name = "Combo7"
        Me.Combo7.Items.AddRange(Filters)
        Me.Label2.Location = New System.Drawing.Point(230, 71)
        Me.Label2.Size = New System.Drawing.Size(120, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Texture mode:"
        Me.Combo2.Location = New System.Drawing.Point(350, 68)
        Me.Combo2.Size = New System.Drawing.Size(130, 21)
        Me.Combo2.Name = "Combo2"
        Me.Combo2.Items.AddRange(New Object() {"16 Bit", "32 Bit", "Compressed", "Auto"})
        Me.Label3.Location = New System.Drawing.Point(230, 99)
        Me.Label3.Size = New System.Drawing.Size(120, 17)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Depth buffer:"
        Me.Combo3.Location = New System.Drawing.Point(350, 96)
        Me.Combo3.Size = New System.Drawing.Size(130, 21)
        Me.Combo3.Name = "Combo3"
        Me.Combo3.Items.AddRange(New Object() {"Z-Buffer", "W-Buffer"})
        Me.Label6.Location = New System.Drawing.Point(230, 127)
        Me.Label6.Size = New System.Drawing.Size(120, 17)
        Me.Label6.Name = "Label6"
        Me.Label6.Text = "Detail texture blend:"
        Me.Combo6.Location = New System.Drawing.Point(350, 124)
        Me.Combo6.Size = New System.Drawing.Size(130, 21)
        Me.Combo6.Name = "Combo6"
        Me.Combo6.Items.AddRange(New Object() {"Modulate", "Modulate2x", "Add", "AddSigned", "Subtract"})
        Me.Command1.Location = New System.Drawing.Point(400, 160)
        Me.Command1.Size = New System.Drawing.Size(80, 25)
        Me.Command1.Name = "Command1"
        Me.Command1.Text = "OK"
        '
        'Advanced
        '
        Me.ClientSize = New System.Drawing.Size(492, 198)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Check1, Me.Check2, Me.Check3, Me.Check4, _
            Me.Check5, Me.Check6, Me.Check7, Me.CheckBox1, Me.Label1, Me.Combo1, Me.Label7, Me.Combo7, _
            Me.Label2, Me.Combo2, Me.Label3, Me.Combo3, Me.Label6, Me.Combo6, Me.Command1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "Advanced"
        Me.Text = "Advanced Graphics Settings"
        Me.ResumeLayout(False)
    End Sub
#End Region
End Class
