Namespace Wellalor.RevitAddin.Tables.Licensing
''' <summary> Checks the licence of the Tables add-in and asks for its latest version, both at the licence server. </summary>
Public Class LicenseValidator
    ' Product number of the Tables add-in, as in the licence forms.
    Private Const ProductID As Integer = 3
    ' MainCommand warns about the trial's end while fewer days than this remain.
    Private Const WarningPeriodDays As Integer = 5

    Private ReadOnly m_Server As New QlmLicenseLib.LicenseServer()
    Private m_Answer As QlmLicenseLib.LicenseAnswer

    ''' <summary> Sent with every validation: add-in version, Revit version name, Revit language. </summary>
    Public Property CustomData1 As String
    Public Property CustomData2 As String
    Public Property CustomData3 As String

    ''' <summary> The last validated licence is an evaluation (trial) licence. </summary>
    Public ReadOnly Property IsEvaluation As Boolean
        Get
            Return m_Answer IsNot Nothing AndAlso m_Answer.IsEvaluation
        End Get
    End Property

    ''' <summary> A valid evaluation licence is running. </summary>
    Public ReadOnly Property IsEvaluating As Boolean
        Get
            Return IsEvaluation AndAlso m_Answer.IsValid
        End Get
    End Property

    ''' <summary> Whole days left until the last validated licence expires; 0 when none is known. </summary>
    Public ReadOnly Property RemainingDays As Integer
        Get
            If m_Answer Is Nothing Then Return 0
            Return Math.Max(0, (m_Answer.ExpiryDate.Date - Date.Today).Days)
        End Get
    End Property

    ''' <summary>
    ''' Validates the licence of this computer at the server. Returns whether it is valid; reason gets
    ''' the server's explanation, daysOutOfWarningPeriod whether a valid licence is outside the trial's
    ''' warning period.
    ''' </summary>
    Public Function ValidateLicenseAtStartup(computerID As String, ByRef daysOutOfWarningPeriod As Boolean, ByRef reason As String) As Boolean
        m_Answer = m_Server.Validate(ProductID, computerID, CustomData1, CustomData2, CustomData3)
        reason = m_Answer.Reason
        daysOutOfWarningPeriod = m_Answer.IsValid AndAlso Not (IsEvaluation AndAlso RemainingDays < WarningPeriodDays)
        Return m_Answer.IsValid
    End Function

    ''' <summary> The latest release the server lists for the add-in, or Nothing when it lists none. </summary>
    Public Function GetLatestVersion() As ProductLatestVersion
        Dim release As QlmLicenseLib.ProductRelease = m_Server.GetLatestRelease(ProductID)
        If release Is Nothing Then Return Nothing
        Return New ProductLatestVersion With {.Version = release.Version, .DownloadUrl = release.DownloadUrl, .ReleaseNote = release.ReleaseNote}
    End Function
End Class
End Namespace
