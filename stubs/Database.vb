' Stand-in for the CAD host's drawing database (Autodesk.AutoCAD.DatabaseServices): dictionaries,
' records, transactions, layouts and the plot settings validator. Not the host: only what the plug-in
' calls, plus what the example host and the tests need.
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

Public Enum OpenMode
    ForRead
    ForWrite
End Enum

Public Structure ObjectId
    Friend ReadOnly Target As DBObject

    Friend Sub New(ByVal target As DBObject)
        Me.Target = target
    End Sub
End Structure

Public Class DBObject
    Implements IDisposable

    Friend Db As Database

    ''' <summary>
    ''' The host frees the native object here; the stand-in has none to free.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

    ''' <summary>
    ''' Opens the object for write: the open transaction keeps its state, so that an abort restores it.
    ''' </summary>
    Public Sub UpgradeOpen()
        If Db IsNot Nothing Then Db.TransactionManager.Keep(Me)
    End Sub

    Friend Overridable Function Copy() As DBObject
        Return CType(MemberwiseClone(), DBObject)
    End Function

    Friend Sub Restore(ByVal state As DBObject)
        Dim t As Type = Me.GetType()
        While t IsNot Nothing
            For Each f As FieldInfo In t.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                f.SetValue(Me, f.GetValue(state))
            Next
            t = t.BaseType
        End While
    End Sub
End Class

''' <summary>
''' A drawing's database: a new one holds the layouts Model and Layout1 and uses color-dependent plot
''' styles.
''' </summary>
Public Class Database

    Public ReadOnly Property TransactionManager As New TransactionManager()
    Public ReadOnly Property NamedObjectsDictionaryId As ObjectId
    Public ReadOnly Property LayoutDictionaryId As ObjectId
    Public ReadOnly Property PlotSettingsDictionaryId As ObjectId

    ''' <summary>
    ''' True for color-dependent plot style tables (CTB), False for named ones (STB).
    ''' </summary>
    Public ReadOnly Property PlotStyleMode As Boolean = True

    Public Sub New()
        NamedObjectsDictionaryId = New ObjectId(New DBDictionary() With {.Db = Me})
        PlotSettingsDictionaryId = New ObjectId(New DBDictionary() With {.Db = Me})
        Dim layouts As New DBDictionary() With {.Db = Me}
        layouts.SetAt("Model", New Layout("Model", True))
        layouts.SetAt("Layout1", New Layout("Layout1", False))
        LayoutDictionaryId = New ObjectId(layouts)
    End Sub
End Class

Public Class TransactionManager

    Private ReadOnly mOpen As New Stack(Of Transaction)()

    Public Function StartTransaction() As Transaction
        Dim tr As New Transaction(Me)
        mOpen.Push(tr)
        Return tr
    End Function

    Friend Sub Keep(ByVal obj As DBObject)
        If mOpen.Count > 0 Then mOpen.Peek().Keep(obj)
    End Sub

    ''' <summary>
    ''' A committed transaction inside another hands its kept states on, so the outer one's abort
    ''' still restores them.
    ''' </summary>
    Friend Sub Close(ByVal tr As Transaction, ByVal committed As Boolean)
        mOpen.Pop()
        If committed AndAlso mOpen.Count > 0 Then mOpen.Peek().Kept.AddRange(tr.Kept)
    End Sub
End Class

Public Class Transaction
    Implements IDisposable

    Private ReadOnly mManager As TransactionManager
    Private mClosed As Boolean
    Friend ReadOnly Kept As New List(Of KeyValuePair(Of DBObject, DBObject))()

    Friend Sub New(ByVal manager As TransactionManager)
        mManager = manager
    End Sub

    Friend Sub Keep(ByVal obj As DBObject)
        Kept.Add(New KeyValuePair(Of DBObject, DBObject)(obj, obj.Copy()))
    End Sub

    Public Function GetObject(ByVal id As ObjectId, ByVal mode As OpenMode) As DBObject
        If mode = OpenMode.ForWrite Then Keep(id.Target)
        Return id.Target
    End Function

    ''' <summary>
    ''' The dictionary's SetAt already made the object part of the drawing.
    ''' </summary>
    Public Sub AddNewlyCreatedDBObject(ByVal obj As DBObject, ByVal add As Boolean)
    End Sub

    Public Sub Commit()
        mClosed = True
        mManager.Close(Me, True)
    End Sub

    ''' <summary>
    ''' Without Commit, every object written in this transaction gets its earlier state back.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If mClosed Then Return
        mClosed = True
        For i As Integer = Kept.Count - 1 To 0 Step -1
            Kept(i).Key.Restore(Kept(i).Value)
        Next
        mManager.Close(Me, False)
    End Sub
End Class

Public Structure DBDictionaryEntry

    Public ReadOnly Property Key As String
    Public ReadOnly Property Value As ObjectId

    Public Sub New(ByVal key As String, ByVal value As ObjectId)
        Me.Key = key
        Me.Value = value
    End Sub
End Structure

Public Class DBDictionary
    Inherits DBObject
    Implements IEnumerable

    Private mEntries As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)

    Public Function Contains(ByVal key As String) As Boolean
        Return mEntries.ContainsKey(key)
    End Function

    Public Function GetAt(ByVal key As String) As ObjectId
        Return mEntries(key)
    End Function

    ''' <summary>
    ''' Stores the object under key, replacing what was there.
    ''' </summary>
    Public Function SetAt(ByVal key As String, ByVal value As DBObject) As ObjectId
        value.Db = Db
        mEntries(key) = New ObjectId(value)
        Return mEntries(key)
    End Function

    Friend Overrides Function Copy() As DBObject
        Dim state As DBDictionary = MyBase.Copy()
        state.mEntries = New Dictionary(Of String, ObjectId)(mEntries, StringComparer.OrdinalIgnoreCase)
        Return state
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mEntries.Select(Function(p) New DBDictionaryEntry(p.Key, p.Value)).GetEnumerator()
    End Function
