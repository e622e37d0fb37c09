Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports BrimeBex
Imports BrimeBex.PageSetupFix
Imports PlotSetup
Imports StringTables
Imports Toolbox

''' <summary>
''' The plug-in's jobs as the host runs them: a working folder with two print devices and plot style
''' tables of both kinds, a new drawing, and the plug-in loaded through its start class.
''' </summary>
Public Class PageSetupFixTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own random temp folder,
    ''' which Dispose removes with everything under it, including the server folder one test makes.
    ''' </summary>
    Private ReadOnly mWork As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' The constructor sends console output here, so tests can search the banner and the messages
    ''' the plug-in writes.
    ''' </summary>
    Private ReadOnly mOut As New StringWriter()
    ''' <summary>
    ''' The local settings file sits beside the assembly, not in mWork, so Dispose leaves it behind;
    ''' the constructor deletes it before each test so values stored by one test never reach the
    ''' next.
    ''' </summary>
    Private ReadOnly mLocalFile As String = Path.Combine(AppBootstrap.GetAssemblyInfo().DirectoryPath, StringDecoder.GetDecodedString81())

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(mWork, "Plotters"))
        Directory.CreateDirectory(Path.Combine(mWork, "Plot Styles"))
        ' The two device files and two style tables written here are exactly what the dialog test
        ' expects in its lists. The paper names in Plotter A1.pc3, one per line, are what the
        ' paper-size test matches against, so changing any of them changes those assertions.
        File.WriteAllText(Path.Combine(mWork, "Plotters", "Office.pc3"), "ISO_A4_(210.00_x_297.00_MM)")
        File.WriteAllText(Path.Combine(mWork, "Plotters", "Plotter A1.pc3"), "ISO_A1_(841.00_x_594.00_MM)" & vbLf & "ISO_A4_(297.00_x_210.00_MM)")
        File.WriteAllText(Path.Combine(mWork, "Plot Styles", "acad.ctb"), "")
        File.WriteAllText(Path.Combine(mWork, "Plot Styles", "acad.stb"), "")
        Directory.SetCurrentDirectory(mWork)
        File.Delete(mLocalFile)
        Console.SetOut(mOut)
        ' A fresh document collection per test drops drawings and handlers left by an earlier
        ' test; Add then opens the one drawing that ThisDatabase and the drawing stamp work on.
        Core.Application.DocumentManager = New DocumentCollection()
        Application.DocumentManager.Add()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(mWork, True)
    End Sub

    ''' <summary>
    ''' Takes alternating name and value and saves once after all are set, e.g. StoreLocal(AutoRun,
    ''' True) sets one pair at i = 0. An odd count of arguments makes namesAndValues(i + 1) run past
    ''' the end and throw.
    ''' </summary>
    Private Sub StoreLocal(ByVal ParamArray namesAndValues As Object())
        Dim settings As JXSettings = JXSettings.GetJXSetting(mLocalFile, False)
        For i As Integer = 0 To namesAndValues.Length - 1 Step 2
            settings.SetVar(namesAndValues(i), namesAndValues(i + 1))
        Next
        settings.Save()
    End Sub

    ''' <summary>
    ''' With no type and no default, a name that was never stored gives null, as the server test
    ''' relies on for ServerPath.
    ''' </summary>
    Private Function ReadLocal(ByVal name As String) As Object
        Return JXSettings.GetJXSetting(mLocalFile, False).GetVar(name, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Wraps each short as an Int16 typed value, the shape the date functions take: Ints(1, 2,
    ''' 2026) is day 1, month 2, year 2026.
    ''' </summary>
    Private Shared Function Ints(ByVal ParamArray values As Short()) As ResultBuffer
        Return New ResultBuffer(values.Select(Function(v) New TypedValue(LispDataType.Int16, v)).ToArray())
    End Function

    ''' <summary>
    ''' The host's part at load: it creates the start class that the assembly names, then is idle.
    ''' </summary>
    Private Sub Load()
        ' Only the start class named by the assembly attribute is created and initialized. The
        ' single idle event raised afterwards lets any work the plug-in defers to the first idle
        ' run.
        Dim start As ExtensionApplicationAttribute = GetType(md_Commands).Assembly.GetCustomAttribute(Of ExtensionApplicationAttribute)()
        CType(Activator.CreateInstance(start.Type), IExtensionApplication).Initialize()
        Core.Application.RaiseIdle()
    End Sub

    ''' <summary>
    ''' Runs PAGESETUPFIX and hands its dialog to act once it is shown; a failure closes the dialog.
    ''' </summary>
    Private Sub RunCommandWithDialog(ByVal act As Action(Of PlotSettingsForm))
        Dim failure As Exception = Nothing
        ' Windows Forms timer ticks arrive through the message loop, so they fire while the
        ' command shows its dialog and the call to comPageSetupFix has not yet returned.
        Dim timer As New Windows.Forms.Timer() With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim frm As PlotSettingsForm = Windows.Forms.Application.OpenForms.OfType(Of PlotSettingsForm)().FirstOrDefault()
                                   If frm Is Nothing Then Return
                                   ' Stopping before act runs keeps act from running a second time
                                   ' on a later tick.
                                   timer.Stop()
                                   Try
                                       act(frm)
                                   Catch ex As Exception
                                       failure = ex
                                       ' Closing the dialog lets the blocked command call return,
                                       ' so the stored failure can be thrown on the test thread
                                       ' instead of leaving the dialog open.
                                       frm.Close()
                                   End Try
                               End Sub
        timer.Start()
        ' If the command returns without ever showing the dialog, act never runs and nothing is
        ' thrown here.
        md_Commands.comPageSetupFix()
        timer.Dispose()
        If failure IsNot Nothing Then Throw failure
    End Sub

    <Fact>
    Public Sub Load_ReadsLocalSettingsAndWritesBanner()
        StoreLocal(BadPrinters, "Office.pc3")
        Load()
        Assert.Equal("Office.pc3", md_Commands.mlocalJXSettings.GetVar(BadPrinters, Nothing, Nothing))
        ' The banner is decoded string 85 followed directly by the command name.
        Assert.Contains(StringDecoder.GetDecodedString85() & "PageSetupFix", mOut.ToString())
    End Sub

    <Fact>
    Public Sub PageSetupFixCommand_OkSavesChoicesThatLispReadsBack()
        Load()
        RunCommandWithDialog(Sub(frm)
                                 frm.PlotterList.SelectedItem = "Office.pc3"
                                 frm.StyleList.SelectedItem = "acad.ctb"
                                 frm.UnpreferredPlotterTextBox.Text = "Old*"
                                 frm.UnpreferredStyleTextBox.Text = "mono*"
                                 frm.AutoRunCheckBox.Checked = True
                                 ' The date button sets the latest change date to today, which
                                 ' lisp_LatestChangeDate later returns as day, month and year.
                                 frm.SetDateButton.PerformClick()
                                 frm.OkButton.PerformClick()
                             End Sub)
        Assert.Equal("Old*", ReadLocal(BadPrintersPattern))
        Assert.Equal("mono*", ReadLocal(BadStyleSheetsPattern))
        Dim commands As New md_Commands()
        ' With no argument the lisp functions only read, so these calls show what OK saved, not
        ' values the calls set.
        Assert.Equal("Office.pc3", commands.lisp_ChangePlotter(Nothing).Value)
        Assert.Equal("acad.ctb", commands.lisp_ChangeStyle(Nothing).Value)
        Assert.Equal(CShort(LispDataType.T_atom), commands.lisp_PageSetupFixAutoRun(Nothing).TypeCode)
        Dim latest As TypedValue() = CType(commands.lisp_LatestChangeDate(Nothing), ResultBuffer).AsArray()
        Assert.Equal({Today.Day, Today.Month, Today.Year}, latest.Select(Function(v) CInt(v.Value)))
    End Sub

    <Fact>
    Public Sub ValidCadVersion_ComparesWithHostVersion()
        ' Against the host these tests run on, 25.1 passes and 24.0 fails.
        Assert.True(md_Commands.ValidCadVersion(25.1))
        Assert.False(md_Commands.ValidCadVersion(24.0))
    End Sub

    <Fact>
    Public Sub LispPageSetupFix_LicenceRefusesAndDrawingStaysUnstamped()
        Load()
        ' The call answers T even though the licence refuses; the drawing keeps no stamp, which
        ' ReadDateFromDrawing reports as Date.MinValue.
        Assert.Equal(CShort(LispDataType.T_atom), New md_Commands().lisp_PageSetupFix(Nothing).TypeCode)
        Assert.Equal(Date.MinValue, md_Commands.ReadDateFromDrawing())
    End Sub

    <Fact>
    Public Sub Dialog_ActivateIsRefusedAndButtonStaysShown()
        Load()
        Using frm As New PlotSettingsForm()
            frm.Show()
            frm.ActivateButton.PerformClick()
            Assert.True(frm.ActivateButton.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub Dialog_ShowsStoredSettingsAndListsHostTables()
        Dim changed As New Date(2026, 3, 4)
        Dim stamped As New Date(2026, 5, 6)
        ' The latest change date is stored as the Long from ToBinary, and the drawing is stamped
        ' with a null first argument before Load, so the dialog reads both sources fresh when it
        ' opens.
        StoreLocal(AutoRun, True, BadPrinters, "Plotter A1.pc3", BadStyleSheets, "acad.stb", BadPrintersPattern, "Old*", BadStyleSheetsPattern, "mono*", LastUpdate, changed.ToBinary())
        md_Commands.WriteDateToDrawing(Nothing, stamped)
        Load()
        Using frm As New PlotSettingsForm()
            frm.Show()
            Assert.Equal({"Office.pc3", "Plotter A1.pc3"}, frm.PlotterList.Items.Cast(Of String)())
            Assert.Equal({"acad.ctb", "acad.stb"}, frm.StyleList.Items.Cast(Of String)())
            Assert.Equal("Plotter A1.pc3", frm.PlotterList.SelectedItem)
            Assert.Equal("acad.stb", frm.StyleList.SelectedItem)
            Assert.Equal("Old*", frm.UnpreferredPlotterTextBox.Text)
            Assert.Equal("mono*", frm.UnpreferredStyleTextBox.Text)
            Assert.True(frm.AutoRunCheckBox.Checked)
            ' Both sides use the current culture's long date format, so the check holds in any
            ' culture.
            Assert.Contains(changed.ToLongDateString(), frm.LatestChangeTextBox.Text)
            Assert.Contains(stamped.ToLongDateString(), frm.LastRunTextBox.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Dialog_ServerBoxShowsAndSavesServerFileButKeepsFlagLocal()
        Dim server As String = Path.Combine(mWork, "server")
        Directory.CreateDirectory(server)
        Dim serverFile As String = Path.Combine(server, SettingsFileName)
        Dim serverSettings As JXSettings = JXSettings.GetJXSetting(serverFile, False)
        serverSettings.SetVar(BadPrinters, "Plotter A1.pc3")
        serverSettings.Save()
        ' The local file points at the server folder while keeping its own device, so the test can
        ' tell which file each value came from.
        StoreLocal(BadPrinters, "Office.pc3", ServerPath, server)
        Load()
        Dim shown As Object = Nothing
        RunCommandWithDialog(Sub(frm)
                                 ' Ticking the box switches the dialog to the server file, which
                                 ' is why the selected device becomes Plotter A1.pc3 rather than
                                 ' the local Office.pc3.
                                 frm.ServerLoadCheckBox.Checked = True
                                 shown = frm.PlotterList.SelectedItem
                                 frm.UnpreferredPlotterTextBox.Text = "Old*"
                                 frm.OkButton.PerformClick()
                             End Sub)
        Assert.Equal("Plotter A1.pc3", shown)
        Assert.Equal("Old*", JXSettings.GetJXSetting(serverFile, False).GetVar(BadPrintersPattern, Nothing, Nothing))
        ' The server flag and path stay in the local file and never reach the server file, and the
        ' local device choice is left as it was.
        Assert.Equal(True, ReadLocal(UseServerClient))
        Assert.Equal(server, ReadLocal(ServerPath))
        Assert.Null(JXSettings.GetJXSetting(serverFile, False).GetVar(ServerPath, Nothing, Nothing))
        Assert.Equal("Office.pc3", ReadLocal(BadPrinters))
    End Sub

    <Fact>
    Public Sub Lisp_AfterLoadUsesLocalSettings()
        Load()
        Dim commands As New md_Commands()
        ' Passing a text value both sets and returns it, and the new value is saved to the local
        ' file at once.
        Assert.Equal("X", commands.lisp_ChangePlotter(New ResultBuffer(New TypedValue(LispDataType.Text, "X"))).Value)
        Assert.Equal("X", ReadLocal(BadPrinters))
        commands.lisp_PageSetupFixAutoRun(New ResultBuffer(New TypedValue(LispDataType.T_atom)))
        Assert.Equal(CShort(LispDataType.T_atom), commands.lisp_PageSetupFixAutoRun(Nothing).TypeCode)
        ' An Int16 where a style name is expected gives nil and writes decoded message 131 to the
        ' console.
        Assert.Equal(CShort(LispDataType.Nil), commands.lisp_ChangeStyle(Ints(5)).TypeCode)
        Assert.Contains(StringDecoder.GetDecodedString131(), mOut.ToString())
        commands.lisp_LatestChangeDate(Ints(1, 2, 2026))
        ' 31 February does not exist, so the call leaves the stored date at 1 February 2026 and
        ' returns that date.
        Dim kept As TypedValue() = CType(commands.lisp_LatestChangeDate(Ints(31, 2, 2026)), ResultBuffer).AsArray()
        Assert.Equal({1, 2, 2026}, kept.Select(Function(v) CInt(v.Value)))
    End Sub

    <Fact>
    Public Sub AutoRun_IdleOnceAndEachNewDrawingReachTheFix()
        StoreLocal(AutoRun, True)
        Dim before As Integer = FENROTOR_World.License.Checks
        Load()
        ' Load already raised one idle event; raising a second still adds only one licence check,
        ' so the automatic run happens once per session on idle. Each new drawing then adds one
        ' more check.
        Core.Application.RaiseIdle()
        Assert.Equal(before + 1, FENROTOR_World.License.Checks)
        Application.DocumentManager.Add()
        Assert.Equal(before + 2, FENROTOR_World.License.Checks)
    End Sub

    <Fact>
    Public Sub JXSettings_KeepsTypesAndGivesDefault()
        Dim file As String = Path.Combine(mWork, "settings")
        Dim settings As JXSettings = JXSettings.GetJXSetting(file, False)
        settings.SetVar("flag", True)
        settings.SetVar("date", New Date(2026, 3, 4).ToBinary())
        settings.SetVar("text", "a" & vbTab & "b")
        settings.Save()
        Dim read As JXSettings = JXSettings.GetJXSetting(file, False)
        ' Each value comes back with its own type, Boolean, Long and String, and the tab inside
        ' the text survives the save and the reload.
        Assert.Equal(Of Object)(True, read.GetVar("flag", Nothing, Nothing))
        Assert.Equal(Of Object)(New Date(2026, 3, 4).ToBinary(), read.GetVar("date", Nothing, Nothing))
        Assert.Equal(Of Object)("a" & vbTab & "b", read.GetVar("text", Nothing, Nothing))
        ' A name that is absent gives the default passed in, here "none".
        Assert.Equal(Of Object)("none", read.GetVar("absent", GetType(String), "none"))
    End Sub

    <Fact>
    Public Sub GetPlotSettings_GivesPageSetupsAndLayoutsAsAsked()
        Dim db As Database = Commons1.ThisDatabase()
        Using tr As Transaction = Commons1.NewTrans(db)
            ' The transaction is disposed without Commit, so the added page setup is rolled back
            ' when the Using block ends and other tests never see it.
            CType(tr.GetObject(db.PlotSettingsDictionaryId, OpenMode.ForWrite), DBDictionary).SetAt("Half", New PlotSettings(False) With {.PlotSettingsName = "Half"})
            ' False gives only the layouts, Model then Layout1; True puts the named page setups
            ' ahead of them.
            Assert.Equal({"Model", "Layout1"}, Plot.GetPlotSettings(db, False, True, tr).Select(Function(ps) ps.PlotSettingsName))
            Assert.Equal({"Half", "Model", "Layout1"}, Plot.GetPlotSettings(db, True, True, tr).Select(Function(ps) ps.PlotSettingsName))
        End Using
    End Sub

    <Fact>
    Public Sub FindSimilarPapersizes_MatchesTurnedPaperOrNone()
        Dim ps As New PlotSettings(False)
        PlotSettingsValidator.Current.SetPlotConfigurationName(ps, "Office.pc3", "ISO_A4_(210.00_x_297.00_MM)")
        ' The device Office.pc3 has portrait A4. With True the search on Plotter A1.pc3 accepts
        ' the turned sheet, 297 x 210. With False it finds no size and returns decoded string 69.
        Assert.Equal("ISO_A4_(297.00_x_210.00_MM)", Plot.FindSimilarPapersizes(ps, "Plotter A1.pc3", True))
        Assert.Equal(StringDecoder.GetDecodedString69(), Plot.FindSimilarPapersizes(ps, "Plotter A1.pc3", False))
    End Sub
End Class
