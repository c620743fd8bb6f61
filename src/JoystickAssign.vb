' Declares a Windows Forms dialog's control fields, together with its construction and disposal.
' The constructor raises IsInitializing for the duration of InitializeComponent. Dispose releases
' the components container before handing off to the base form.
Option Strict On
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class JoystickAssign
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Container for non-control components. It stays Nothing unless something assigns it, which is
    ''' why Dispose checks it first.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Declaring controls WithEvents lets methods attach to their events with Handles clauses.
    ''' Because they are Public, any code holding the form can read or change them directly.
    ''' </summary>
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Check2 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' These radio buttons carry index suffixes 0 through 27, declared out of numeric order. Field
    ''' declaration order has no bearing on how the controls are laid out.
    ''' </summary>
    Public WithEvents _Option2_27 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_26 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_25 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_24 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_23 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_22 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_21 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_20 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_19 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_18 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_17 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_16 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_15 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_14 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_13 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_12 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_11 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_10 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_0 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_1 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_2 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_3 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_4 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_5 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_6 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_7 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_8 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_9 As System.Windows.Forms.RadioButton
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents Combo1 As System.Windows.Forms.ComboBox
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents _Combo2_7 As System.Windows.Forms.ComboBox
    Public WithEvents _Combo2_6 As System.Windows.Forms.ComboBox
    Public WithEvents _Combo2_5 As System.Windows.Forms.ComboBox
    Public WithEvents _Combo2_4 As System.Windows.Forms.ComboBox
    Public WithEvents _Combo2_3 As System.Windows.Forms.ComboBox
    Public WithEvents _Combo2_2 As System.Windows.Forms.ComboBox
    Public WithEvents _Combo2_1 As System.Windows.Forms.ComboBox
    Public WithEvents _Combo2_0 As System.Windows.Forms.ComboBox
    Public WithEvents _Check1_7 As System.Windows.Forms.CheckBox
    Public WithEvents _Picture6_7 As System.Windows.Forms.PictureBox
    Public WithEvents _Picture5_7 As System.Windows.Forms.Panel
    Public WithEvents _Picture6_6 As System.Windows.Forms.PictureBox
    Public WithEvents _Picture5_6 As System.Windows.Forms.Panel
    Public WithEvents _Check1_6 As System.Windows.Forms.CheckBox
    Public WithEvents _Picture6_5 As System.Windows.Forms.PictureBox
    Public WithEvents _Picture5_5 As System.Windows.Forms.Panel

    ''' <summary>
    ''' True only while InitializeComponent runs. Handlers can test it to ignore events raised by
    ''' property assignments during setup, such as a checkbox being checked or a combo selection
    ''' being set.
    ''' </summary>
    Private IsInitializing As Boolean

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        IsInitializing = True
        InitializeComponent()
        ' Cleared afterwards so that any later event is treated as a real user or program action
        ' rather than setup.
        IsInitializing = False
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' AndAlso short-circuits, so components is touched only when disposing explicitly and the
        ' container exists. On the finalizer path (Disposing False), managed objects are left
        ' alone.
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Reached on every call, so the base form releases its handle and child controls even when
        ' there is no container.
        MyBase.Dispose(Disposing)
    End Sub

End Class
