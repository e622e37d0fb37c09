' Starts the add-in inside AutoCAD. Initialize activates the helper modules with one shared code,
' hooks the drawing-creation and idle events, picks which settings object the commands use, builds
' the license object, and greets the user if a drawing is already open. The settings live in
' shared fields on md_Commands, so the hooked handlers read whatever Initialize assigned there.
Imports Autodesk.AutoCAD.ApplicationServices
Namespace PlotSetup
Friend Class AppBootstrap


    Public Shared License As FENROTOR_World.License

    Friend Shared ConfigPath As String = StringTables.StringDecoder.GetDecodedString80()

    Public Shared Sub Initialize()

        ' Modules are activated first, before any handler or settings call can reach them.
        ActivateModules()
        ' Only drawings created after this point get StartUpOfDrawing. A drawing already open at
        ' load time only gets the welcome message below.
        AddHandler Core.Application.DocumentManager.DocumentCreated, New DocumentCollectionEventHandler(AddressOf BrimeBex.PageSetupFix.md_Commands.StartUpOfDrawing)
        AddHandler Core.Application.Idle, New EventHandler(AddressOf BrimeBex.PageSetupFix.md_Commands.RunAtIdle)

        Dim configFolderPath As String
        BrimeBex.PageSetupFix.md_Commands.mlocalJXSettings = Toolbox.JXSettings.GetJXSetting(System.IO.Path.Combine(My.Application.Info.DirectoryPath, StringTables.StringDecoder.GetDecodedString81()), False)
        ' If GetVar returns Nothing, bUseCentral is False and central settings stay off.
        Dim bUseCentral As Boolean = BrimeBex.PageSetupFix.md_Commands.mlocalJXSettings.GetVar(StringTables.StringDecoder.GetDecodedString67(), GetType(Boolean), Nothing)
        ' mJXSettings starts as the local settings; central settings switch it to the settings file
        ' in the server folder.
        BrimeBex.PageSetupFix.md_Commands.mJXSettings = BrimeBex.PageSetupFix.md_Commands.mlocalJXSettings
        ' In central mode mJXSettings is either replaced by the server file or, if the folder is
        ' missing, set to Nothing after a warning. Later readers must therefore cope with a
        ' Nothing settings object.
        If bUseCentral Then
            configFolderPath = BrimeBex.PageSetupFix.md_Commands.mlocalJXSettings.GetVar(StringTables.StringDecoder.GetDecodedString68(), Nothing, Nothing)
            If System.IO.Directory.Exists(configFolderPath) Then
                BrimeBex.PageSetupFix.md_Commands.mJXSettings = Toolbox.JXSettings.GetJXSetting(System.IO.Path.Combine(configFolderPath, StringTables.StringDecoder.GetDecodedString77()), False)
            Else
                MessageBox.Show(StringTables.StringDecoder.GetDecodedString78() & configFolderPath, StringTables.StringDecoder.GetDecodedString10())
                BrimeBex.PageSetupFix.md_Commands.mJXSettings = Nothing
            End If
        End If
        ' The license is built whatever the settings outcome. GetAssemblyInfo is called twice
        ' here, once for the product name and once for the version.
        License = FENROTOR_World.License.NewLicense(New FENROTOR_World.LicenseOptions() With {.AppPath = My.Application.Info.DirectoryPath, .iCode = StringTables.StringDecoder.GetDecodedString82(), .ProductName = GetAssemblyInfo().ProductName, .ProductVersion = GetAssemblyInfo().Version, .AcadAppCOM = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, .SpecialKey = StringTables.StringDecoder.GetDecodedString83(), .TrialLimit = 15, .TrialMode = FENROTOR_World.License.TrialMode.LimitedQuantity, .NoServer_MaxAttempt = 3, .NoServer_MinAttemptInternal = 10, .NoServer_FrozenAfterAttempts = 10}, StringTables.StringDecoder.GetDecodedString84())
        ' With no active document there is no editor to write to, so the greeting is skipped.
        If BrimeBex.Commons1.ThisDocument() IsNot Nothing Then
            ShowWelcomeMessage()
        End If
    End Sub

    Friend Shared Sub ShowWelcomeMessage()
        BrimeBex.Commons1.ThisEditor().WriteMessage(StringTables.StringDecoder.GetDecodedString85() & GetAssemblyInfo().ProductName & StringTables.StringDecoder.GetDecodedString86() & GetAssemblyInfo().Version.ToString() & StringTables.StringDecoder.GetDecodedString87() & GetAssemblyInfo().CompanyName & StringTables.StringDecoder.GetDecodedString88())
    End Sub

    Friend Shared Sub ActivateModules()
        ' The same decoded code is passed to all three modules and to the license constructor in
        ' Initialize.
        Dim cLicense As String = StringTables.StringDecoder.GetDecodedString84()
        Toolbox.Commons3.Activate(cLicense)
        BrimeBex.Commons1.Activate(cLicense)
        BrimeBex.Plot.Activate(cLicense)
    End Sub

    ''' <summary>
    ''' Reads the attributes of this add-in's own assembly. Each call builds a new AssemblyInfo, so
    ''' ShowWelcomeMessage creates three of them.
    ''' </summary>
    Friend Shared Function GetAssemblyInfo() As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        Dim executionAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(executionAssembly)
    End Function
End Class
End Namespace
