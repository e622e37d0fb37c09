Namespace Toolbox
''' <summary>
''' Settings kept in a plain text file, a line a value: its name, its type and the value itself,
''' separated by tabs.
''' </summary>
Public Class JXSettings

    Private ReadOnly mPath As String
    Private ReadOnly mValues As New Dictionary(Of String, Object)

    Private Sub New(ByVal path As String)
        mPath = path
    End Sub

    ''' <summary>
    ''' The settings kept in the file at path, an empty set when it doesn't exist yet; with bCreate a
    ''' missing file is written at once.
    ''' </summary>
    Public Shared Function GetJXSetting(ByVal path As String, ByVal bCreate As Boolean) As JXSettings
        Dim settings As New JXSettings(path)
        If IO.File.Exists(path) Then
            For Each line As String In IO.File.ReadAllLines(path)
                Dim parts As String() = line.Split(New Char() {ControlChars.Tab}, 3)
                If parts.Length = 3 Then
                    settings.mValues(parts(0)) = Convert.ChangeType(parts(2), Type.GetType(parts(1)), Globalization.CultureInfo.InvariantCulture)
                End If
            Next
        ElseIf bCreate Then
            settings.Save()
        End If
        Return settings
    End Function

    ''' <summary>
    ''' The stored value, converted to valueType when one is given; defaultValue when nothing is
    ''' stored under name.
    ''' </summary>
    Public Function GetVar(ByVal name As String, ByVal valueType As Type, ByVal defaultValue As Object) As Object
        Dim value As Object = Nothing
        If Not mValues.TryGetValue(name, value) Then Return defaultValue
        If valueType Is Nothing Then Return value
        Return Convert.ChangeType(value, valueType, Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Sub SetVar(ByVal name As String, ByVal value As Object)
        mValues(name) = value
    End Sub

    Public Sub Save()
        Dim lines As New List(Of String)
        For Each pair As KeyValuePair(Of String, Object) In mValues
            lines.Add(pair.Key & ControlChars.Tab & pair.Value.GetType().FullName & ControlChars.Tab & Convert.ToString(pair.Value, Globalization.CultureInfo.InvariantCulture))
        Next
        IO.File.WriteAllLines(mPath, lines)
    End Sub
End Class
End Namespace
