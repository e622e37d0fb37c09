' Stand-in for the FENROTOR_World licence client and its licence server, which can't be had here.
' It refuses every check, trial and activation key, whatever the key, options, date or count, and
' shows nothing.
Namespace FENROTOR_World

Public Class LicenseOptions
    Public Property AppPath As String
    Public Property iCode As String
    Public Property ProductName As String
    Public Property ProductVersion As Version
    Public Property AcadAppCOM As Object
    Public Property SpecialKey As String
    Public Property TrialLimit As Integer
    Public Property TrialMode As License.TrialMode
    Public Property NoServer_MaxAttempt As Integer
    Public Property NoServer_MinAttemptInternal As Integer
    Public Property NoServer_FrozenAfterAttempts As Integer
End Class

Public Class License

    Public Enum TrialMode
        LimitedQuantity
    End Enum

    Private Const cRefused As String = "Refused: there is no licence server"

    Private Shared mChecks As Integer

    ''' <summary>
    ''' How many times CheckLicenseOrTrial was asked, so a test can see that a job reached it.
    ''' </summary>
    Public Shared ReadOnly Property Checks As Integer
        Get
            Return mChecks
        End Get
    End Property

    Public Shared Function NewLicense(ByVal options As LicenseOptions, ByVal key As String) As License
        Return New License()
    End Function

    Public Function CheckLicenseOrTrial(ByVal bAuto As Boolean, ByVal iUses As Integer, ByVal bShow As Boolean) As String
        mChecks += 1
        Return cRefused
    End Function

    Public Function Licensed(ByVal bCheck As Boolean, ByVal bShow As Boolean, ByVal bQuiet As Boolean) As String
        Return cRefused
    End Function

    Public Function EnterActivationKey(ByVal key As String, ByVal code As Long) As String
        Return cRefused
    End Function
End Class
End Namespace
