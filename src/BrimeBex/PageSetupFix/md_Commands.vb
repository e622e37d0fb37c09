' Adds an AutoCAD command and several LISP functions that rewrite the page setups and layouts
' returned by Plot.GetPlotSettings so they use the plotter and plot style held in settings. The
' command, the drawing-open handler, the idle handler and the LISP entry points all lead into
' PageSetupFix. PageSetupFix tests each change on a scratch PlotSettings before applying it to the
' real one, then stamps the drawing with the run time. In automatic mode that stamp is compared
' with a stored latest-change date, so a drawing is reprocessed only when the settings are newer.
' Log lines build up in mcache, and WriteCache prints them on the next Idle event. mJXSettings
' must be chosen before PageSetupFix runs: the command chooses it itself, while the other entry
' points rely on its current value.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Toolbox
Imports PlotSetup
Imports StringTables

Namespace BrimeBex.PageSetupFix
Public Class md_Commands

    ''' <summary>
    ''' Read directly for the central-settings switch and the folder path, and saved by
    ''' comPageSetupFix; mJXSettings is reset to this object at the start of each command.
    ''' </summary>
    Public Shared mlocalJXSettings As JXSettings 'Local AutoCAD Settings
    ''' <summary>
    ''' mJXSettings may be the same object as mlocalJXSettings, a settings file from the server
    ''' folder, or Nothing when that folder is missing.
    ''' </summary>
    Public Shared mJXSettings As JXSettings 'Settings in use (could also be the local settings)

    Public Const jxAutoRun = "AutoRun"
    Public Const jxPlotter = "Plotter"
    Public Const jxPlotStyle = "PlotStyle"
    Public Const jxLatestChangeDate = "LastestChangeDate"
    Public Const jxStyleToReplace = "StyleToReplace"
    Public Const jxPlotterToReplace = "PlotterToReplace"
    Public Const jxServerPath = "ServerPath"
    Public Const jxServerRef = "ServerRef"

    ''' <summary>
    ''' Runs PageSetupFix in automatic mode when the value read into runauto is True. While
    ''' mJXSettings is Nothing it does nothing, so opening a drawing never shows the folder-missing
    ''' message.
    ''' </summary>
    Public Shared Sub StartUpOfDrawing(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)

        If mJXSettings IsNot Nothing Then
            Dim runauto As Boolean
            ' runauto.GetType is taken from the still-default Boolean, so this simply asks GetVar
            ' for a Boolean.
            runauto = mJXSettings.GetVar(StringDecoder.GetDecodedString61(), runauto.GetType, Nothing)

            If runauto = True Then
                'Do PageSetupFix
                PageSetupFix(True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the version text can be parsed and is at or below maxversion; a
    ''' missing value or an unparsable prefix gives False.
    ''' </summary>
    Public Shared Function ValidCadVersion(ByVal maxversion As Double) As Boolean
        'Takes the current cad version number, and compares to a max version specified in the calling lisp code. If equal or below then valid.
        'Autocad 2013 Would have a value of 19.1
        Dim retbool As Boolean = False
        Dim objACadVer As Object = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable(StringDecoder.GetDecodedString89())
        Dim iACadVer As Double

        If objACadVer IsNot Nothing Then
            ' Only the first four characters are parsed: text beginning "24.1" gives 24.1 and
            ' passes a limit of 25.1, while "25.2" fails.
            If Double.TryParse(objACadVer.ToString.Substring(0, 4), iACadVer) Then
                'Compare current autocad version to the maximum supported
                If iACadVer <= maxversion Then
                    retbool = True
                End If
            End If
        End If

        Return retbool
    End Function

    ''' <summary>
    ''' Log lines gathered during a run; WriteCache prints them and swaps in a fresh list, and
    ''' SaveSettings adds its failure message here as well.
    ''' </summary>
    Private Shared mcache As List(Of String) = New List(Of String)

    ''' <summary>
    ''' Interactive entry: checks the version, picks the settings source and shows PlotSettingsForm.
    ''' Only on OK does it run PageSetupFix in manual mode and then save both the in-use and the
    ''' local settings.
    ''' </summary>
    <CommandMethod("JTBWPLUGINS", "PAGESETUPFIX", CommandFlags.Modal)>
    Public Shared Sub comPageSetupFix()

        'Check the current AutoCAD version is compatible with current MS.NET Framework Version
        If Not ValidCadVersion(25.1) Then
            MessageBox.Show(StringDecoder.GetDecodedString90(), StringDecoder.GetDecodedString15(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Exit Sub
        End If

        ' mJXSettings starts as the local settings; central settings switch it to a settings file
        ' in the server folder, or to Nothing when that folder is missing, which PageSetupFix
        ' reports before stopping.
        mJXSettings = mlocalJXSettings

        'Local AutoCAD Settings
        Dim bUseCentral As Boolean = mlocalJXSettings.GetVar(StringDecoder.GetDecodedString67(), GetType(Boolean), Nothing)

        ' With the central switch on, the folder decides the source. A missing folder leaves
        ' mJXSettings as Nothing, so PageSetupFix stops with its message instead of quietly using
        ' local values.
        If bUseCentral Then
            Dim configFolderPath As String = mlocalJXSettings.GetVar(StringDecoder.GetDecodedString68(), Nothing, Nothing)

            If Directory.Exists(configFolderPath) Then
                mJXSettings = JXSettings.GetJXSetting(Path.Combine(configFolderPath, StringDecoder.GetDecodedString77()), False)
            Else
                mJXSettings = Nothing
            End If
        End If

        Try

            'Create form, if ok is clicked then program needs to run
            Dim frm As New PlotSettingsForm
            Dim run As System.Windows.Forms.DialogResult = Application.ShowModalDialog(frm)

            If run = System.Windows.Forms.DialogResult.OK Then
                PageSetupFix()

                'Save Current User Settings
                SaveSettings()


                ' Saves the local settings too; when mJXSettings is the same object as
                ' mlocalJXSettings, that object is written twice.
                SaveSettings(True)

            End If

        Catch ex As System.Exception
            ' Any failure while showing the form or running the fix is reduced to one fixed
            ' message box, without the exception detail.
            MsgBox(StringDecoder.GetDecodedString91(), MsgBoxStyle.OkOnly, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Save failures are not rethrown. The message goes to the command line at once and into
    ''' mcache, so WriteCache repeats it at the next idle point.
    ''' </summary>
    Private Shared Sub SaveSettings(Optional ByVal bLocalAutoCad As Boolean = False)

        Try
            If bLocalAutoCad Then
                mlocalJXSettings.Save()
            Else
                mJXSettings.Save()
            End If
        Catch ex As System.Exception
            Commons1.ThisEditor().WriteMessage(StringDecoder.GetDecodedString92())
            If mcache IsNot Nothing Then
                mcache.Add(StringDecoder.GetDecodedString92())
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Removes itself first, so it runs once per AddHandler. It then performs the same automatic
    ''' run as StartUpOfDrawing, provided a document is active.
    ''' </summary>
    Public Shared Sub RunAtIdle(ByVal sender As Object, ByVal e As EventArgs)
        RemoveHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.Idle, AddressOf RunAtIdle

        If mJXSettings IsNot Nothing Then
            If Commons1.ThisDocument() IsNot Nothing Then
                Dim runauto As Boolean
                runauto = mJXSettings.GetVar(StringDecoder.GetDecodedString61(), runauto.GetType, Nothing)

                If runauto = True Then
                    'Do PageSetupFix
                    PageSetupFix(True)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Added by PageSetupFix and removed on first call, so the log is flushed once per run. Each
    ''' cached line is printed between the two decoded strings. mcache is replaced even when no
    ''' document is open, so lines are dropped rather than carried over.
    ''' </summary>
    Private Shared Sub WriteCache(ByVal s As Object, ByVal e As EventArgs)
        RemoveHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.Idle, AddressOf WriteCache

        If Commons1.ThisDocument() IsNot Nothing Then
            For Each c As String In mcache
                Commons1.ThisEditor().WriteMessage(StringDecoder.GetDecodedString93() & c & StringDecoder.GetDecodedString94())
            Next

        End If

        mcache = New List(Of String)

    End Sub

    ''' <summary>
    ''' Returns True only when the loop finishes and the transaction commits. auto is passed to the
    ''' license check and turns on the date gate: an automatic run skips drawings stamped after the
    ''' latest settings change, while a manual run always proceeds.
    ''' </summary>
    Private Shared Function PageSetupFix(Optional ByVal auto As Boolean = False) As Boolean

        ' Continues only when the license check result equals AppBootstrap.ConfigPath. These first
        ' two exits happen before the idle hook and the progress form exist; every later return
        ' closes the progress form.
        If AppBootstrap.License.CheckLicenseOrTrial(auto, 0, False) <> AppBootstrap.ConfigPath Then
            Return False
        ElseIf mJXSettings Is Nothing Then
            Dim configFolderPath As String = mlocalJXSettings.GetVar(StringDecoder.GetDecodedString68(), Nothing, Nothing)
            MessageBox.Show(StringDecoder.GetDecodedString78() & configFolderPath, StringDecoder.GetDecodedString10())
            Return False
        Else
            ' Hooked before any log line is added, so whichever branch ends the run, its messages
            ' still appear at the next idle point.
            AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.Idle, AddressOf WriteCache

            Dim progress As New ProgressForm
            Application.ShowModelessDialog(progress)
            ' Lets the modeless progress form paint before the long synchronous loop blocks the UI
            ' thread.
            System.Windows.Forms.Application.DoEvents()

            mcache.Add(StringDecoder.GetDecodedString95())
            mcache.Add(StringDecoder.GetDecodedString96())
            mcache.Add(StringDecoder.GetDecodedString69())

            Dim prefPlotter As String = mJXSettings.GetVar(StringDecoder.GetDecodedString62(), Nothing, Nothing)
            Dim prefStyle As String = mJXSettings.GetVar(StringDecoder.GetDecodedString63(), Nothing, Nothing)

            ' tableExt starts as one extension and switches to the other when Plot.IsSTB reports
            ' that table type for the drawing.
            Dim tableExt As String = StringDecoder.GetDecodedString97()
            If Plot.IsSTB(Commons1.ThisDatabase()) Then
                tableExt = StringDecoder.GetDecodedString98()
            End If

            ' The Xor is True when the drawing's table type and the pattern match on prefStyle
            ' disagree. The last three characters of prefStyle are then replaced by tableExt, so a
            ' 12-character name keeps its first 9, and the change is logged.
            If (tableExt = StringDecoder.GetDecodedString98()) Xor (prefStyle.ToUpper() Like StringDecoder.GetDecodedString99()) Then
                prefStyle = prefStyle.Substring(0, prefStyle.Length - 3) & tableExt
                mcache.Add(StringDecoder.GetDecodedString100() & tableExt.ToUpper() & StringDecoder.GetDecodedString101() & prefStyle)
            End If

            ' span is the latest change date minus the drawing's stamp. An unstamped drawing reads
            ' as DateTime.FromBinary(0), the minimum date, so span is positive. A stamp two days
            ' after the change gives -2 days, and an automatic run is skipped.
            Dim span As TimeSpan
            Try
                span = GetLatestChangeDate().Subtract(ReadDateFromDrawing())
            Catch ex As System.Exception
                MessageBox.Show(StringDecoder.GetDecodedString102() & ex.Message)
                progress.Close()
                Return False
            End Try

            ' Nothing to do when both preferences equal the GetDecodedString69 value; the same
            ' value also switches off the plotter or style half on its own further down.
            If prefPlotter = StringDecoder.GetDecodedString69() AndAlso prefStyle = StringDecoder.GetDecodedString69() Then
                mcache.Add(StringDecoder.GetDecodedString103())
                progress.Close()
                Return False
            ElseIf Not auto OrElse span.TotalDays >= 0 Then
                Dim doc As Document = Commons1.ThisDocument()
                Dim db As Database = Commons1.ThisDatabase()
                Dim tr As Transaction = Commons1.NewTrans(db)

                ' The document lock lets this run from event, idle and LISP contexts, not only
                ' from the modal command. The loop's edits share tr, and the date stamp uses a
                ' nested transaction inside it.
                Using doc.LockDocument()
                    Using tr
                        Try
                            Dim psv As PlotSettingsValidator = PlotSettingsValidator.Current
                            Dim settingsList As List(Of PlotSettings) = Plot.GetPlotSettings(db, False, True, tr)

                            For Each ps As PlotSettings In settingsList
                                Dim replacePlotter As Boolean
                                Dim replaceStyle As Boolean
                                Dim rotation As PlotRotation

                                ' Opened for write because the validator calls below change ps
                                ' directly.
                                ps.UpgradeOpen()
                                mcache.Add(StringDecoder.GetDecodedString69())
                                mcache.Add(StringDecoder.GetDecodedString69())

                                Dim lay As Layout = TryCast(ps, Layout)
                                If lay Is Nothing Then
                                    mcache.Add(ps.PlotSettingsName & StringDecoder.GetDecodedString104())
                                Else
                                    mcache.Add(StringDecoder.GetDecodedString105() & lay.LayoutName & StringDecoder.GetDecodedString106())
                                End If
                                mcache.Add(StringDecoder.GetDecodedString107())

                                ' newPs is a scratch object used to check that a plotter, media or
                                ' style is accepted before anything is written to ps. It is
                                ' disposed at the end of each iteration and on the early exits.
                                Dim newPs As New PlotSettings(ps.ModelType)
                                Dim mustReplace As Boolean = False

                                ' Flags the current plotter or style when it matches a configured
                                ' pattern. Unflagged values are still replaced if the validator
                                ' rejects them on newPs.
                                CheckReplace(ps.PlotConfigurationName, ps.CurrentStyleSheet, replacePlotter, replaceStyle)

                                ' Plotter half, skipped when prefPlotter equals the
                                ' GetDecodedString69 value.
                                If prefPlotter <> StringDecoder.GetDecodedString69() Then
                                    mustReplace = False
                                    Dim wasLandscape As Boolean

                                    Try
                                        If replacePlotter Then
                                            mustReplace = True
                                        Else
                                            psv.SetPlotConfigurationName(newPs, ps.PlotConfigurationName, Nothing)
                                        End If
                                    Catch ex As System.Exception
                                        mustReplace = True
                                    End Try

                                    If mustReplace Then
ReplacePlotter:
                                        ' Reached in order or by GoTo ReplacePlotter from the paper-size
                                        ' fallback below, which sends a layout here to switch to
                                        ' the preferred plotter when its current plotter has no
                                        ' matching paper.
                                        mcache.Add(StringDecoder.GetDecodedString108())
                                        mcache.Add(StringDecoder.GetDecodedString109() & ps.PlotConfigurationName & StringDecoder.GetDecodedString110() & prefPlotter & StringDecoder.GetDecodedString111())
                                        Try
                                            ' If prefPlotter itself is rejected, the function
                                            ' returns without committing, so changes already made
                                            ' to earlier entries are discarded when tr is
                                            ' disposed.
                                            psv.SetPlotConfigurationName(newPs, prefPlotter, Nothing)
                                            mcache.Add(StringDecoder.GetDecodedString112())
                                        Catch ex As System.Exception
                                            mcache.Add(StringDecoder.GetDecodedString113() & prefPlotter)
                                            newPs.Dispose()
                                            progress.Close()
                                            Return False
                                        End Try
                                    End If

                                    ' Orientation is captured from the old paper size before the
                                    ' plotter and media are applied to ps further down.
                                    wasLandscape = ps.PlotPaperSize.X > ps.PlotPaperSize.Y

                                    ' Keeps the current media when the new plotter accepts it;
                                    ' otherwise it falls back to a similar paper size from
                                    ' Plot.FindSimilarPapersizes.
                                    Try
                                        If ps.CanonicalMediaName <> StringDecoder.GetDecodedString69() Then
                                            psv.SetCanonicalMediaName(newPs, ps.CanonicalMediaName)
                                        End If
                                    Catch ex As System.Exception
                                        Try
                                            Dim similar As String = Plot.FindSimilarPapersizes(ps, newPs.PlotConfigurationName, True)
                                            ' With no similar size and newPs not yet on
                                            ' prefPlotter, control jumps back to switch plotters
                                            ' and retry the media. Once newPs uses prefPlotter
                                            ' this comparison fails, which blocks a second jump,
                                            ' and the run goes on with the media newPs already
                                            ' has.
                                            If similar = StringDecoder.GetDecodedString69() Then
                                                mcache.Add(StringDecoder.GetDecodedString114() & ps.CanonicalMediaName & StringDecoder.GetDecodedString115())
                                                If newPs.PlotConfigurationName <> prefPlotter Then
                                                    GoTo ReplacePlotter
                                                End If
                                            Else
                                                mcache.Add(StringDecoder.GetDecodedString116() & ps.CanonicalMediaName & StringDecoder.GetDecodedString110() & Plot.GetPapersizeLocale(similar, ps) & StringDecoder.GetDecodedString111())
                                                psv.SetCanonicalMediaName(newPs, similar)
                                                mcache.Add(StringDecoder.GetDecodedString117())
                                            End If
                                        Catch ex2 As System.Exception
                                            mcache.Add(StringDecoder.GetDecodedString118() & ex2.Message)
                                            ' Same guard as above. If newPs is already on
                                            ' prefPlotter, this entry is abandoned with ps
                                            ' unchanged, and its style step is skipped too.
                                            If newPs.PlotConfigurationName <> prefPlotter Then
                                                GoTo ReplacePlotter
                                            End If
                                            newPs.Dispose()
                                            Continue For
                                        End Try
                                    End Try

                                    ' Applies the plotter and media that newPs accepted to ps in a
                                    ' single call.
                                    psv.SetPlotConfigurationName(ps, newPs.PlotConfigurationName, newPs.CanonicalMediaName)

                                    ' If the switch turned a landscape sheet portrait or the
                                    ' reverse, the rotation is turned 90 degrees to keep the
                                    ' drawing's orientation on paper. For example, 297 by 210
                                    ' replaced by 210 by 297 turns Degrees000 into Degrees090, and
                                    ' Degrees180 into Degrees270.
                                    If wasLandscape Xor ps.PlotPaperSize.X > ps.PlotPaperSize.Y Then
                                        Select Case ps.PlotRotation
                                            Case PlotRotation.Degrees000
                                                rotation = PlotRotation.Degrees090
                                            Case PlotRotation.Degrees090
                                                rotation = PlotRotation.Degrees000
                                            Case PlotRotation.Degrees180
                                                rotation = PlotRotation.Degrees270
                                            Case PlotRotation.Degrees270
                                                rotation = PlotRotation.Degrees180
                                        End Select
                                        psv.SetPlotRotation(ps, rotation)
                                    End If
                                End If

                                ' Style half: a flagged style, or one the validator rejects on
                                ' newPs, is replaced by prefStyle. A failure here is only logged,
                                ' and the loop continues.
                                If prefStyle <> StringDecoder.GetDecodedString69() Then
                                    mustReplace = False

                                    Try
                                        If replaceStyle Then
                                            mustReplace = True
                                        Else
                                            psv.SetCurrentStyleSheet(newPs, ps.CurrentStyleSheet)
                                        End If
                                    Catch ex As System.Exception
                                        mustReplace = True
                                    End Try

                                    If mustReplace Then
                                        If ps.CurrentStyleSheet = StringDecoder.GetDecodedString69() Then
                                            mcache.Add(StringDecoder.GetDecodedString119())
                                        Else
                                            mcache.Add(StringDecoder.GetDecodedString120() & ps.CurrentStyleSheet & StringDecoder.GetDecodedString121())
                                        End If

                                        Try
                                            psv.SetCurrentStyleSheet(newPs, prefStyle)
                                            mcache.Add(StringDecoder.GetDecodedString122() & newPs.CurrentStyleSheet)
                                            ' ps gets the style name as newPs reports it after
                                            ' validation, not the raw prefStyle text.
                                            psv.SetCurrentStyleSheet(ps, newPs.CurrentStyleSheet)
                                        Catch ex As System.Exception
                                            mcache.Add(StringDecoder.GetDecodedString123() & prefStyle)
                                        End Try
                                    End If
                                End If
                                newPs.Dispose()
                            Next

                        Catch ex As System.Exception
                            mcache.Add(StringDecoder.GetDecodedString118() & ex.Message)
                            progress.Close()
                            Return False
                        End Try

                        ' Stamps the current time before the outer commit; ReadDateFromDrawing
                        ' compares against this value on the next automatic run.
                        WriteDateToDrawing(Nothing, Now)
                        tr.Commit()
                    End Using
                End Using

                progress.Close()
                mcache.Add(StringDecoder.GetDecodedString69())
                mcache.Add(StringDecoder.GetDecodedString69())
                mcache.Add(StringDecoder.GetDecodedString124())
                Return True
            Else
                progress.Close()
                mcache.Add(StringDecoder.GetDecodedString125())
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' Names are upper-cased so matching ignores case. Each name is first compared with a member,
    ''' named by GetDecodedString126, of its preferred setting. Only a differing name is tested
    ''' against the wildcard patterns, obtained through CallByName, and the first Like match sets
    ''' the flag. A name equal to the preferred value is never flagged.
    ''' </summary>
    Private Shared Sub CheckReplace(ByVal plotterName As String, ByVal styleName As String, ByRef replacePlotter As Boolean, ByRef replaceStyle As Boolean)

        plotterName = plotterName.ToUpper()
        styleName = styleName.ToUpper()
        replacePlotter = False
        replaceStyle = False

        If plotterName <> CallByName(mJXSettings.GetVar(StringDecoder.GetDecodedString62(), Nothing, Nothing), StringDecoder.GetDecodedString126(), CallType.Get) Then
            Dim plotterPatterns As String() = CallByName(mJXSettings.GetVar(StringDecoder.GetDecodedString65(), Nothing, Nothing), StringDecoder.GetDecodedString127(), CallType.Get, StringDecoder.GetDecodedString128())
            For Each pattern As String In plotterPatterns
                pattern = pattern.ToUpper()
                If plotterName Like pattern Then
                    replacePlotter = True
                    Exit For
                End If
            Next
        End If

        ' A style equal to the GetDecodedString69 value is swapped for the GetDecodedString129
        ' value before matching, so a pattern can still catch it.
        If styleName = StringDecoder.GetDecodedString69() Then
            styleName = StringDecoder.GetDecodedString129()
        End If

        If styleName <> CallByName(mJXSettings.GetVar(StringDecoder.GetDecodedString63(), Nothing, Nothing), StringDecoder.GetDecodedString126(), CallType.Get) Then
            Dim stylePatterns As String() = CallByName(mJXSettings.GetVar(StringDecoder.GetDecodedString66(), Nothing, Nothing), StringDecoder.GetDecodedString127(), CallType.Get, StringDecoder.GetDecodedString128())
            For Each pattern As String In stylePatterns
                pattern = pattern.ToUpper()
                If styleName Like pattern Then
                    replaceStyle = True
                    Exit Sub
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns the date held as a binary Long in the first value of the Xrecord under the
    ''' GetDecodedString15 key of the named objects dictionary. A missing entry or any read error
    ''' leaves binaryDate at 0, which gives the minimum date. The transaction is only read from and
    ''' is never committed.
    ''' </summary>
    Friend Shared Function ReadDateFromDrawing(Optional ByVal db As Database = Nothing) As DateTime

        Dim tr As Transaction
        Dim binaryDate As Long = 0

        If db Is Nothing Then
            db = Commons1.ThisDatabase()
        End If

        tr = db.TransactionManager.StartTransaction()
        Using tr
            Dim nod As DBDictionary
            Dim nodId As ObjectId = db.NamedObjectsDictionaryId
            nod = tr.GetObject(nodId, OpenMode.ForRead)

            Try
                If nod.Contains(StringDecoder.GetDecodedString15()) Then
                    Dim recId As ObjectId = nod.GetAt(StringDecoder.GetDecodedString15())
                    For Each tv As TypedValue In CType(tr.GetObject(recId, OpenMode.ForRead), Xrecord).Data
                        binaryDate = tv.Value
                        Exit For
                    Next
                End If
            Catch ex As System.Exception
            End Try
        End Using

        Return DateTime.FromBinary(binaryDate)

    End Function

    ''' <summary>
    ''' Builds a new Xrecord holding value.ToBinary() and stores it under the key
    ''' ReadDateFromDrawing reads; DBDictionary.SetAt replaces any earlier entry. Errors while
    ''' storing are swallowed, and the transaction is still committed.
    ''' </summary>
    Friend Shared Sub WriteDateToDrawing(ByVal db As Database, ByVal value As DateTime)

        If db Is Nothing Then
            db = Commons1.ThisDatabase()
        End If

        Dim tr As Transaction = db.TransactionManager.StartTransaction()
        Using tr
            Dim binaryDate As Long = value.ToBinary()
            Dim nod As DBDictionary
            Dim nodId As ObjectId = db.NamedObjectsDictionaryId
            nod = tr.GetObject(nodId, OpenMode.ForWrite)

            Dim xrec As New Xrecord
            xrec.Data = New ResultBuffer(New TypedValue(160, binaryDate))

            Try
                nod.SetAt(StringDecoder.GetDecodedString15(), xrec)
                tr.AddNewlyCreatedDBObject(xrec, True)
            Catch ex As System.Exception
            End Try

            tr.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Reverses SetLatestChangeDate: the stored Long is turned back into a DateTime with
    ''' DateTime.FromBinary.
    ''' </summary>
    Friend Shared Function GetLatestChangeDate() As DateTime
        Return DateTime.FromBinary(mJXSettings.GetVar(StringDecoder.GetDecodedString64(), GetType(Long), Nothing))
    End Function

    ''' <summary>
    ''' Writes to mJXSettings and saves it at once, so mJXSettings must not be Nothing when this is
    ''' called.
    ''' </summary>
    Friend Shared Sub SetLatestChangeDate(ByVal value As DateTime)
        Dim binaryDate As Long = value.ToBinary()
        mJXSettings.SetVar(StringDecoder.GetDecodedString64(), binaryDate)
        SaveSettings()
    End Sub

    ''' <summary>
    ''' Acts as both setter and getter. Given day, month and year, it stores that date and returns
    ''' the arguments. Missing or invalid arguments, such as month 13, throw inside the Try. The
    ''' stored date is then returned as a day, month, year list, or nil when its binary value is 0.
    ''' </summary>
    <LispFunction("l+PageSetupFix_LatestChangeDate")>
    Public Function lisp_LatestChangeDate(ByVal args As ResultBuffer) As Object

        If mJXSettings Is Nothing Then
            Dim configFolderPath As String = mlocalJXSettings.GetVar(StringDecoder.GetDecodedString68(), Nothing, Nothing)
            MessageBox.Show(StringDecoder.GetDecodedString78() & configFolderPath, StringDecoder.GetDecodedString10())
            Return New TypedValue(LispDataType.Nil)
        End If

        Try

            Dim resbuf As TypedValue() = args.AsArray
            Dim day As Integer = resbuf(0).Value
            Dim month As Integer = resbuf(1).Value
            Dim year As Integer = resbuf(2).Value


            SetLatestChangeDate(New DateTime(year, month, day))

            'AutoCAD is expecting you to return something.
            '"If you return True, the function will return a T"
            Return args

        Catch ex As System.Exception

            Dim storedDate As DateTime = GetLatestChangeDate()
            If storedDate.ToBinary = 0 Then
                Return New TypedValue(LispDataType.Nil)
            End If

            Return New ResultBuffer(New TypedValue(LispDataType.Int16, storedDate.Day),
                                    New TypedValue(LispDataType.Int16, storedDate.Month),
                                    New TypedValue(LispDataType.Int16, storedDate.Year))

        End Try

    End Function

    ''' <summary>
    ''' Stores a text argument in the setting PageSetupFix reads as prefPlotter, then saves and
    ''' echoes it back. A non-text argument prints a message and returns nil. A missing argument
    ''' throws, and the current setting is returned as text instead.
    ''' </summary>
    <LispFunction("l+PageSetupFix_Plotter")>
    Public Function lisp_ChangePlotter(ByVal args As ResultBuffer) As TypedValue

        If mJXSettings Is Nothing Then
            Dim configFolderPath As String = mlocalJXSettings.GetVar(StringDecoder.GetDecodedString68(), Nothing, Nothing)
            MessageBox.Show(StringDecoder.GetDecodedString78() & configFolderPath, StringDecoder.GetDecodedString10())
            Return New TypedValue(LispDataType.Nil)
        End If

        Try

            Dim resbuf As TypedValue() = args.AsArray
            Dim arg As TypedValue = resbuf(0)

            If arg.TypeCode = LispDataType.Text Then
                mJXSettings.SetVar(StringDecoder.GetDecodedString62(), arg.Value)
                SaveSettings()
                Return arg
            Else
                Commons1.ThisEditor().WriteMessage(StringDecoder.GetDecodedString130())
                Return New TypedValue(LispDataType.Nil)
            End If

        Catch ex As System.Exception
            Return New TypedValue(LispDataType.Text, mJXSettings.GetVar(StringDecoder.GetDecodedString62(), Nothing, Nothing))
        End Try

    End Function
    ''' <summary>
    ''' Same pattern as lisp_ChangePlotter, applied to the setting PageSetupFix reads as prefStyle.
    ''' </summary>
    <LispFunction("l+PageSetupFix_Style")>
    Public Function lisp_ChangeStyle(ByVal args As ResultBuffer) As TypedValue

        If mJXSettings Is Nothing Then
            Dim configFolderPath As String = mlocalJXSettings.GetVar(StringDecoder.GetDecodedString68(), Nothing, Nothing)
            MessageBox.Show(StringDecoder.GetDecodedString78() & configFolderPath, StringDecoder.GetDecodedString10())
            Return New TypedValue(LispDataType.Nil)
        End If

        Try

            Dim resbuf As TypedValue() = args.AsArray
            Dim arg As TypedValue = resbuf(0)

            If arg.TypeCode = LispDataType.Text Then
                mJXSettings.SetVar(StringDecoder.GetDecodedString63(), arg.Value)
                SaveSettings()
                Return arg
            Else
                Commons1.ThisEditor().WriteMessage(StringDecoder.GetDecodedString131())
                Return New TypedValue(LispDataType.Nil)
            End If

        Catch ex As System.Exception
            Return New TypedValue(LispDataType.Text, mJXSettings.GetVar(StringDecoder.GetDecodedString63(), Nothing, Nothing))
        End Try

    End Function

    ''' <summary>
    ''' T as the first argument selects automatic mode, with its license mode and date gate; any
    ''' other argument, or none, runs manual mode. The result is nil when PageSetupFix returns True
    ''' and T when it returns False.
    ''' </summary>
    <LispFunction("l+PageSetupFix")>
    Public Function lisp_PageSetupFix(ByVal args As ResultBuffer) As TypedValue

        Commons1.Activate(StringDecoder.GetDecodedString84())

        If mJXSettings Is Nothing Then
            Dim configFolderPath As String = mlocalJXSettings.GetVar(StringDecoder.GetDecodedString68(), Nothing, Nothing)
            MessageBox.Show(StringDecoder.GetDecodedString78() & configFolderPath, StringDecoder.GetDecodedString10())
            Return New TypedValue(LispDataType.Nil)
        End If

        Dim success As Boolean = False

        Try

            Dim resbuf As TypedValue() = args.AsArray
            Dim arg As TypedValue = resbuf(0)

            If arg.TypeCode = LispDataType.T_atom Then
                success = PageSetupFix(True)
            Else
                success = PageSetupFix()
            End If

        Catch ex As System.Exception
            success = PageSetupFix()
        End Try

        If success Then
            Return New TypedValue(LispDataType.Nil)
        Else
            Return New TypedValue(LispDataType.T_atom)
        End If

    End Function

    ''' <summary>
    ''' Nil switches off the setting read into runauto, and any other argument switches it on; the
    ''' settings are saved and nil is returned. With no argument, the exception path reports the
    ''' current value as T or nil instead.
    ''' </summary>
    <LispFunction("l+PageSetupFix_AutoRun")>
    Public Function lisp_PageSetupFixAutoRun(ByVal args As ResultBuffer) As TypedValue

        Commons1.Activate(StringDecoder.GetDecodedString84())

        If mJXSettings Is Nothing Then
            Dim configFolderPath As String = mlocalJXSettings.GetVar(StringDecoder.GetDecodedString68(), Nothing, Nothing)
            MessageBox.Show(StringDecoder.GetDecodedString78() & configFolderPath, StringDecoder.GetDecodedString10())
            Return New TypedValue(LispDataType.Nil)
        End If

        Try

            Dim resbuf As TypedValue() = args.AsArray
            Dim arg As TypedValue = resbuf(0)

            If arg.TypeCode = LispDataType.Nil Then
                mJXSettings.SetVar(StringDecoder.GetDecodedString61(), False)
            Else
                mJXSettings.SetVar(StringDecoder.GetDecodedString61(), True)
            End If

            SaveSettings()

        Catch ex As System.Exception
            If mJXSettings.GetVar(StringDecoder.GetDecodedString61(), GetType(Boolean), Nothing) Then
                Return New TypedValue(LispDataType.T_atom)
            Else
                Return New TypedValue(LispDataType.Nil)
            End If
        End Try

        Return New TypedValue(LispDataType.Nil)

    End Function

End Class
End Namespace
