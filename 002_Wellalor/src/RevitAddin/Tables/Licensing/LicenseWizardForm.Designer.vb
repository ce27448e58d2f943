Namespace Wellalor.RevitAddin.Tables.Licensing
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LicenseWizard
	Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents QlmWizardControl As QlmControls.v10.QlmWizardControl
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LicenseWizard))
        Me.QlmWizardControl = New QlmControls.v10.QlmWizardControl()
        CType(Me.QlmWizardControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'QlmWizardControl
        '
        Me.QlmWizardControl.BackColor = System.Drawing.Color.WhiteSmoke
        Me.QlmWizardControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.QlmWizardControl.Location = New System.Drawing.Point(0, 0)
        Me.QlmWizardControl.Name = "QlmWizardControl"
        Me.QlmWizardControl.PrivacyConsent = QlmControls.v10.QlmWizardControl.EPrivacyConsentStatus.Unknown
        Me.QlmWizardControl.QlmActivationKey = ""
        Me.QlmWizardControl.QlmActivationMethodPage = True
        Me.QlmWizardControl.QlmActivationMethodTitleImage = CType(resources.GetObject("QlmWizardControl.QlmActivationMethodTitleImage"), System.Drawing.Image)
        Me.QlmWizardControl.QlmApplicationVersion = "1.0"
        Me.QlmWizardControl.QlmBuyNowUrl = "https://www.vendor.example/"
        Me.QlmWizardControl.QlmCommunicationEncryptionKey = "<communication-encryption-key>"
        Me.QlmWizardControl.QlmComputerID = "<computer-id>"
        Me.QlmWizardControl.QlmComputerKey = ""
        Me.QlmWizardControl.QlmCustomerSiteUrl = "license.vendor.example"
        Me.QlmWizardControl.QlmDeactivateCaption = "Deactivate"
        Me.QlmWizardControl.QlmDesignMode = False
        Me.QlmWizardControl.QlmEnableActivationByAuthorizationCode = False
        Me.QlmWizardControl.QlmEULA = ""
        Me.QlmWizardControl.QlmEULACaption = ""
        Me.QlmWizardControl.QlmEULAUrl = ""
        Me.QlmWizardControl.QlmFeaturesDefinition = ""
        Me.QlmWizardControl.QlmFloatingDbPassword = "<floating-db-password>"
        Me.QlmWizardControl.QlmFloatingLicenseDbPath = ""
        Me.QlmWizardControl.QlmFontRadioButtons = Nothing
        Me.QlmWizardControl.QlmForeColorText = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(31, Byte), Integer), CType(CType(53, Byte), Integer))
        Me.QlmWizardControl.QlmFormBackColor2 = System.Drawing.Color.WhiteSmoke
        Me.QlmWizardControl.QlmGlowColor = System.Drawing.Color.AliceBlue
        Me.QlmWizardControl.QlmGUID = "<product-guid>"
        Me.QlmWizardControl.QlmHoverColorButtons = System.Drawing.Color.Orange
        Me.QlmWizardControl.QlmHowToGetComputerKeyCaption = "Help Article"
        Me.QlmWizardControl.QlmHowToGetComputerKeyUrl = "https://www.vendor.example"
        Me.QlmWizardControl.QlmLicenseServerUrl = "http://license.vendor.example/QlmLicenseWebApplication/LicenseKeyService.svc"
        Me.QlmWizardControl.QlmLicenseSiteUrl = "license.vendor.example"
        Me.QlmWizardControl.QlmLicenseType = QlmLicenseLib.ELicenseBinding.UserDefined
        Me.QlmWizardControl.QlmMessageRemainingDays = "Automatic renewal after {0} days"
        Me.QlmWizardControl.QlmOfflineActivationPageCaption = resources.GetString("QlmWizardControl.QlmOfflineActivationPageCaption")
        Me.QlmWizardControl.QlmOnlineActivationCaption = "Activating Power BI Add-In"
        Me.QlmWizardControl.QlmOnlineActivationPageCaption = "Connect to activation web service to activate your license."
        Me.QlmWizardControl.QlmOnlineActivationTextFieldCaption = "Add-In Key"
        Me.QlmWizardControl.QlmPrivacyPolicy = ""
        Me.QlmWizardControl.QlmProductID = 3
        Me.QlmWizardControl.QlmProductImage = CType(resources.GetObject("QlmWizardControl.QlmProductImage"), System.Drawing.Image)
        Me.QlmWizardControl.QlmProductName = "WellaLor Power BI Add-In"
        Me.QlmWizardControl.QlmProductTitle = "WellaLor Power BI Add-In"
        Me.QlmWizardControl.QlmPublicKey = "<public-key>"
        Me.QlmWizardControl.QlmRegisterUserPageCaption = "Registration to Web Service"
        Me.QlmWizardControl.QlmShowCheckForUpdates = False
        Me.QlmWizardControl.QlmShowDeactivate = True
        Me.QlmWizardControl.QlmShowPrivacyPolicyPage = True
        Me.QlmWizardControl.QlmShowTryButton = False
        Me.QlmWizardControl.QlmShowWizardVersion = False
        Me.QlmWizardControl.QlmSimulatedDate = New Date(CType(0, Long))
        Me.QlmWizardControl.QlmTrialKeyEmailTemplate = "Thank you"
        Me.QlmWizardControl.QlmTrialKeyFeatures = Nothing
        Me.QlmWizardControl.QlmValidateLicenseOnServer = True
        Me.QlmWizardControl.QlmWebServiceUrl = "http://license.vendor.example/QlmLicenseWebApplication/LicenseKeyService.svc"
        Me.QlmWizardControl.QlmWizardLogo = CType(resources.GetObject("QlmWizardControl.QlmWizardLogo"), System.Drawing.Image)
        Me.QlmWizardControl.ScaleFactor = New Decimal(New Integer() {1, 0, 0, 0})
        Me.QlmWizardControl.Size = New System.Drawing.Size(870, 562)
        Me.QlmWizardControl.TabIndex = 0
        Me.QlmWizardControl.Tag = ""
        Me.QlmWizardControl.Verbose = False
        '
        'LicenseWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(870, 562)
        Me.Controls.Add(Me.QlmWizardControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "Licensing"
        Me.Text = "Licensing"
        CType(Me.QlmWizardControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
