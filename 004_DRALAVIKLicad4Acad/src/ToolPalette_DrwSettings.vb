''' <summary>
''' Defines a user control whose Load handler does nothing.
''' </summary>
Public Class ToolPalette_DrwSettings

    Private Sub UserControl1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

End Class
