using System;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
namespace Wellalor.ApplicationToolkit.Licensing
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class LicenseWizard : DevExpress.XtraEditors.XtraForm
    {
        private IContainer components;

        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(LicenseWizard));
            QlmWizardControl = new QlmControls.v10.QlmWizardControl();
            ((ISupportInitialize)QlmWizardControl).BeginInit();
            SuspendLayout();
            // 
            // QlmWizardControl
            // 
            QlmWizardControl.BackColor = Color.WhiteSmoke;
            QlmWizardControl.CommandLineArgs = null;
            QlmWizardControl.ConnectionStatus = QlmControls.v10.QlmWizardControl.EConnectionStatus.Default;
            QlmWizardControl.Dock = System.Windows.Forms.DockStyle.Fill;
            QlmWizardControl.Location = new System.Drawing.Point(0, 0);
            QlmWizardControl.Name = "QlmWizardControl";
            QlmWizardControl.PrivacyConsent = QlmControls.v10.QlmWizardControl.EPrivacyConsentStatus.Default;
            QlmWizardControl.QlmActivateOfflinePageTitleImage = (Image)resources.GetObject("QlmWizardControl.QlmActivateOfflinePageTitleImage");
            QlmWizardControl.QlmActivateOnlinePageTitleImage = (Image)resources.GetObject("QlmWizardControl.QlmActivateOnlinePageTitleImage");
            QlmWizardControl.QlmActivationKey = "";
            QlmWizardControl.QlmActivationMethodActivateOfflineImage = (Image)resources.GetObject("QlmWizardControl.QlmActivationMethodActivateOfflineImage");
            QlmWizardControl.QlmActivationMethodActivateOnlineImage = (Image)resources.GetObject("QlmWizardControl.QlmActivationMethodActivateOnlineImage");
            QlmWizardControl.QlmActivationMethodPage = true;
            QlmWizardControl.QlmActivationMethodTitleImage = (Image)resources.GetObject("QlmWizardControl.QlmActivationMethodTitleImage");
            QlmWizardControl.QlmApplicationVersion = "";
            QlmWizardControl.QlmBuyNowButtonVisibility = QlmControls.v10.QlmWizardControl.EShowButton.Default;
            QlmWizardControl.QlmBuyNowInAppCloseCaption = " Next >";
            QlmWizardControl.QlmBuyNowUrl = "";
            QlmWizardControl.QlmCommunicationEncryptionKey = "<communication-encryption-key>";
            QlmWizardControl.QlmComputerID = "DEV-PC";
            QlmWizardControl.QlmComputerKey = "";
            QlmWizardControl.QlmCreationDateUtc = new System.DateTime(0L);
            QlmWizardControl.QlmCustomerSiteUrl = "https://licensing.example/customersite/";
            QlmWizardControl.QlmDeactivateCaption = "Deactivate license key";
            QlmWizardControl.QlmDeactivatePageTitleImage = (Image)resources.GetObject("QlmWizardControl.QlmDeactivatePageTitleImage");
            QlmWizardControl.QlmDesignMode = false;
            QlmWizardControl.QlmEmailTrialKeyAfterUserRegistration = true;
            QlmWizardControl.QlmEnableActivationByAuthorizationCode = false;
            QlmWizardControl.QlmEULA = "";
            QlmWizardControl.QlmEULACaption = "";
            QlmWizardControl.QlmEULAPageTitleImage = (Image)resources.GetObject("QlmWizardControl.QlmEULAPageTitleImage");
            QlmWizardControl.QlmEULAUrl = "";
            QlmWizardControl.QlmFeaturesDefinition = "";
            QlmWizardControl.QlmFloatingLicenseDbPath = "";
            QlmWizardControl.QlmFloatingLicensePageTitleImage = (Image)resources.GetObject("QlmWizardControl.QlmFloatingLicensePageTitleImage");
            QlmWizardControl.QlmFontRadioButtons = null;
            QlmWizardControl.QlmForeColorText = Color.FromArgb(32, 31, 53);
            QlmWizardControl.QlmFormBackColor2 = Color.WhiteSmoke;
            QlmWizardControl.QlmGlowColor = Color.AliceBlue;
            QlmWizardControl.QlmGUID = "<product-guid>";
            QlmWizardControl.QlmHoverBackColorButtons = Color.FromArgb(0, 150, 255);
            QlmWizardControl.QlmHoverColor = Color.FromArgb(0, 150, 255);
            QlmWizardControl.QlmHoverColorButtons = Color.FromArgb(0, 150, 255);
            QlmWizardControl.QlmHowToGetComputerKeyCaption = "Get your Computer Key from our website";
            QlmWizardControl.QlmHowToGetComputerKeyUrl = "https://licensing.example/customersite/qlmwebactivation.aspx";
            QlmWizardControl.QlmLicenseServerUrl = "https://licensing.example/licenseserver/qlmservice.asmx";
            QlmWizardControl.QlmLicenseSiteUrl = "https://licensing.example/customersite/";
            QlmWizardControl.QlmLicenseType = QlmLicenseLib.ELicenseBinding.Default;
            QlmWizardControl.QlmMessageRemainingDays = "{0} of {1} days remain for your subscription";
            QlmWizardControl.QlmOfflineActivationPageCaption = (string)resources.GetString("QlmWizardControl.QlmOfflineActivationPageCaption");
            QlmWizardControl.QlmOnlineActivationCaption = "Activate license key";
            QlmWizardControl.QlmOnlineActivationPageCaption = "Enter your Activation Key below and click Activate. The License Wizard will then connect to the License Server to activate your license.";
            QlmWizardControl.QlmOnlineActivationTextFieldCaption = "Activation Key";
            QlmWizardControl.QlmPrivacyPolicy = "";
            QlmWizardControl.QlmPrivacyPolicyPageTitleImage = (Image)resources.GetObject("QlmWizardControl.QlmPrivacyPolicyPageTitleImage");
            QlmWizardControl.QlmProductID = 3;
            QlmWizardControl.QlmProductImage = (Image)resources.GetObject("QlmWizardControl.QlmProductImage");
            QlmWizardControl.QlmProductName = "Tables";
            QlmWizardControl.QlmProductTitle = "Tables";
            QlmWizardControl.QlmPublicKey = "<public-key>";
            QlmWizardControl.QlmRegisterUserPageCaption = "Enter your contact information below to register your license.\r\n";
            QlmWizardControl.QlmResultErrorImage24 = (Image)resources.GetObject("QlmWizardControl.QlmResultErrorImage24");
            QlmWizardControl.QlmResultErrorImage48 = (Image)resources.GetObject("QlmWizardControl.QlmResultErrorImage48");
            QlmWizardControl.QlmResultSuccessImage24 = (Image)resources.GetObject("QlmWizardControl.QlmResultSuccessImage24");
            QlmWizardControl.QlmResultSuccessImage48 = (Image)resources.GetObject("QlmWizardControl.QlmResultSuccessImage48");
            QlmWizardControl.QlmResultWarningImage24 = (Image)resources.GetObject("QlmWizardControl.QlmResultWarningImage24");
            QlmWizardControl.QlmResultWarningImage48 = (Image)resources.GetObject("QlmWizardControl.QlmResultWarningImage48");
            QlmWizardControl.QlmShowBuyNowButton = false;
            QlmWizardControl.QlmShowCheckForUpdates = false;
            QlmWizardControl.QlmShowDeactivate = true;
            QlmWizardControl.QlmShowPrivacyPolicyPage = true;
            QlmWizardControl.QlmShowTryButton = false;
            QlmWizardControl.QlmShowWizardVersion = false;
            QlmWizardControl.QlmSimulatedDate = new System.DateTime(0L);
            QlmWizardControl.QlmSimulateNoConnectivity = false;
            QlmWizardControl.QlmStoreKeysLocation = QlmLicenseLib.EStoreKeysTo.CurrentUser;
            QlmWizardControl.QlmTrialKeyArgs = null;
            QlmWizardControl.QlmTrialKeyEmailTemplate = "1. New Order";
            QlmWizardControl.QlmTrialKeyFeatures = null;
            QlmWizardControl.QlmTrialKeyUserData = null;
            QlmWizardControl.QlmTrialKeyUserGroup = null;
            QlmWizardControl.QlmTryButtonVisibility = QlmControls.v10.QlmWizardControl.EShowButton.Default;
            QlmWizardControl.QlmUniqueSystemIdentifierExceptions = null;
            QlmWizardControl.QlmUserData = "";
            QlmWizardControl.QlmUserRegistrationCaption = "Enter your contact information below to register your license.\r\n";
            QlmWizardControl.QlmUserRegistrationCompanyRequired = true;
            QlmWizardControl.QlmUserRegistrationCountryRequired = true;
            QlmWizardControl.QlmUserRegistrationEmailRequired = true;
            QlmWizardControl.QlmUserRegistrationFullNameRequired = true;
            QlmWizardControl.QlmUserRegistrationPageTitle = (Image)resources.GetObject("QlmWizardControl.QlmUserRegistrationPageTitle");
            QlmWizardControl.QlmUserRegistrationPageTitleImage = (Image)resources.GetObject("QlmWizardControl.QlmUserRegistrationPageTitleImage");
            QlmWizardControl.QlmValidateLicenseOnServer = true;
            QlmWizardControl.QlmWebServiceUrl = "https://licensing.example/licenseserver/qlmservice.asmx";
            QlmWizardControl.QlmWelcomePageActivateImage = (Image)resources.GetObject("QlmWizardControl.QlmWelcomePageActivateImage");
            QlmWizardControl.QlmWelcomePageDeactivateImage = (Image)resources.GetObject("QlmWizardControl.QlmWelcomePageDeactivateImage");
            QlmWizardControl.QlmWelcomePageTitleImage = (Image)resources.GetObject("QlmWizardControl.QlmWelcomePageTitleImage");
            QlmWizardControl.QlmWizardLogo = My.Resources.Resources.Signet_Wellalor_white_49;
            QlmWizardControl.ScaleFactor = new decimal(new int[] { 1, 0, 0, 0 });
            QlmWizardControl.Size = new System.Drawing.Size(870, 562);
            QlmWizardControl.TabIndex = 0;
            QlmWizardControl.Tag = "";
            QlmWizardControl.Verbose = false;
            AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(870, 562);
            Controls.Add(QlmWizardControl);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            Name = "LicenseWizard";
            Text = "LicenseWizard";
            ((ISupportInitialize)QlmWizardControl).EndInit();
            ResumeLayout(false);

        }

        internal virtual QlmControls.v10.QlmWizardControl QlmWizardControl
        {
            get
            {
                return _QlmWizardControl;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _QlmWizardControl = value;
            }
        }

        private QlmControls.v10.QlmWizardControl _QlmWizardControl;
    }
}
