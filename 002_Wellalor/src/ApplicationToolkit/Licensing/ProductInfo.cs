/*
 * Holds the descriptive and key data for one licensed product as plain read/write properties. The
 * setters do no validation, so any value, including null, is stored as given. The constructor
 * seeds the name, title, version, privacy text and CustomData1 from the running application's info
 * and resources. Every other member keeps its type default until a caller assigns it.
 */
using System.Drawing;

namespace Wellalor.ApplicationToolkit.Licensing
{
    public class ProductInfo
    {
        /// <summary>
        /// Backing fields; each is read and written only by its matching property.
        /// </summary>
        private int _ID;
        private string _GUID;
        private string _Name;
        private string _Title;
        private string _Description;
        private int _MajorVersion;
        private int _MinorVersion;
        private string _EncryptionKey;
        private string _PersistenceKey;
        private string _PublicKey;
        private string _RsaPublicKey;
        private string _BuyNowUrl;
        private bool _ShowBuyNowButton;
        private System.Drawing.Image _Image;
        private System.Drawing.Image _WizardLogo;
        private string _PrivacyPolicy;
        private System.Version _Version;
        private string _DownloadUrl;
        private string _ReleaseNote;
        private string _DefaultTrialKey;
        private string _LicenseKey;
        private string _CustomData1;
        private string _CustomData2;
        private string _CustomData3;

        public ProductInfo()
        {
            Name = My.MyProject.Application.Info.ProductName;
            Title = My.MyProject.Application.Info.Title;
            MajorVersion = 1;
            MinorVersion = 0;
            // EncryptionKey starts as an empty string rather than null. PersistenceKey, PublicKey,
            // RsaPublicKey and the other strings not assigned here stay null.
            EncryptionKey = string.Empty;
            ShowBuyNowButton = false;
            PrivacyPolicy = My.Resources.Resources.PrivacyPolicy;
            Version = My.MyProject.Application.Info.Version;
            CustomData1 = My.MyProject.Application.Info.Version.ToString();
        }

        /// <summary>
        /// No range check is made, so 0, negative or duplicate IDs are stored as given; the value
        /// starts at 0.
        /// </summary>
        public int ID
        {
            get
            {
                return _ID;
            }

            set
            {
                _ID = value;
            }
        }

        /// <summary>
        /// Starts null and is stored as any string, with no format check.
        /// </summary>
        public string GUID
        {
            get
            {
                return _GUID;
            }

            set
            {
                _GUID = value;
            }
        }

        public string Name
        {
            get
            {
                return _Name;
            }

            set
            {
                _Name = value;
            }
        }

        public string Title
        {
            get
            {
                return _Title;
            }

            set
            {
                _Title = value;
            }
        }

        public string Description
        {
            get
            {
                return _Description;
            }

            set
            {
                _Description = value;
            }
        }

        /// <summary>
        /// Independent of Version; setting either one leaves the other unchanged.
        /// </summary>
        public int MajorVersion
        {
            get
            {
                return _MajorVersion;
            }

            set
            {
                _MajorVersion = value;
            }
        }

        public int MinorVersion
        {
            get
            {
                return _MinorVersion;
            }

            set
            {
                _MinorVersion = value;
            }
        }

        public string EncryptionKey
        {
            get
            {
                return _EncryptionKey;
            }

            set
            {
                _EncryptionKey = value;
            }
        }

        public string PersistenceKey
        {
            get
            {
                return _PersistenceKey;
            }

            set
            {
                _PersistenceKey = value;
            }
        }

        /// <summary>
        /// Starts null; PublicKey and RsaPublicKey are separate values, and setting one does not
        /// touch the other.
        /// </summary>
        public string PublicKey
        {
            get
            {
                return _PublicKey;
            }

            set
            {
                _PublicKey = value;
            }
        }

        public string RsaPublicKey
        {
            get
            {
                return _RsaPublicKey;
            }

            set
            {
                _RsaPublicKey = value;
            }
        }

        public string BuyNowUrl
        {
            get
            {
                return _BuyNowUrl;
            }

            set
            {
                _BuyNowUrl = value;
            }
        }

        /// <summary>
        /// The constructor sets this to false, which is also the bool default.
        /// </summary>
        public bool ShowBuyNowButton
        {
            get
            {
                return _ShowBuyNowButton;
            }

            set
            {
                _ShowBuyNowButton = value;
            }
        }

        /// <summary>
        /// Image and WizardLogo hold whatever image reference is assigned. This class has no
        /// Dispose, so the caller that created an image decides when it is released.
        /// </summary>
        public System.Drawing.Image Image
        {
            get
            {
                return _Image;
            }

            set
            {
                _Image = value;
            }
        }

        /// <summary>
        /// Starts null and stays null unless a caller assigns a logo.
        /// </summary>
        public System.Drawing.Image WizardLogo
        {
            get
            {
                return _WizardLogo;
            }

            set
            {
                _WizardLogo = value;
            }
        }

        /// <summary>
        /// Starts as the PrivacyPolicy text from the project resources.
        /// </summary>
        public string PrivacyPolicy
        {
            get
            {
                return _PrivacyPolicy;
            }

            set
            {
                _PrivacyPolicy = value;
            }
        }

        /// <summary>
        /// Starts as the application's version; null can be assigned.
        /// </summary>
        public System.Version Version
        {
            get
            {
                return _Version;
            }

            set
            {
                _Version = value;
            }
        }

        public string DownloadUrl
        {
            get
            {
                return _DownloadUrl;
            }

            set
            {
                _DownloadUrl = value;
            }
        }

        public string ReleaseNote
        {
            get
            {
                return _ReleaseNote;
            }

            set
            {
                _ReleaseNote = value;
            }
        }

        /// <summary>
        /// DefaultTrialKey and LicenseKey both start null and are not linked; setting one leaves
        /// the other as it was.
        /// </summary>
        public string DefaultTrialKey
        {
            get
            {
                return _DefaultTrialKey;
            }

            set
            {
                _DefaultTrialKey = value;
            }
        }

        public string LicenseKey
        {
            get
            {
                return _LicenseKey;
            }

            set
            {
                _LicenseKey = value;
            }
        }

        /// <summary>
        /// CustomData1 to CustomData3 are free-form strings; only CustomData1 receives a
        /// constructor value.
        /// </summary>
        public string CustomData1
        {
            get
            {
                return _CustomData1;
            }

            set
            {
                _CustomData1 = value;
            }
        }

        /// <summary>
        /// Starts null after construction.
        /// </summary>
        public string CustomData2
        {
            get
            {
                return _CustomData2;
            }

            set
            {
                _CustomData2 = value;
            }
        }

        /// <summary>
        /// Starts null after construction; like the others, it takes any string, including null.
        /// </summary>
        public string CustomData3
        {
            get
            {
                return _CustomData3;
            }

            set
            {
                _CustomData3 = value;
            }
        }
    }
}
