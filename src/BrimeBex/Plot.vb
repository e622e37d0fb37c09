Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace BrimeBex
Public Class Plot

    ''' <summary>
    ''' Paper sizes closer than this, in the units of their names, count as the same.
    ''' </summary>
    Private Const cSizeTolerance As Double = 0.5

    ''' <summary>
    ''' Takes the product's key before these helpers are used; nothing here checks it.
    ''' </summary>
    Public Shared Sub Activate(ByVal cLicense As String)
    End Sub

    ''' <summary>
    ''' Whether the drawing uses named plot style tables (STB) rather than color-dependent ones.
    ''' </summary>
    Public Shared Function IsSTB(ByVal db As Database) As Boolean
        Return Not db.PlotStyleMode
    End Function

    ''' <summary>
    ''' The drawing's named page setups when bPageSetups, then its layouts when bLayouts, opened for
    ''' read in tr.
    ''' </summary>
    Public Shared Function GetPlotSettings(ByVal db As Database, ByVal bPageSetups As Boolean, ByVal bLayouts As Boolean, ByVal tr As Transaction) As List(Of PlotSettings)
        Dim settingsList As New List(Of PlotSettings)
        If bPageSetups Then AddPlotSettings(db.PlotSettingsDictionaryId, tr, settingsList)
        If bLayouts Then AddPlotSettings(db.LayoutDictionaryId, tr, settingsList)
        Return settingsList
    End Function

    Private Shared Sub AddPlotSettings(ByVal dictId As ObjectId, ByVal tr As Transaction, ByVal settingsList As List(Of PlotSettings))
        Dim dict As DBDictionary = tr.GetObject(dictId, OpenMode.ForRead)
        For Each entry As DBDictionaryEntry In dict
            settingsList.Add(tr.GetObject(entry.Value, OpenMode.ForRead))
        Next
    End Sub

    ''' <summary>
    ''' The host's plot style tables of one kind: named ones (STB) when bSTB, else color-dependent.
    ''' </summary>
    Public Shared Function GetPlotStyleNames(ByVal bSTB As Boolean) As String()
        Dim ext As String = If(bSTB, ".stb", ".ctb")
        Return PlotSettingsValidator.Current.GetPlotStyleSheetList().Where(Function(n) n.EndsWith(ext, StringComparison.OrdinalIgnoreCase)).ToArray()
    End Function

    ''' <summary>
    ''' A media of the device whose paper has the size of ps's paper, either way round when bTurned;
    ''' GetDecodedString69 when the device has none.
    ''' </summary>
    Public Shared Function FindSimilarPapersizes(ByVal ps As PlotSettings, ByVal device As String, ByVal bTurned As Boolean) As String
        Dim psv As PlotSettingsValidator = PlotSettingsValidator.Current
        Dim size As Point2d = ps.PlotPaperSize
        Dim candidate As New PlotSettings(ps.ModelType)
        psv.SetPlotConfigurationName(candidate, device, Nothing)

        For Each media As String In psv.GetCanonicalMediaNameList(candidate)
            psv.SetCanonicalMediaName(candidate, media)
            Dim other As Point2d = candidate.PlotPaperSize
            If SameSize(size, other) OrElse (bTurned AndAlso SameSize(size, New Point2d(other.Y, other.X))) Then
                Return media
            End If
        Next
        Return StringTables.StringDecoder.GetDecodedString69()
    End Function

    Private Shared Function SameSize(ByVal a As Point2d, ByVal b As Point2d) As Boolean
        Return Math.Abs(a.X - b.X) < cSizeTolerance AndAlso Math.Abs(a.Y - b.Y) < cSizeTolerance
    End Function

    ''' <summary>
    ''' The name of the media as the host shows it.
    ''' </summary>
    Public Shared Function GetPapersizeLocale(ByVal media As String, ByVal ps As PlotSettings) As String
        Return PlotSettingsValidator.Current.GetLocaleMediaName(ps, media)
    End Function
End Class
End Namespace
