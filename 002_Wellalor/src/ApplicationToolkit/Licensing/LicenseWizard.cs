/*
 * Builds the licensing wizard form for one product. The designer code first fills the embedded
 * wizard control with fixed defaults. The constructor then overwrites the server, key-storage,
 * offline and product settings with values from the LicensingManager passed in. LoadData on the
 * control is called last, once every setting is in place.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using QlmControls.v10;
using QlmLicenseLib;
using Wellalor.ApplicationToolkit;

namespace Wellalor.ApplicationToolkit.Licensing
{
    public partial class LicenseWizard
    {
        /// <summary>
        /// lm must be non-null, with non-null Validator and ProductInfo. ProductInfo.Version must
        /// also be non-null, because ToString is called on it below.
        /// </summary>
        public LicenseWizard(LicensingManager lm)
        {
            // This call is required by the Windows Form Designer.
            InitializeComponent();
            // Alias for the designer-created control; every assignment below replaces what
            // InitializeComponent set.
            var with_1 = QlmWizardControl;
            with_1.QlmPrivacyPolicy = lm.ProductInfo.PrivacyPolicy;
            with_1.QlmBuyNowUrl = lm.ProductInfo.BuyNowUrl;
            with_1.QlmShowBuyNowButton = lm.ProductInfo.ShowBuyNowButton;
            with_1.QlmWebServiceUrl = ApplicationToolkit.Utils.Constants.DefaultWebServiceUrl;
            with_1.QlmCommunicationEncryptionKey = "<communication-encryption-key>";
            with_1.QlmRedirectorUrl = ApplicationToolkit.Utils.Constants.RedirectorUrl;
            with_1.QlmStoreKeysLocation = EStoreKeysTo.CurrentUser;
            with_1.QlmStoreKeysOptions = EStoreKeysOptions.DecentralizeOfflineKey;
            with_1.QlmFavorMachineLevelLicenseKey = false;
            with_1.QlmValidateLicenseOnServer = true;
            with_1.QlmEvaluationPerUser = true;
            with_1.QlmEnableMultiByte = true;
            with_1.QlmExpiryDateRoundHoursUp = true;
            with_1.QlmEnableSoapExtension = true;
            with_1.QlmEnableClientLanguageDetection = true;
            with_1.QlmOfflinePeriodExceededAction = QlmLicenseLib.EOfflinePeriodExceededAction.DeactivateLicense;
            // A fifteen-day offline allowance, paired with the DeactivateLicense action set on the
            // line above.
            with_1.QlmMaxDaysOffline = 15;
            with_1.QlmRedirectorUrl = ApplicationToolkit.Utils.Constants.RedirectorUrl;
            // There are three cases. An evaluation gets the LicenseWizard_R002 text. A
            // non-evaluation subscription gets LicenseWizard_R003 formatted with the expiry date
            // as a short date string. Any other license keeps the designer's "{0} of {1} days
            // remain" template.
            if (!lm.Validator.IsEvaluation)
            {
                if (lm.Validator.IsSubscription)
                    with_1.QlmMessageRemainingDays = string.Format(My.Resources.Resources.LicenseWizard_R003, lm.Validator.ExpiryDate.ToShortDateString());
            }
            else
            {
                with_1.QlmMessageRemainingDays = My.Resources.Resources.LicenseWizard_R002;
            }

            // The computer ID and version numbers come from the manager, not from the designer's
            // fixed values.
            with_1.QlmComputerID = lm.ComputerID;
            with_1.QlmApplicationVersion = lm.ProductInfo.Version.ToString();
            with_1.QlmMajorVersion = lm.ProductInfo.MajorVersion;
            with_1.QlmMinorVersion = lm.ProductInfo.MinorVersion;
            with_1.QlmLicenseType = ELicenseBinding.Product;
            with_1.QlmGUID = lm.ProductInfo.GUID;
            with_1.QlmProductID = lm.ProductInfo.ID;
            with_1.QlmProductImage = lm.ProductInfo.Image;
            with_1.QlmProductName = lm.ProductInfo.Name;
            with_1.QlmProductTitle = lm.ProductInfo.Title;
            with_1.QlmPublicKey = lm.ProductInfo.PublicKey;
            with_1.QlmWelcomePageTitleImage = lm.ProductInfo.Image;
            // A null logo leaves the designer's built-in logo in place.
            if(lm.ProductInfo.WizardLogo !=null)
            {
                with_1.QlmWizardLogo = lm.ProductInfo.WizardLogo;
            }
            // Runs after all the assignments above, so the control loads with the final settings
            // rather than the designer defaults.
            with_1.LoadData();
        }
    }
}
