' Sets up the license wizard form and passes the privacy policy from resources to its wizard
' control.
Imports QlmLicenseLib
Imports QlmControls.v10

Namespace Wellalor.RevitAddin.Tables.Licensing
Public Partial Class LicenseWizard
    Sub New()
        InitializeComponent()
        Me.QlmWizardControl.QlmPrivacyPolicy = My.Resources.PrivacyPolicy
    End Sub
End Class
End Namespace
