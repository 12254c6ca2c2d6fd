' Stand-in for the third-party "Flat" theme controls, which no package registry serves: each is a
' standard WinForms control with only the members that the launcher uses.
Public Class FormSkin
    Inherits Panel
End Class

Public Class FlatClose
    Inherits Button
    Protected Overrides Sub OnClick(e As EventArgs)
        FindForm().Close()
    End Sub
End Class

Public Class FlatMini
    Inherits Button
    Protected Overrides Sub OnClick(e As EventArgs)
        FindForm().WindowState = FormWindowState.Minimized
    End Sub
End Class

Public Class FlatTabControl
    Inherits TabControl
End Class

Public Class FlatButton
    Inherits Button
End Class

Public Class FlatLabel
    Inherits Label
End Class

Public Class FlatToggle
    Inherits CheckBox
    Public Shadows Event CheckedChanged(ByVal sender As Object)
    Protected Overrides Sub OnCheckedChanged(e As EventArgs)
        MyBase.OnCheckedChanged(e)
        RaiseEvent CheckedChanged(Me)
    End Sub
End Class

Public Class FlatCheckBox
    Inherits FlatToggle
End Class

Public Class FlatStatusBar
    Inherits Label
    Public Property RectColor As Color
        Get
            Return BackColor
        End Get
        Set(value As Color)
            BackColor = value
        End Set
    End Property
End Class

Public Class FlatProgressBar
    Inherits ProgressBar
End Class

Public Class FlatTrackBar
    Inherits TrackBar
End Class

Public Class FlatGroupBox
    Inherits GroupBox
End Class
