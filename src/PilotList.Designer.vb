Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class PilotList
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
    ' One row per pilot. Only row 1 is on the form; Load_PilotList loads rows 2 to 10 below it.
    Public WithEvents _Option3D1_1 As System.Windows.Forms.RadioButton
    Public WithEvents _Text1_1 As System.Windows.Forms.TextBox
    Public WithEvents _Label4_1 As System.Windows.Forms.Label
    Public WithEvents _Label5_1 As System.Windows.Forms.Label
    Public WithEvents Option3D1 As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents Text1 As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents Label4 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents Label5 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me._Option3D1_1 = New System.Windows.Forms.RadioButton
        Me._Text1_1 = New System.Windows.Forms.TextBox
        Me._Label4_1 = New System.Windows.Forms.Label
        Me._Label5_1 = New System.Windows.Forms.Label
        Me.Option3D1 = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.Text1 = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.Label4 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.Label5 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.SuspendLayout()
        '
        'Row 1: select button, pilot name, total score, race score
        '
        Me._Option3D1_1.Location = New System.Drawing.Point(12, 12)
        Me._Option3D1_1.Size = New System.Drawing.Size(20, 17)
        Me._Option3D1_1.Name = "_Option3D1_1"
        Me.Option3D1.SetIndex(Me._Option3D1_1, CType(1, Short))
        Me._Text1_1.Location = New System.Drawing.Point(36, 10)
        Me._Text1_1.Size = New System.Drawing.Size(160, 20)
        Me._Text1_1.Name = "_Text1_1"
        Me.Text1.SetIndex(Me._Text1_1, CType(1, Short))
        Me._Label4_1.Location = New System.Drawing.Point(206, 12)
        Me._Label4_1.Size = New System.Drawing.Size(60, 17)
        Me._Label4_1.Name = "_Label4_1"
        Me.Label4.SetIndex(Me._Label4_1, CType(1, Short))
        Me._Label5_1.Location = New System.Drawing.Point(272, 12)
        Me._Label5_1.Size = New System.Drawing.Size(60, 17)
        Me._Label5_1.Name = "_Label5_1"
        Me.Label5.SetIndex(Me._Label5_1, CType(1, Short))
        '
        'PilotList
        '
        Me.ClientSize = New System.Drawing.Size(344, 310)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me._Option3D1_1, Me._Text1_1, Me._Label4_1, Me._Label5_1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "PilotList"
        Me.Text = "Pilots"
        Me.ResumeLayout(False)
    End Sub
#End Region
End Class
