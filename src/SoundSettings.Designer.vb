Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class SoundSettings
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
    Public WithEvents HScroll_EngineVolume As System.Windows.Forms.HScrollBar
    Public WithEvents HScroll_RCSVolume As System.Windows.Forms.HScrollBar
    Public WithEvents HScroll_MusicVolume As System.Windows.Forms.HScrollBar
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Command1 As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.HScroll_EngineVolume = New System.Windows.Forms.HScrollBar
        Me.HScroll_RCSVolume = New System.Windows.Forms.HScrollBar
        Me.HScroll_MusicVolume = New System.Windows.Forms.HScrollBar
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Command1 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Volumes 0 to 100; LargeChange 1 so that 100 can be reached
        '
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Size = New System.Drawing.Size(110, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Engine volume:"
        Me.HScroll_EngineVolume.Location = New System.Drawing.Point(125, 12)
        Me.HScroll_EngineVolume.Size = New System.Drawing.Size(200, 17)
        Me.HScroll_EngineVolume.Name = "HScroll_EngineVolume"
        Me.HScroll_EngineVolume.Maximum = 100
        Me.HScroll_EngineVolume.LargeChange = 1
        Me.Label2.Location = New System.Drawing.Point(12, 40)
        Me.Label2.Size = New System.Drawing.Size(110, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "RCS volume:"
        Me.HScroll_RCSVolume.Location = New System.Drawing.Point(125, 40)
        Me.HScroll_RCSVolume.Size = New System.Drawing.Size(200, 17)
        Me.HScroll_RCSVolume.Name = "HScroll_RCSVolume"
        Me.HScroll_RCSVolume.Maximum = 100
        Me.HScroll_RCSVolume.LargeChange = 1
        Me.Label3.Location = New System.Drawing.Point(12, 68)
        Me.Label3.Size = New System.Drawing.Size(110, 17)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Music volume:"
        Me.HScroll_MusicVolume.Location = New System.Drawing.Point(125, 68)
        Me.HScroll_MusicVolume.Size = New System.Drawing.Size(200, 17)
        Me.HScroll_MusicVolume.Name = "HScroll_MusicVolume"
        Me.HScroll_MusicVolume.Maximum = 100
        Me.HScroll_MusicVolume.LargeChange = 1
        Me.Command1.Location = New System.Drawing.Point(245, 96)
        Me.Command1.Size = New System.Drawing.Size(80, 25)
        Me.Command1.Name = "Command1"
        Me.Command1.Text = "OK"
        '
        'SoundSettings
        '
        Me.ClientSize = New System.Drawing.Size(340, 131)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.HScroll_EngineVolume, _
            Me.Label2, Me.HScroll_RCSVolume, Me.Label3, Me.HScroll_MusicVolume, Me.Command1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "SoundSettings"
        Me.Text = "Sound Settings"
        Me.ResumeLayout(False)
    End Sub
#End Region
End Class
