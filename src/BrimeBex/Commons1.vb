Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Namespace BrimeBex
Public Class Commons1

    ''' <summary>
    ''' Takes the product's key before these helpers are used; nothing here checks it.
    ''' </summary>
    Public Shared Sub Activate(ByVal cLicense As String)
    End Sub

    ''' <summary>
    ''' The active drawing, or Nothing when none is open.
    ''' </summary>
    Public Shared Function ThisDocument() As Document
        Return Application.DocumentManager.MdiActiveDocument
    End Function

    Public Shared Function ThisDatabase() As Database
        Return ThisDocument().Database
    End Function

    Public Shared Function ThisEditor() As Editor
        Return ThisDocument().Editor
    End Function

    Public Shared Function NewTrans(ByVal db As Database) As Transaction
        Return db.TransactionManager.StartTransaction()
    End Function
End Class
End Namespace