End Class

Public Class Xrecord
    Inherits DBObject

    Public Property Data As ResultBuffer
End Class

Public Class ResultBuffer
    Implements IEnumerable

    Private ReadOnly mValues As TypedValue()

    Public Sub New(ByVal ParamArray values As TypedValue())
        mValues = values
    End Sub

    Public Function AsArray() As TypedValue()
        Return mValues
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mValues.GetEnumerator()
    End Function
End Class

Public Structure TypedValue

    Public ReadOnly Property TypeCode As Short
    Public ReadOnly Property Value As Object

    Public Sub New(ByVal typeCode As Integer, Optional ByVal value As Object = Nothing)
        Me.TypeCode = typeCode
        Me.Value = value
    End Sub
End Structure

Public Enum PlotRotation
    Degrees000
    Degrees090
    Degrees180
    Degrees270
End Enum

Public Class PlotSettings
    Inherits DBObject

    Public ReadOnly Property ModelType As Boolean
    Public Property PlotSettingsName As String = ""
    Public Property PlotConfigurationName As String = "None"
    Public Property CanonicalMediaName As String = ""
    Public Property CurrentStyleSheet As String = ""
    Public Property PlotRotation As PlotRotation

    Public Sub New(ByVal modelType As Boolean)
        Me.ModelType = modelType
    End Sub

    ''' <summary>
    ''' The paper's width and height, read from the media's name, such as ISO_A4_(210.00_x_297.00_MM).
    ''' </summary>
    Public ReadOnly Property PlotPaperSize As Point2d
        Get
            Dim m As Match = Regex.Match(CanonicalMediaName, "\(([\d.]+)_x_([\d.]+)")
            If Not m.Success Then Return New Point2d(0, 0)
            Return New Point2d(Val(m.Groups(1).Value), Val(m.Groups(2).Value))
        End Get
    End Property
End Class

Public Class Layout
    Inherits PlotSettings

    Public ReadOnly Property LayoutName As String

    Public Sub New(ByVal name As String, ByVal modelType As Boolean)
        MyBase.New(modelType)
        LayoutName = name
        PlotSettingsName = name
    End Sub
End Class

''' <summary>
''' Knows the print devices of the working folder's Plotters\*.pc3, each file's lines being that
''' device's canonical media names, and the plot style tables of Plot Styles\*.ctb and *.stb. It
''' throws for a device, media or style that it doesn't have.
''' </summary>
Public Class PlotSettingsValidator

    Public Shared ReadOnly Property Current As New PlotSettingsValidator()

    Public Function GetPlotDeviceList() As List(Of String)
        Return FileNames("Plotters", "*.pc3")
    End Function

    Public Function GetPlotStyleSheetList() As List(Of String)
        Dim names As List(Of String) = FileNames("Plot Styles", "*.ctb")
        names.AddRange(FileNames("Plot Styles", "*.stb"))
        Return names
    End Function

    Public Function GetCanonicalMediaNameList(ByVal ps As PlotSettings) As List(Of String)
        Return MediaOf(ps.PlotConfigurationName)
    End Function

    Public Function GetLocaleMediaName(ByVal ps As PlotSettings, ByVal canonicalName As String) As String
        Return canonicalName.Replace("_", " ")
    End Function

    ''' <summary>
    ''' Without a media name the current one is kept where the device has it, else its first.
    ''' </summary>
    Public Sub SetPlotConfigurationName(ByVal ps As PlotSettings, ByVal device As String, ByVal media As String)
        Dim names As List(Of String) = MediaOf(device)
        If media Is Nothing Then media = If(names.Contains(ps.CanonicalMediaName), ps.CanonicalMediaName, names.FirstOrDefault())
        If Not names.Contains(media) Then Throw New ArgumentException("The device " & device & " has no media " & media)
        ps.PlotConfigurationName = device
        ps.CanonicalMediaName = media
    End Sub

    Public Sub SetCanonicalMediaName(ByVal ps As PlotSettings, ByVal media As String)
        If Not MediaOf(ps.PlotConfigurationName).Contains(media) Then Throw New ArgumentException("The device " & ps.PlotConfigurationName & " has no media " & media)
        ps.CanonicalMediaName = media
    End Sub

    Public Sub SetCurrentStyleSheet(ByVal ps As PlotSettings, ByVal styleSheet As String)
        If Not GetPlotStyleSheetList().Contains(styleSheet) Then Throw New ArgumentException("No plot style table " & styleSheet)
        ps.CurrentStyleSheet = styleSheet
    End Sub

    Public Sub SetPlotRotation(ByVal ps As PlotSettings, ByVal rotation As PlotRotation)
        ps.PlotRotation = rotation
    End Sub

    Private Function MediaOf(ByVal device As String) As List(Of String)
        If Not GetPlotDeviceList().Contains(device) Then Throw New ArgumentException("No print device " & device)
        Dim lines As String() = File.ReadAllLines(Path.Combine(Environment.CurrentDirectory, "Plotters", device))
        Return lines.Select(Function(l) l.Trim()).Where(Function(l) l <> "").ToList()
    End Function

    Private Shared Function FileNames(ByVal folder As String, ByVal pattern As String) As List(Of String)
        Dim dir As String = Path.Combine(Environment.CurrentDirectory, folder)
        If Not Directory.Exists(dir) Then Return New List(Of String)()
        Return Directory.GetFiles(dir, pattern).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n).ToList()
    End Function
End Class
End Namespace
