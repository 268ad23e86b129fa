' Stand-in for the DevComponents DotNetBar controls used by the designers (namespace
' DevComponents.DotNetBar.Controls): plain WinForms subclasses, with only the members the code
' sets or reads; the style holders just hold values. The events the code handles are the
' inherited WinForms ones.
Namespace DevComponents.DotNetBar.Controls

    Public Class TextBoxX
        Inherits TextBox

        Public ReadOnly Property Border As New ElementStyle
    End Class

    Public Class CheckBoxX
        Inherits CheckBox

        Public Property CheckBoxPosition As eCheckBoxPosition
        Public Property CheckValue As Object
        Public Property Style As eDotNetBarStyle
    End Class

    ' Los disenadores lo ponen en DrawMode.OwnerDrawFixed: dibuja el texto de cada item.
    Public Class ComboBoxEx
        Inherits ComboBox

        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 Then
                TextRenderer.DrawText(e.Graphics, GetItemText(Items(e.Index)), e.Font, e.Bounds, e.ForeColor, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter)
            End If
            e.DrawFocusRectangle()
            MyBase.OnDrawItem(e)
        End Sub
    End Class

    Public Class ListViewEx
        Inherits ListView

        Public ReadOnly Property Border As New ElementStyle
    End Class

    Public Class ProgressBarX
        Inherits ProgressBar
    End Class

    Public Class ReflectionImage
        Inherits PictureBox

        Public ReadOnly Property BackgroundStyle As New ElementStyle
    End Class

    Public Class ReflectionLabel
        Inherits Label
    End Class

End Namespace
