// Stand-in for QlmControls.v10.QlmWizardControl: the licence wizard as one page; activating asks the refusing licence server stand-in.
using System;
using System.ComponentModel;
using System.Drawing;
using QlmLicenseLib;

namespace QlmControls.v10
{
    /// <summary>
    /// Holds every wizard setting as a plain auto-property that only stores its value. The page
    /// reads only a few of them, through the header and caption overrides: the product title,
    /// falling back to QlmProductName when the title is null or empty, and the two
    /// online-activation captions. BeginInit does nothing, and EndInit and LoadData both just call
    /// ShowFields.
    /// </summary>
    public class QlmWizardControl : QlmBaseControl, ISupportInitialize
    {
        public enum EConnectionStatus { Default }
        public enum EPrivacyConsentStatus { Default, Unknown }
        public enum EShowButton { Default }

        public string[] CommandLineArgs { get; set; }
        public EConnectionStatus ConnectionStatus { get; set; }
        public EPrivacyConsentStatus PrivacyConsent { get; set; }
        public Image QlmActivateOfflinePageTitleImage { get; set; }
        public Image QlmActivateOnlinePageTitleImage { get; set; }
        public Image QlmActivationMethodActivateOfflineImage { get; set; }
        public Image QlmActivationMethodActivateOnlineImage { get; set; }
        public bool QlmActivationMethodPage { get; set; }
        public Image QlmActivationMethodTitleImage { get; set; }
        public string QlmApplicationVersion { get; set; }
        public EShowButton QlmBuyNowButtonVisibility { get; set; }
        public string QlmBuyNowInAppCloseCaption { get; set; }
        public string QlmBuyNowUrl { get; set; }
        public DateTime QlmCreationDateUtc { get; set; }
        public string QlmCustomerSiteUrl { get; set; }
        public string QlmDeactivateCaption { get; set; }
        public Image QlmDeactivatePageTitleImage { get; set; }
        public bool QlmDesignMode { get; set; }
        public bool QlmEmailTrialKeyAfterUserRegistration { get; set; }
        public bool QlmEnableActivationByAuthorizationCode { get; set; }
        public bool QlmEnableClientLanguageDetection { get; set; }
        public string QlmEULA { get; set; }
        public string QlmEULACaption { get; set; }
        public Image QlmEULAPageTitleImage { get; set; }
        public string QlmEULAUrl { get; set; }
        public bool QlmExpiryDateRoundHoursUp { get; set; }
        public string QlmFeaturesDefinition { get; set; }
        public string QlmFloatingDbPassword { get; set; }
        public string QlmFloatingLicenseDbPath { get; set; }
        public Image QlmFloatingLicensePageTitleImage { get; set; }
        public Font QlmFontRadioButtons { get; set; }
        public Color QlmHoverBackColorButtons { get; set; }
        public Color QlmHoverColor { get; set; }
        public Color QlmHoverColorButtons { get; set; }
        public string QlmHowToGetComputerKeyCaption { get; set; }
        public string QlmHowToGetComputerKeyUrl { get; set; }
        public string QlmLicenseServerUrl { get; set; }
        public string QlmLicenseSiteUrl { get; set; }
        public ELicenseBinding QlmLicenseType { get; set; }
        public int QlmMaxDaysOffline { get; set; }
        public string QlmMessageRemainingDays { get; set; }
        public string QlmOfflineActivationPageCaption { get; set; }
        public EOfflinePeriodExceededAction QlmOfflinePeriodExceededAction { get; set; }
        public string QlmOnlineActivationCaption { get; set; }
        public string QlmOnlineActivationPageCaption { get; set; }
        public string QlmOnlineActivationTextFieldCaption { get; set; }
        public string QlmPrivacyPolicy { get; set; }
        public Image QlmPrivacyPolicyPageTitleImage { get; set; }
        public Image QlmProductImage { get; set; }
        public string QlmProductTitle { get; set; }
        public string QlmRedirectorUrl { get; set; }
        public string QlmRegisterUserPageCaption { get; set; }
        public Image QlmResultErrorImage24 { get; set; }
        public Image QlmResultErrorImage48 { get; set; }
        public Image QlmResultSuccessImage24 { get; set; }
        public Image QlmResultSuccessImage48 { get; set; }
        public Image QlmResultWarningImage24 { get; set; }
        public Image QlmResultWarningImage48 { get; set; }
        public bool QlmShowBuyNowButton { get; set; }
        public bool QlmShowCheckForUpdates { get; set; }
        public bool QlmShowDeactivate { get; set; }
        public bool QlmShowPrivacyPolicyPage { get; set; }
        public bool QlmShowTryButton { get; set; }
        public bool QlmShowWizardVersion { get; set; }
        public DateTime QlmSimulatedDate { get; set; }
        public bool QlmSimulateNoConnectivity { get; set; }
        public string QlmTrialKeyArgs { get; set; }
        public string QlmTrialKeyEmailTemplate { get; set; }
        public string QlmTrialKeyFeatures { get; set; }
        public string QlmTrialKeyUserData { get; set; }
        public string QlmTrialKeyUserGroup { get; set; }
        public EShowButton QlmTryButtonVisibility { get; set; }
        public string QlmUniqueSystemIdentifierExceptions { get; set; }
        public string QlmUserData { get; set; }
        public string QlmUserRegistrationCaption { get; set; }
        public bool QlmUserRegistrationCompanyRequired { get; set; }
        public bool QlmUserRegistrationCountryRequired { get; set; }
        public bool QlmUserRegistrationEmailRequired { get; set; }
        public bool QlmUserRegistrationFullNameRequired { get; set; }
        public Image QlmUserRegistrationPageTitle { get; set; }
        public Image QlmUserRegistrationPageTitleImage { get; set; }
        public bool QlmValidateLicenseOnServer { get; set; }
        public Image QlmWelcomePageActivateImage { get; set; }
        public Image QlmWelcomePageDeactivateImage { get; set; }
        public Image QlmWelcomePageTitleImage { get; set; }
        public Image QlmWizardLogo { get; set; }
        public decimal ScaleFactor { get; set; }
        public bool Verbose { get; set; }

        protected override string HeaderText { get { return string.IsNullOrEmpty(QlmProductTitle) ? QlmProductName : QlmProductTitle; } }
        protected override string PageCaption { get { return QlmOnlineActivationPageCaption; } }
        protected override string KeyCaption { get { return string.IsNullOrEmpty(QlmOnlineActivationTextFieldCaption) ? base.KeyCaption : QlmOnlineActivationTextFieldCaption; } }

        /// <summary>Shows the settings made after the designer's.</summary>
        public void LoadData()
        {
            ShowFields();
        }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
            ShowFields();
        }
    }
}
