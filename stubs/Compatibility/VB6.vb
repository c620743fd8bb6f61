Namespace Global.Microsoft.VisualBasic.Compatibility.VB6
    Public Class CheckBoxArray
        Public Event CheckStateChanged As EventHandler
    End Class
    Public Class ComboBoxArray
        Public Event SelectedIndexChanged As EventHandler
    End Class
    Public Class PictureBoxArray
    End Class
    Public Class LabelArray
    End Class
    Public Class RadioButtonArray
        Public Event CheckedChanged As EventHandler
    End Class
    Public Class PanelArray
    End Class
    Public Class TimerArray
        Public Event Tick As EventHandler
    End Class
End Namespace
