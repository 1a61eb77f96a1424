''' <summary> 
'''         Settings for layer, blockname and styles for creating catalog after geometry generation
''' </summary> 
Public Class ToolPalette_L3Dsettings

    ''' <summary>
    ''' The Load handler does nothing, so controls keep their designer defaults, such as font height
    ''' 50.
    ''' </summary>
    Private Sub UserControl1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
End Class
