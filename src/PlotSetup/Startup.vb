Imports Autodesk.AutoCAD.Runtime

<Assembly: ExtensionApplication(GetType(PlotSetup.Startup))>

Namespace PlotSetup
''' <summary>
''' The class that the host creates when it loads the plug-in.
''' </summary>
Public Class Startup
    Implements IExtensionApplication

    Public Sub Initialize() Implements IExtensionApplication.Initialize
        AppBootstrap.Initialize()
    End Sub

    Public Sub Terminate() Implements IExtensionApplication.Terminate
    End Sub
End Class
End Namespace
