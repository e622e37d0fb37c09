Namespace PlotSetup
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlotSettingsForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PlotSettingsForm))
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.ActivateButton = New System.Windows.Forms.Button()
        Me.PlotterLabel = New System.Windows.Forms.Label()
        Me.PlotterList = New System.Windows.Forms.ListBox()
        Me.AutoRunCheckBox = New System.Windows.Forms.CheckBox()
        Me.SetDateButton = New System.Windows.Forms.Button()
        Me.LastRunCaptionLabel = New System.Windows.Forms.Label()
        Me.LatestChangeCaptionLabel = New System.Windows.Forms.Label()
        Me.StylesCaptionLabel = New System.Windows.Forms.Label()
        Me.LatestChangeTextBox = New System.Windows.Forms.TextBox()
        Me.LastRunTextBox = New System.Windows.Forms.TextBox()
        Me.StyleList = New System.Windows.Forms.ListBox()
        Me.StyleListLabel = New System.Windows.Forms.Label()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.UnpreferredPlotterTextBox = New System.Windows.Forms.TextBox()
        Me.UnpreferredPlotterLabel = New System.Windows.Forms.Label()
        Me.UnpreferredStyleTextBox = New System.Windows.Forms.TextBox()
        Me.UnpreferredStyleLabel = New System.Windows.Forms.Label()
        Me.ToolTipProvider = New System.Windows.Forms.ToolTip(Me.components)
        Me.ServerPathTextBox = New System.Windows.Forms.TextBox()
        Me.ServerLoadCheckBox = New System.Windows.Forms.CheckBox()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.SettingsGroupBox = New System.Windows.Forms.GroupBox()
        Me.ServerPathLabel = New System.Windows.Forms.Label()
        Me.SettingsGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(616, 480)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(100, 33)
        Me.CancelButton.TabIndex = 0
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.Location = New System.Drawing.Point(489, 480)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(100, 33)
        Me.OkButton.TabIndex = 1
        Me.OkButton.Text = "OK"
        Me.ToolTipProvider.SetToolTip(Me.OkButton, "Save settings and closes the window.")
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'ActivateButton
        '
        Me.ActivateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ActivateButton.Location = New System.Drawing.Point(361, 480)
        Me.ActivateButton.Name = "ActivateButton"
        Me.ActivateButton.Size = New System.Drawing.Size(100, 33)
        Me.ActivateButton.TabIndex = 2
        Me.ActivateButton.Text = "&Activate"
        Me.ActivateButton.UseVisualStyleBackColor = True
        Me.ActivateButton.Visible = False
        '
        'PlotterLabel
        '
        Me.PlotterLabel.AutoSize = True
        Me.PlotterLabel.Location = New System.Drawing.Point(17, 69)
        Me.PlotterLabel.Name = "PlotterLabel"
        Me.PlotterLabel.Size = New System.Drawing.Size(132, 13)
        Me.PlotterLabel.TabIndex = 3
        Me.PlotterLabel.Text = "Unprefered Print Devices"
        '
        'PlotterList
        '
        Me.PlotterList.FormattingEnabled = True
        Me.PlotterList.Location = New System.Drawing.Point(20, 87)
        Me.PlotterList.Name = "PlotterList"
        Me.PlotterList.Size = New System.Drawing.Size(189, 264)
        Me.PlotterList.TabIndex = 4
        '
        'AutoRunCheckBox
        '
        Me.AutoRunCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AutoRunCheckBox.AutoSize = True
        Me.AutoRunCheckBox.Location = New System.Drawing.Point(435, 397)
        Me.AutoRunCheckBox.Name = "AutoRunCheckBox"
        Me.AutoRunCheckBox.Size = New System.Drawing.Size(211, 17)
        Me.AutoRunCheckBox.TabIndex = 11
        Me.AutoRunCheckBox.Text = "Automatically Set Page Setup Parameters"
        Me.AutoRunCheckBox.UseVisualStyleBackColor = True
        '
        'SetDateButton
        '
        Me.SetDateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SetDateButton.Location = New System.Drawing.Point(502, 113)
        Me.SetDateButton.Name = "SetDateButton"
        Me.SetDateButton.Size = New System.Drawing.Size(189, 33)
        Me.SetDateButton.TabIndex = 9
        Me.SetDateButton.Text = "Set as Latest Change Date"
        Me.SetDateButton.UseVisualStyleBackColor = True
        '
        'LastRunCaptionLabel
        '
        Me.LastRunCaptionLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LastRunCaptionLabel.Location = New System.Drawing.Point(432, 230)
        Me.LastRunCaptionLabel.Name = "LastRunCaptionLabel"
        Me.LastRunCaptionLabel.Size = New System.Drawing.Size(259, 108)
        Me.LastRunCaptionLabel.TabIndex = 8
        Me.LastRunCaptionLabel.Text = resources.GetString("Label2.Text")
        '
        'LatestChangeCaptionLabel
        '
        Me.LatestChangeCaptionLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LatestChangeCaptionLabel.AutoSize = True
        Me.LatestChangeCaptionLabel.Location = New System.Drawing.Point(432, 176)
        Me.LatestChangeCaptionLabel.Name = "LatestChangeCaptionLabel"
        Me.LatestChangeCaptionLabel.Size = New System.Drawing.Size(168, 13)
        Me.LatestChangeCaptionLabel.TabIndex = 9
        Me.LatestChangeCaptionLabel.Text = "Latest Setting Utility Run Date Time"
        '
        'StylesCaptionLabel
        '
        Me.StylesCaptionLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StylesCaptionLabel.AutoSize = True
        Me.StylesCaptionLabel.Location = New System.Drawing.Point(432, 69)
        Me.StylesCaptionLabel.Name = "StylesCaptionLabel"
        Me.StylesCaptionLabel.Size = New System.Drawing.Size(150, 13)
        Me.StylesCaptionLabel.TabIndex = 10
        Me.StylesCaptionLabel.Text = "Latest Known Settings Update"
        '
        'LatestChangeTextBox
        '
        Me.LatestChangeTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LatestChangeTextBox.Location = New System.Drawing.Point(435, 87)
        Me.LatestChangeTextBox.Name = "LatestChangeTextBox"
        Me.LatestChangeTextBox.ReadOnly = True
        Me.LatestChangeTextBox.Size = New System.Drawing.Size(255, 20)
        Me.LatestChangeTextBox.TabIndex = 8
        '
        'LastRunTextBox
        '
        Me.LastRunTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LastRunTextBox.Location = New System.Drawing.Point(435, 194)
        Me.LastRunTextBox.Name = "LastRunTextBox"
        Me.LastRunTextBox.ReadOnly = True
        Me.LastRunTextBox.Size = New System.Drawing.Size(255, 20)
        Me.LastRunTextBox.TabIndex = 10
        '
        'StyleList
        '
        Me.StyleList.FormattingEnabled = True
        Me.StyleList.Location = New System.Drawing.Point(215, 87)
        Me.StyleList.Name = "StyleList"
        Me.StyleList.Size = New System.Drawing.Size(189, 264)
        Me.StyleList.TabIndex = 5
        '
        'StyleListLabel
        '
        Me.StyleListLabel.AutoSize = True
        Me.StyleListLabel.Location = New System.Drawing.Point(212, 69)
        Me.StyleListLabel.Name = "StyleListLabel"
        Me.StyleListLabel.Size = New System.Drawing.Size(146, 13)
        Me.StyleListLabel.TabIndex = 13
        Me.StyleListLabel.Text = "Unprefered Print Style Sheets"
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescriptionLabel.AutoSize = True
        Me.DescriptionLabel.Location = New System.Drawing.Point(436, 346)
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Size = New System.Drawing.Size(10, 13)
        Me.DescriptionLabel.TabIndex = 15
        Me.DescriptionLabel.Text = "."
        '
        'UnpreferredPlotterTextBox
        '
        Me.UnpreferredPlotterTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UnpreferredPlotterTextBox.Location = New System.Drawing.Point(20, 394)
        Me.UnpreferredPlotterTextBox.Name = "UnpreferredPlotterTextBox"
        Me.UnpreferredPlotterTextBox.Size = New System.Drawing.Size(189, 20)
        Me.UnpreferredPlotterTextBox.TabIndex = 6
        Me.ToolTipProvider.SetToolTip(Me.UnpreferredPlotterTextBox, "Add a unprefered print device name pattern and press Enter to add it to the list." &
        "  Complies to SQL syntax.")
        '
        'UnpreferredPlotterLabel
        '
        Me.UnpreferredPlotterLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UnpreferredPlotterLabel.Location = New System.Drawing.Point(17, 363)
        Me.UnpreferredPlotterLabel.Name = "UnpreferredPlotterLabel"
        Me.UnpreferredPlotterLabel.Size = New System.Drawing.Size(192, 26)
        Me.UnpreferredPlotterLabel.TabIndex = 16
        Me.UnpreferredPlotterLabel.Text = "Add Unprefered Name Pattern:"
        '
        'UnpreferredStyleTextBox
        '
        Me.UnpreferredStyleTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UnpreferredStyleTextBox.Location = New System.Drawing.Point(215, 394)
        Me.UnpreferredStyleTextBox.Name = "UnpreferredStyleTextBox"
        Me.UnpreferredStyleTextBox.Size = New System.Drawing.Size(189, 20)
        Me.UnpreferredStyleTextBox.TabIndex = 7
        Me.ToolTipProvider.SetToolTip(Me.UnpreferredStyleTextBox, "Add a unprefered style sheet name pattern and press Enter to add it to the list. " &
        "Complies to SQL syntax.")
        '
        'UnpreferredStyleLabel
        '
        Me.UnpreferredStyleLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UnpreferredStyleLabel.Location = New System.Drawing.Point(212, 363)
        Me.UnpreferredStyleLabel.Name = "UnpreferredStyleLabel"
        Me.UnpreferredStyleLabel.Size = New System.Drawing.Size(186, 26)
        Me.UnpreferredStyleLabel.TabIndex = 18
        Me.UnpreferredStyleLabel.Text = "Add Unprefered Name Pattern:"
        '
        'ServerPathTextBox
        '
        Me.ServerPathTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ServerPathTextBox.Location = New System.Drawing.Point(12, 486)
        Me.ServerPathTextBox.Name = "ServerPathTextBox"
        Me.ServerPathTextBox.ReadOnly = True
        Me.ServerPathTextBox.Size = New System.Drawing.Size(280, 20)
        Me.ServerPathTextBox.TabIndex = 13
        Me.ToolTipProvider.SetToolTip(Me.ServerPathTextBox, "Add a unprefered style sheet name pattern and press Enter to add it to the list. " &
        "Complies to SQL syntax.")
        '
        'ServerLoadCheckBox
        '
        Me.ServerLoadCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ServerLoadCheckBox.AutoSize = True
        Me.ServerLoadCheckBox.Location = New System.Drawing.Point(12, 462)
        Me.ServerLoadCheckBox.Name = "ServerLoadCheckBox"
        Me.ServerLoadCheckBox.Size = New System.Drawing.Size(250, 17)
        Me.ServerLoadCheckBox.TabIndex = 12
        Me.ServerLoadCheckBox.Text = "Use Latest Setting Utility from Server Tool Box path:"
        Me.ServerLoadCheckBox.UseVisualStyleBackColor = True
        '
        'BrowseButton
        '
        Me.BrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BrowseButton.Location = New System.Drawing.Point(298, 486)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(29, 20)
        Me.BrowseButton.TabIndex = 14
        Me.BrowseButton.Text = "..."
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'SettingsGroupBox
        '
        Me.SettingsGroupBox.Controls.Add(Me.ServerPathLabel)
        Me.SettingsGroupBox.Controls.Add(Me.PlotterLabel)
        Me.SettingsGroupBox.Controls.Add(Me.PlotterList)
        Me.SettingsGroupBox.Controls.Add(Me.AutoRunCheckBox)
        Me.SettingsGroupBox.Controls.Add(Me.SetDateButton)
        Me.SettingsGroupBox.Controls.Add(Me.UnpreferredStyleTextBox)
        Me.SettingsGroupBox.Controls.Add(Me.LastRunCaptionLabel)
        Me.SettingsGroupBox.Controls.Add(Me.UnpreferredStyleLabel)
        Me.SettingsGroupBox.Controls.Add(Me.LatestChangeCaptionLabel)
        Me.SettingsGroupBox.Controls.Add(Me.UnpreferredPlotterTextBox)
        Me.SettingsGroupBox.Controls.Add(Me.StylesCaptionLabel)
        Me.SettingsGroupBox.Controls.Add(Me.UnpreferredPlotterLabel)
        Me.SettingsGroupBox.Controls.Add(Me.LatestChangeTextBox)
        Me.SettingsGroupBox.Controls.Add(Me.DescriptionLabel)
        Me.SettingsGroupBox.Controls.Add(Me.LastRunTextBox)
        Me.SettingsGroupBox.Controls.Add(Me.StyleList)
        Me.SettingsGroupBox.Controls.Add(Me.StyleListLabel)
        Me.SettingsGroupBox.Location = New System.Drawing.Point(12, 12)
        Me.SettingsGroupBox.Name = "SettingsGroupBox"
        Me.SettingsGroupBox.Size = New System.Drawing.Size(706, 428)
        Me.SettingsGroupBox.TabIndex = 3
        Me.SettingsGroupBox.TabStop = False
        Me.SettingsGroupBox.Text = "Page Setup Fix Settings"
        '
        'ServerPathLabel
        '
        Me.ServerPathLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ServerPathLabel.Location = New System.Drawing.Point(17, 24)
        Me.ServerPathLabel.Name = "ServerPathLabel"
        Me.ServerPathLabel.Size = New System.Drawing.Size(672, 27)
        Me.ServerPathLabel.TabIndex = 20
        Me.ServerPathLabel.Text = resources.GetString("Label8.Text")
        '
        'PlotSettingsForm
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        MyBase.CancelButton = Me.CancelButton
        Me.ClientSize = New System.Drawing.Size(728, 525)
        Me.Controls.Add(Me.SettingsGroupBox)
        Me.Controls.Add(Me.BrowseButton)
        Me.Controls.Add(Me.ServerPathTextBox)
        Me.Controls.Add(Me.ServerLoadCheckBox)
        Me.Controls.Add(Me.ActivateButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CancelButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "PlotSettingsForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Page Setup Fix Settings"
        Me.SettingsGroupBox.ResumeLayout(False)
        Me.SettingsGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend Shadows WithEvents CancelButton As Button
    Friend WithEvents OkButton As Button
    Friend WithEvents ActivateButton As Button
    Friend WithEvents PlotterLabel As Label
    Friend WithEvents PlotterList As ListBox
    Friend WithEvents AutoRunCheckBox As CheckBox
    Friend WithEvents SetDateButton As Button
    Friend WithEvents LastRunCaptionLabel As Label
    Friend WithEvents LatestChangeCaptionLabel As Label
    Friend WithEvents StylesCaptionLabel As Label
    Friend WithEvents LatestChangeTextBox As TextBox
    Friend WithEvents LastRunTextBox As TextBox
    Friend WithEvents StyleList As ListBox
    Friend WithEvents StyleListLabel As Label
    Friend WithEvents DescriptionLabel As Label
    Friend WithEvents UnpreferredPlotterTextBox As TextBox
    Friend WithEvents ToolTipProvider As ToolTip
    Friend WithEvents UnpreferredPlotterLabel As Label
    Friend WithEvents UnpreferredStyleTextBox As TextBox
    Friend WithEvents UnpreferredStyleLabel As Label
    Friend WithEvents ServerLoadCheckBox As CheckBox
    Friend WithEvents ServerPathTextBox As TextBox
    Friend WithEvents BrowseButton As Button
    Friend WithEvents SettingsGroupBox As GroupBox
    Friend WithEvents ServerPathLabel As Label
End Class
End Namespace
