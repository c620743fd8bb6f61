Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class StarForm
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
    Public WithEvents NumStarMagCut1 As System.Windows.Forms.NumericUpDown
    Public WithEvents NumStarSize As System.Windows.Forms.NumericUpDown
    Public WithEvents NumStarBrightness As System.Windows.Forms.NumericUpDown
    Public WithEvents NumStarLightCut As System.Windows.Forms.NumericUpDown
    Public WithEvents CheckStarInfo As System.Windows.Forms.CheckBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.NumStarMagCut1 = New System.Windows.Forms.NumericUpDown
        Me.NumStarSize = New System.Windows.Forms.NumericUpDown
        Me.NumStarBrightness = New System.Windows.Forms.NumericUpDown
        Me.NumStarLightCut = New System.Windows.Forms.NumericUpDown
        Me.CheckStarInfo = New System.Windows.Forms.CheckBox
        Me.Command1 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Captions at x 12, fields at x 210; ranges take every value Get_Ini reads into the settings
        '
        Dim Captions() As String = {"Magnitude cut (0 - 1):", "Star size:", "Least brightness (tenths):", "Light cut (percent):"}
        Dim Fields() As System.Windows.Forms.NumericUpDown = {Me.NumStarMagCut1, Me.NumStarSize, Me.NumStarBrightness, Me.NumStarLightCut}
        Dim i As Integer
        For i = 0 To 3
            Me.Controls.Add(New System.Windows.Forms.Label With {.Text = Captions(i), .Location = New System.Drawing.Point(12, 14 + 28 * i), .Size = New System.Drawing.Size(195, 17)})
            Fields(i).Location = New System.Drawing.Point(210, 12 + 28 * i)
            Fields(i).Size = New System.Drawing.Size(90, 20)
            Me.Controls.Add(Fields(i))
        Next
        Me.NumStarMagCut1.Name = "NumStarMagCut1"
        Me.NumStarMagCut1.DecimalPlaces = 2
        Me.NumStarMagCut1.Increment = 0.05D
        Me.NumStarMagCut1.Minimum = Decimal.MinValue
        Me.NumStarMagCut1.Maximum = Decimal.MaxValue
        Me.NumStarSize.Name = "NumStarSize"
        Me.NumStarSize.Minimum = Integer.MinValue
        Me.NumStarSize.Maximum = Integer.MaxValue
        Me.NumStarBrightness.Name = "NumStarBrightness"
        Me.NumStarBrightness.Minimum = Integer.MinValue
        Me.NumStarBrightness.Maximum = Integer.MaxValue
        Me.NumStarLightCut.Name = "NumStarLightCut"
        Me.NumStarLightCut.Minimum = Integer.MinValue
        Me.NumStarLightCut.Maximum = Integer.MaxValue
        Me.CheckStarInfo.Location = New System.Drawing.Point(12, 124)
        Me.CheckStarInfo.Size = New System.Drawing.Size(290, 20)
        Me.CheckStarInfo.Name = "CheckStarInfo"
        Me.CheckStarInfo.Text = "Star names under the pointer (spot view)"
        Me.Command1.Location = New System.Drawing.Point(220, 160)
        Me.Command1.Size = New System.Drawing.Size(80, 25)
        Me.Command1.Name = "Command1"
        Me.Command1.Text = "OK"
        Me.Controls.Add(Me.CheckStarInfo)
        Me.Controls.Add(Me.Command1)
        '
        'StarForm
        '
        Me.ClientSize = New System.Drawing.Size(320, 200)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "StarForm"
        Me.Text = "Stars"
        Me.ResumeLayout(False)
    End Sub
#End Region
End Class
