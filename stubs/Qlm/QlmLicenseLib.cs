// Stand-in for QlmLicenseLib and its licence server: contacts no address and refuses every request.
using System;

namespace QlmLicenseLib
{
    public enum ELicenseBinding { Default, Product, UserDefined }

    public enum ELicenseStatus { Undefined }

    public enum EOfflinePeriodExceededAction { DeactivateLicense }

    public enum EStoreKeysTo { CurrentUser, KeyStoreRegistry }

    [Flags]
    public enum EStoreKeysOptions { None = 0, StoreKeysEncrypted = 1, StoreKeysToEnterprise = 2, DecentralizeOfflineKey = 4 }

    /// <summary>The server's answer to a validation or activation.</summary>
    public sealed class LicenseAnswer
    {
        internal LicenseAnswer(string reason)
        {
            Reason = reason;
        }

        public bool IsValid { get; private set; }
        public bool IsEvaluation { get; private set; }
        public bool IsSubscription { get; private set; }
        public DateTime ExpiryDate { get; private set; }
        public string Reason { get; private set; }
    }

    /// <summary>A released version of a product, as the server lists it.</summary>
    public sealed class ProductRelease
    {
        public Version Version { get; set; }
        public string DownloadUrl { get; set; }
        public string ReleaseNote { get; set; }
    }

    /// <summary>
    /// The licence server. This stand-in holds no licence and no release: whatever product,
    /// computer, key, date or setting it is given, it refuses.
    /// </summary>
    public sealed class LicenseServer
    {
        public LicenseAnswer Validate(int productID, string computerID, params string[] userData)
        {
            return new LicenseAnswer(string.Format("The licence server refused: product {0} has no licence on computer '{1}'.", productID, computerID));
        }

        public LicenseAnswer Activate(int productID, string computerID, string activationKey)
        {
            return new LicenseAnswer(string.Format("The licence server refused activation key '{0}' for product {1} on computer '{2}'.", activationKey, productID, computerID));
        }

        /// <summary>Returns null: the server lists no release.</summary>
        public ProductRelease GetLatestRelease(int productID)
        {
            return null;
        }
    }
}
