' Stand-in for the VB6 compatibility library (Microsoft.VisualBasic.Compatibility): control arrays
' as the converted forms use them, and the VB6 helpers Format, GetItemString, GetItemData and
' TwipsPerPixelX/Y.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Namespace Global.Microsoft.VisualBasic.Compatibility.VB6
    ' Elements by index. Elements come from SetIndex (designer) or Load, and their events are
    ' raised by the array with the element as sender.
    Public MustInherit Class BaseControlArray(Of T As {Component, New})
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly elements As New SortedList(Of Short, T)

        ' Properties Load copies from the lowest element (VB6 copies its look and place).
        Private Shared ReadOnly Copied() As String = {"AutoSize", "Font", "ForeColor", "BackColor", "Text", "TextAlign",
            "BorderStyle", "Image", "SizeMode", "Enabled", "Interval", "Size", "Location"}

        Protected Sub New(ByVal Container As IContainer)
            Container.Add(Me)
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Short) As T
            Get
                Return elements(Index)
            End Get
        End Property

        Public Sub SetIndex(ByVal o As T, ByVal Index As Short)
            elements(Index) = o
            HookUp(o)
        End Sub

        Public Function GetIndex(ByVal o As T) As Short
            Return elements.Keys(elements.IndexOfValue(o))
        End Function

        ' VB6 Load: a new element like the lowest one, on the same parent, hidden (a timer
        ' disabled) until the code shows it. Loading an index that exists is an error.
        Public Sub Load(ByVal Index As Short)
            Dim source As T = elements.Values(0), o As New T
            Dim props = TypeDescriptor.GetProperties(source)
            For Each name In Copied
                Dim p = props(name)
                If p IsNot Nothing AndAlso Not p.IsReadOnly Then p.SetValue(o, p.GetValue(source))
            Next
            elements.Add(Index, o)
            If TypeOf o Is Control Then
                Dim c = DirectCast(CObj(o), Control)
                c.Visible = False
                DirectCast(CObj(source), Control).Parent.Controls.Add(c)
            Else
                DirectCast(CObj(o), Timer).Enabled = False
            End If
            HookUp(o)
        End Sub

        Protected Overridable Sub HookUp(ByVal o As T)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class CheckBoxArray
        Inherits BaseControlArray(Of CheckBox)
        Public Event CheckStateChanged As EventHandler
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
        Protected Overrides Sub HookUp(ByVal o As CheckBox)
            AddHandler o.CheckStateChanged, Sub(s, e) RaiseEvent CheckStateChanged(s, e)
        End Sub
    End Class

    Public Class ComboBoxArray
        Inherits BaseControlArray(Of ComboBox)
        Public Event SelectedIndexChanged As EventHandler
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
        Protected Overrides Sub HookUp(ByVal o As ComboBox)
            AddHandler o.SelectedIndexChanged, Sub(s, e) RaiseEvent SelectedIndexChanged(s, e)
        End Sub
    End Class

    Public Class RadioButtonArray
        Inherits BaseControlArray(Of RadioButton)
        Public Event CheckedChanged As EventHandler
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
        Protected Overrides Sub HookUp(ByVal o As RadioButton)
            AddHandler o.CheckedChanged, Sub(s, e) RaiseEvent CheckedChanged(s, e)
        End Sub
    End Class

    Public Class TimerArray
        Inherits BaseControlArray(Of Timer)
        Public Event Tick As EventHandler
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
        Protected Overrides Sub HookUp(ByVal o As Timer)
            AddHandler o.Tick, Sub(s, e) RaiseEvent Tick(s, e)
        End Sub
    End Class

    Public Class PictureBoxArray
        Inherits BaseControlArray(Of PictureBox)
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    Public Class LabelArray
        Inherits BaseControlArray(Of Label)
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    Public Class PanelArray
        Inherits BaseControlArray(Of Panel)
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    Public Class TextBoxArray
        Inherits BaseControlArray(Of TextBox)
        Public Event TextChanged As EventHandler
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
        Protected Overrides Sub HookUp(ByVal o As TextBox)
            AddHandler o.TextChanged, Sub(s, e) RaiseEvent TextChanged(s, e)
        End Sub
    End Class

    ' A list item that carries VB6 ItemData; GetItemData reads it.
    Public Class ListBoxItem
        Public ItemString As String
        Public ItemData As Integer
        Public Sub New(ByVal ItemString As String, ByVal ItemData As Integer)
            Me.ItemString = ItemString : Me.ItemData = ItemData
        End Sub
        Public Overrides Function ToString() As String
            Return ItemString
        End Function
    End Class

    Public Module Support
        ' VB6 Format for the numeric styles the program passes ("00000", "###.0", ".00",
        ' "p00000;(m00000)", ...): digit placeholders, sections and literals as .NET custom
        ' numeric formats read them. A numeric string (also "&h..." hex) is formatted as its number.
        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            If TypeOf Expression Is String AndAlso IsNumeric(Expression) Then Expression = CDbl(Expression)
            If TypeOf Expression Is IFormattable Then Return DirectCast(Expression, IFormattable).ToString(Style, Nothing)
            Return CStr(Expression)
        End Function

        Public Function GetItemString(ByVal List As ListControl, ByVal Index As Integer) As String
            Return List.GetItemText(CObj(List).Items(Index))
        End Function

        ' The ItemData of a ListBoxItem, 0 for any other item.
        Public Function GetItemData(ByVal List As ListControl, ByVal Index As Integer) As Integer
            Dim item = TryCast(CObj(List).Items(Index), ListBoxItem)
            Return If(item Is Nothing, 0, item.ItemData)
        End Function

        ' Twips per screen pixel: 1440 per inch over the display's dots per inch (15 at 96 dpi).
        Public Function TwipsPerPixelX() As Single
            Using g = Graphics.FromHwnd(IntPtr.Zero)
                Return 1440 / g.DpiX
            End Using
        End Function

        Public Function TwipsPerPixelY() As Single
            Using g = Graphics.FromHwnd(IntPtr.Zero)
                Return 1440 / g.DpiY
            End Using
        End Function
    End Module
End Namespace
