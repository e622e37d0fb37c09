Namespace PlotSetup
''' <summary>
''' Shown while the page setups are fixed.
''' </summary>
Public Class ProgressForm
    Inherits Form

    ''' <summary>
    ''' Builds a fixed tool window, 300 by 60, centred on screen and titled from cpaneFormText, with
    ''' a single label filling it.
    ''' </summary>
    Public Sub New()
        Text = ProjectResources.cpaneFormText
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Drawing.Size(300, 60)
        Controls.Add(New Label() With {.Text = "Fixing the page setups...", .Dock = DockStyle.Fill, .TextAlign = Drawing.ContentAlignment.MiddleCenter})
    End Sub
End Class
End Namespace
