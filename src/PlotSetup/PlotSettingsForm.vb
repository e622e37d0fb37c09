' Edits the plot-setup settings. On load, the form fills the plotter and plot-style lists, shows
' the last run date read from the drawing and loads the server options from the local settings,
' then calls updateControls to show the values of the active settings object mJXsettings.
' mJXsettings is shared state: it points to the local settings, or to a settings file in the
' server folder when server loading is on and that folder exists. OK writes values back through
' saveSettings, while Cancel only closes; toggling server loading has already saved by then.
Imports Autodesk.AutoCAD.DatabaseServices
Imports BrimeBex.PageSetupFix
Imports BrimeBex.Commons1
Imports BrimeBex
Namespace PlotSetup
Partial Class PlotSettingsForm
    ''' <summary>
    ''' Set only by SetDateButton, so it keeps the default Date until that button is pressed.
    ''' </summary>
    Dim latestChangeVal As Date
    ''' <summary>
    ''' Lets ServerLoadCheckBox_CheckedChanged ignore Checked changes made by the form itself.
    ''' </summary>
    Dim changingByCode As Boolean
    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub OkButton_Click(sender As Object, e As EventArgs) Handles OkButton.Click


        saveSettings()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Does nothing when mJXsettings is Nothing, which also skips writing the server options to the
    ''' local settings.
    ''' </summary>
    Private Sub saveSettings()
        If mJXsettings IsNot Nothing Then
            mJXsettings.SetVar(AutoRun, Me.AutoRunCheckBox.Checked)
            ' A list with no selection leaves the stored value unchanged.
            If PlotterList.SelectedItem IsNot Nothing Then mJXsettings.SetVar(BadPrinters, PlotterList.SelectedItem)
            If StyleList.SelectedItem IsNot Nothing Then mJXsettings.SetVar(BadStyleSheets, StyleList.SelectedItem)
            ' A default Date has ToBinary 0, which equals Nothing for a Long, so LastUpdate is
            ' written only after SetDateButton was pressed.
            If latestChangeVal.ToBinary <> Nothing Then mJXsettings.SetVar(LastUpdate, latestChangeVal.ToBinary)
            mJXsettings.SetVar(BadPrintersPattern, Me.UnpreferredPlotterTextBox.Text)
            mJXsettings.SetVar(BadStyleSheetsPattern, Me.UnpreferredStyleTextBox.Text)
            ' Server options always go to the local settings, even while mJXsettings points to the
            ' server file.
            mlocalJXsettings.SetVar(UseServerClient, Me.ServerLoadCheckBox.Checked)
            mlocalJXsettings.SetVar(ServerPath, Me.ServerPathTextBox.Text)
        End If
    End Sub

    Private Sub PlotSettingsForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Commons1.ThisDatabase()
        ' The Activate button is shown only when the license check result differs from
        ' AppBootstrap.ConfigPath.
        If AppBootstrap.License.Licensed(True, False, True) <> AppBootstrap.ConfigPath Then ActivateButton.Visible = True

        Dim pltValid As PlotSettingsValidator = PlotSettingsValidator.Current
        Dim pltr As String = ProjectResources.cNoneText
        Try
            For Each pltr In pltValid.GetPlotDeviceList()
                PlotterList.Items.Add(pltr)
            Next
        Catch ex As Exception
            MessageBox.Show("Failed to get a list of print drivers: " & ex.Message, cpaneFormText)
            ' If the device list cannot be read, the stored printer value is added instead so it
            ' can still be shown and selected.
            pltr = mJXsettings.GetVar(BadPrinters, pltr.GetType(), Nothing)
            PlotterList.Items.Add(pltr)
        End Try


        Dim strs() As String
        Dim str As String
        ' Style names from the False and True calls end up in one list.
        strs = BrimeBex.Plot.GetPlotStyleNames(False)
        For Each str In strs
            StyleList.Items.Add(str)
        Next

        strs = BrimeBex.Plot.GetPlotStyleNames(True)
        For Each str In strs
            StyleList.Items.Add(str)
        Next

        Dim lastRun As Date = BrimeBex.PageSetupFix.md_Commands.ReadDateFromDrawing(Nothing)
        ' A ToBinary of 0 means no date was read, and the text box is left as it is.
        If lastRun.ToBinary <> Nothing Then LastRunTextBox.Text = lastRun.ToLongTimeString _
            & ProjectResources.byText & lastRun.ToLongDateString()

        changingByCode = True 'True while the setting is changed by code, not by the user.

        ' Setting Checked raises CheckedChanged, and the flag makes that handler return early, so
        ' loading neither saves nor switches settings.
        Me.ServerLoadCheckBox.Checked = mlocalJXsettings.GetVar(UseServerClient, Nothing, Nothing)
        Me.ServerPathTextBox.Text = mlocalJXsettings.GetVar(ServerPath, Nothing, Nothing)

        changingByCode = False

        updateControls()
    End Sub

    'Updates the Controls based on the settings.  
    Private Sub updateControls()
        ' With no settings object, the group is disabled and only the warning is shown.
        If mJXsettings Is Nothing Then
            Me.DescriptionLabel.Text = ProjectResources.cSettingsNotExistWarning
            Me.SettingsGroupBox.Enabled = False
            Return
        Else
            Me.SettingsGroupBox.Enabled = True
        End If
        Dim latestVal As String = ProjectResources.cNoneText

        Me.DescriptionLabel.Text = ProjectResources.cNoneText

        Try
            latestVal = mJXsettings.GetVar(BadPrinters, latestVal.GetType(), Nothing)
            ' If the stored name is not in the list, SelectedIndex stays -1. For example, a stored
            ' "X" that is missing from PlotterList gives the unknown-printer message followed by
            ' "X".
            Me.PlotterList.SelectedItem = latestVal
        Catch ex As Exception

        End Try
        If latestVal = ProjectResources.cNoneText Then
            Me.DescriptionLabel.Text = ProjectResources.cNoUnpreferedPrinterProblem
        ElseIf PlotterList.SelectedIndex < 0 Then
            Me.DescriptionLabel.Text = cUnknownPrinterMessage & latestVal
        End If

        Me.UnpreferredPlotterTextBox.Text = mJXsettings.GetVar(BadPrintersPattern, GetType(String), Nothing)
        Me.UnpreferredStyleTextBox.Text = mJXsettings.GetVar(BadStyleSheetsPattern, GetType(String), Nothing)

        latestVal = mJXsettings.GetVar(BadStyleSheets, GetType(String), Nothing)
        If latestVal <> ProjectResources.cNoneText Then
            Try
                Me.StyleList.SelectedItem = latestVal
            Catch ex As Exception

            End Try

            If StyleList.SelectedIndex < 0 Then
                ' Uses &= so the style message follows any printer message.
                DescriptionLabel.Text &= ProjectResources.cUnknownPrintStyleMessage & latestVal
            End If
        Else
            StyleList.SelectedIndex = -1
            DescriptionLabel.Text &= ProjectResources.cNoUnpreferedPrintStyleProblem
        End If

        Dim lastUpdate As Date = GetLatestChangeDate()
        If lastUpdate.ToBinary = Nothing Then
            Me.LatestChangeTextBox.Text = ProjectResources.cNoneText
        Else
            Me.LatestChangeTextBox.Text = lastUpdate.ToLongTimeString _
                & ProjectResources.byText & lastUpdate.ToLongDateString
        End If

        Me.AutoRunCheckBox.Checked = mJXsettings.GetVar(AutoRun, Nothing, Nothing)
    End Sub

    Private Sub SetDateButton_Click(sender As Object, e As EventArgs) Handles SetDateButton.Click
        latestChangeVal = Now()
        Me.LatestChangeTextBox.Text = latestChangeVal.ToLongTimeString _
            & ProjectResources.byText & latestChangeVal.ToLongDateString
    End Sub

    Private Sub ActivateButton_Click(sender As Object, e As EventArgs) Handles ActivateButton.Click
        If AppBootstrap.License.EnterActivationKey(ProjectResources.cNoneText, 0L) = AppBootstrap.ConfigPath Then ActivateButton.Visible = False
    End Sub

    Private Sub ServerLoadCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ServerLoadCheckBox.CheckedChanged
        If changingByCode Then Exit Sub
        changingByCode = True
        ' Saves the edits into the current mJXsettings before it is replaced, so they are not
        ' lost.
        saveSettings()
        mlocalJXsettings.SetVar(UseServerClient, ServerLoadCheckBox.Checked)
        ' Falls back to the local settings, and becomes Nothing (disabling the group) when the
        ' server folder is missing.
        mJXsettings = mlocalJXsettings
        If ServerLoadCheckBox.Checked Then
            Dim serverP As String = mlocalJXsettings.GetVar(ServerPath, Nothing, Nothing)
            If IO.Directory.Exists(serverP) Then
                mJXsettings = Toolbox.JXSettings.GetJXSetting(IO.Path.Combine(serverP, SettingsFileName), False)
            Else
                MessageBox.Show(cPathNotExistsMessage & serverP, cpaneFormText)
                mJXsettings = Nothing
            End If
        End If
        updateControls()
        changingByCode = False


    End Sub

    Private Sub BrowseButton_Click(sender As Object, e As EventArgs) Handles BrowseButton.Click
        Dim folderDialog As New FolderBrowserDialog()

        folderDialog.Description = cServerLocationsMessage

        If (folderDialog.ShowDialog() = DialogResult.OK) Then
            Dim serverP As String = folderDialog.SelectedPath
            mlocalJXsettings.SetVar(ServerPath, serverP)
            Me.ServerPathTextBox.Text = serverP
            If Me.ServerLoadCheckBox.Checked Then
                ' Setting Checked to a value it already has raises no CheckedChanged event, so the
                ' handler is called directly to reload from the new folder.
                ServerLoadCheckBox_CheckedChanged(Nothing, Nothing)
            Else
                ' This raises CheckedChanged, which switches to the server settings.
                Me.ServerLoadCheckBox.Checked = True
            End If

        End If
        ' The dialog is created per click and released here.
        folderDialog.Dispose()

    End Sub
End Class
End Namespace
