Imports StringTables

Namespace PlotSetup
''' <summary>
''' The settings dialog's texts, and the names it stores its settings under: each is the entry that
''' md_Commands and AppBootstrap read.
''' </summary>
Friend Module ProjectResources

    Public Const cNoneText As String = ""
    Public Const byText As String = " on "
    Public Const cpaneFormText As String = "Page Setup Fix"
    Public Const cSettingsNotExistWarning As String = "There are no settings to show: the server folder does not exist."
    Public Const cNoUnpreferedPrinterProblem As String = "No preferred print device is set."
    ''' <summary>
    ''' These messages end in a colon and a space, so the device, table or folder name is appended
    ''' after them.
    ''' </summary>
    Public Const cUnknownPrinterMessage As String = "The preferred print device is not installed: "
    ''' <summary>
    ''' This and the next message begin with a space, so that when either is appended straight after
    ''' another message the two stay apart.
    ''' </summary>
    Public Const cUnknownPrintStyleMessage As String = " The preferred plot style table is not installed: "
    Public Const cNoUnpreferedPrintStyleProblem As String = " No preferred plot style table is set."
    Public Const cPathNotExistsMessage As String = "The server folder does not exist: "
    Public Const cServerLocationsMessage As String = "Choose the server folder that holds the settings file."

    ''' <summary>
    ''' These names are obtained from StringDecoder calls when the module is first used. Because a
    ''' call computes them, they are ReadOnly fields and not constants.
    ''' </summary>
    Public ReadOnly AutoRun As String = StringDecoder.GetDecodedString61()
    Public ReadOnly BadPrinters As String = StringDecoder.GetDecodedString62()
    Public ReadOnly BadStyleSheets As String = StringDecoder.GetDecodedString63()
    Public ReadOnly LastUpdate As String = StringDecoder.GetDecodedString64()
    Public ReadOnly BadPrintersPattern As String = StringDecoder.GetDecodedString65()
    Public ReadOnly BadStyleSheetsPattern As String = StringDecoder.GetDecodedString66()
    Public ReadOnly UseServerClient As String = StringDecoder.GetDecodedString67()
    Public ReadOnly ServerPath As String = StringDecoder.GetDecodedString68()
    ''' <summary>
    ''' The settings file's name is obtained the same way as the names above.
    ''' </summary>
    Public ReadOnly SettingsFileName As String = StringDecoder.GetDecodedString77()
End Module
End Namespace
