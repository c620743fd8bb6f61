' Declares the controls of a Windows Forms dialog as Public WithEvents fields, so code outside the
' form can reach them and event handlers can attach through Handles clauses. The fields ending in
' VB6 compatibility array types let code address a group of controls by an integer index. Those
' arrays also let one handler serve a whole group and find the sending control's index with
' GetIndex.
Option Strict Off
Option Explicit On

Partial Friend Class JoystickAssign
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' The numeric suffixes are declared out of order, so match a control to its index by its
	''' suffix, not by where it sits in this list.
	''' </summary>
	Public WithEvents _Check1_5 As System.Windows.Forms.CheckBox
	Public WithEvents _Check1_4 As System.Windows.Forms.CheckBox
	Public WithEvents _Picture6_4 As System.Windows.Forms.PictureBox
	''' <summary>
	''' The Picture5 controls are Panels while the Picture6 controls are PictureBoxes, and the array
	''' fields below are typed to match each group.
	''' </summary>
	Public WithEvents _Picture5_4 As System.Windows.Forms.Panel
	Public WithEvents _Picture6_0 As System.Windows.Forms.PictureBox
	Public WithEvents _Picture5_0 As System.Windows.Forms.Panel
	Public WithEvents _Check1_0 As System.Windows.Forms.CheckBox
	Public WithEvents _Check1_1 As System.Windows.Forms.CheckBox
	Public WithEvents _Picture6_1 As System.Windows.Forms.PictureBox
	Public WithEvents _Picture5_1 As System.Windows.Forms.Panel
	Public WithEvents _Picture6_2 As System.Windows.Forms.PictureBox
	Public WithEvents _Picture5_2 As System.Windows.Forms.Panel
	Public WithEvents _Picture6_3 As System.Windows.Forms.PictureBox
	Public WithEvents _Picture5_3 As System.Windows.Forms.Panel
	Public WithEvents _Check1_2 As System.Windows.Forms.CheckBox
	Public WithEvents _Check1_3 As System.Windows.Forms.CheckBox
	Public WithEvents _Label1_13 As System.Windows.Forms.Label
	Public WithEvents _Label1_11 As System.Windows.Forms.Label
	Public WithEvents _Label1_10 As System.Windows.Forms.Label
	Public WithEvents _Label1_9 As System.Windows.Forms.Label
	Public WithEvents _Label1_6 As System.Windows.Forms.Label
	Public WithEvents _Label1_7 As System.Windows.Forms.Label
	Public WithEvents _Label1_8 As System.Windows.Forms.Label
	Public WithEvents _Label1_0 As System.Windows.Forms.Label
	Public WithEvents _Label1_1 As System.Windows.Forms.Label
	Public WithEvents _Label1_2 As System.Windows.Forms.Label
	Public WithEvents _Label1_3 As System.Windows.Forms.Label
	Public WithEvents _Label1_4 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents List2 As System.Windows.Forms.ListBox
	Public WithEvents _Label1_12 As System.Windows.Forms.Label
	Public WithEvents _Label1_5 As System.Windows.Forms.Label
	Public WithEvents _Image1_8 As System.Windows.Forms.PictureBox
	Public WithEvents _Image1_7 As System.Windows.Forms.PictureBox
	Public WithEvents _Image1_6 As System.Windows.Forms.PictureBox
	Public WithEvents _Image1_5 As System.Windows.Forms.PictureBox
	Public WithEvents _Image1_4 As System.Windows.Forms.PictureBox
	Public WithEvents _Image1_3 As System.Windows.Forms.PictureBox
	Public WithEvents _Image1_2 As System.Windows.Forms.PictureBox
	Public WithEvents _Image1_1 As System.Windows.Forms.PictureBox
	Public WithEvents _Image1_0 As System.Windows.Forms.PictureBox
	Public WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' Each compatibility array fires one event for all its members, so adding a control to a group
    ''' routes its events through the group's shared handler.
    ''' </summary>
    Public WithEvents Check1 As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
    Public WithEvents Combo2 As Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray
    Public WithEvents Image1 As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
    Public WithEvents Label1 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents Option2 As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    ''' <summary>
    ''' A PanelArray holds only Panel controls, so changing a _Picture5 field's type also requires
    ''' changing this array's type.
    ''' </summary>
    Public WithEvents Picture5 As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
    Public WithEvents Picture6 As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
End Class
