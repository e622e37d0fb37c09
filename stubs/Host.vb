' Stand-in for the CAD host's .NET API (Autodesk.AutoCAD.*): documents, editor, events, commands and
' geometry. It is not the host and does not rebuild it: it holds what the plug-in calls, and what the
' example host and the tests need to play the host's part.
Namespace Autodesk.AutoCAD.ApplicationServices

Public Class Application

    Public Shared ReadOnly Property DocumentManager As DocumentCollection
        Get
            Return Core.Application.DocumentManager
        End Get
    End Property

    ''' <summary>
    ''' There is no COM here, so no application object is handed out.
    ''' </summary>
    Public Shared ReadOnly Property AcadApplication As Object
        Get
            Return Nothing
        End Get
    End Property

    Public Shared Function ShowModalDialog(ByVal form As Form) As DialogResult
        Return form.ShowDialog()
    End Function

    Public Shared Sub ShowModelessDialog(ByVal form As Form)
        form.Show()
    End Sub
End Class

''' <summary>
''' An open drawing: a new one holds the layouts Model and Layout1.
''' </summary>
Public Class Document

    Public ReadOnly Property Database As New DatabaseServices.Database()
    Public ReadOnly Property Editor As New EditorInput.Editor()

    Public Function LockDocument() As DocumentLock
        Return New DocumentLock()
    End Function
End Class

Public Class DocumentLock
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Class DocumentCollection

    Public Event DocumentCreated As DocumentCollectionEventHandler

    Public Property MdiActiveDocument As Document

    ''' <summary>
    ''' Opens a new drawing, makes it the active one and raises DocumentCreated.
    ''' </summary>
    Public Function Add() As Document
        Dim doc As New Document()
        MdiActiveDocument = doc
        RaiseEvent DocumentCreated(Me, New DocumentCollectionEventArgs())
        Return doc
    End Function
End Class

Public Delegate Sub DocumentCollectionEventHandler(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)

Public Class DocumentCollectionEventArgs
    Inherits EventArgs
End Class
End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices.Core
Public Class Application

    ''' <summary>
    ''' The host's version, the one system variable that the plug-in reads.
    ''' </summary>
    Private Const cVersion As String = "24.1"

    ''' <summary>
    ''' Settable so that a test can start from a host with no drawings and no handlers.
    ''' </summary>
    Public Shared Property DocumentManager As New DocumentCollection()

    Public Shared Event Idle As EventHandler

    Public Shared Function GetSystemVariable(ByVal name As String) As Object
        Return cVersion
    End Function

    ''' <summary>
    ''' The host's part: raised when the host has nothing else to do.
    ''' </summary>
    Public Shared Sub RaiseIdle()
        RaiseEvent Idle(Nothing, EventArgs.Empty)
    End Sub
End Class
End Namespace

Namespace Autodesk.AutoCAD.EditorInput
Public Class Editor

    ''' <summary>
    ''' The command line is standard output.
    ''' </summary>
    Public Sub WriteMessage(ByVal message As String)
        Console.Write(message)
    End Sub
End Class
End Namespace

Namespace Autodesk.AutoCAD.Geometry
Public Structure Point2d

    Public ReadOnly Property X As Double
    Public ReadOnly Property Y As Double

    Public Sub New(ByVal x As Double, ByVal y As Double)
        Me.X = x
        Me.Y = y
    End Sub
End Structure
End Namespace

Namespace Autodesk.AutoCAD.Runtime
Public Interface IExtensionApplication
    Sub Initialize()
    Sub Terminate()
End Interface

''' <summary>
''' Names the class that the host creates and initializes when it loads the assembly.
''' </summary>
<AttributeUsage(AttributeTargets.Assembly)>
Public Class ExtensionApplicationAttribute
    Inherits Attribute

    Public ReadOnly Property Type As Type

    Public Sub New(ByVal type As Type)
        Me.Type = type
    End Sub
End Class

Public Enum CommandFlags
    Modal
End Enum

<AttributeUsage(AttributeTargets.Method)>
Public Class CommandMethodAttribute
    Inherits Attribute

    Public ReadOnly Property GlobalName As String

    Public Sub New(ByVal groupName As String, ByVal globalName As String, ByVal flags As CommandFlags)
        Me.GlobalName = globalName
    End Sub
End Class

<AttributeUsage(AttributeTargets.Method)>
Public Class LispFunctionAttribute
    Inherits Attribute

    Public ReadOnly Property GlobalName As String

    Public Sub New(ByVal globalName As String)
        Me.GlobalName = globalName
    End Sub
End Class

Public Enum LispDataType
    Nil
    T_atom
    Text
    Int16
End Enum
End Namespace
