Namespace Toolbox
Public Class Commons3

    ''' <summary>
    ''' Takes the product's key before the tool box is used; nothing here checks it.
    ''' </summary>
    Public Shared Sub Activate(ByVal cLicense As String)
    End Sub
End Class
End Namespace
