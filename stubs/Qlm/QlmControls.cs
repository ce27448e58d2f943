// Stand-in for QlmControls (QlmBaseControl, QlmActivationControl): shows the activation fields; activating asks the refusing licence server stand-in.
using System.Drawing;
using System.Windows.Forms;
using QlmLicenseLib;

namespace QlmControls
{
    /// <summary>Product name, computer, activation key field, Activate and Close buttons, and the server's answer.</summary>
    public class QlmBaseControl : UserControl
    {
        public enum LicenseType { Single }

        private readonly Label _header = new Label();
        private readonly Label _caption = new Label();
        private readonly Label _computer = new Label();
        private readonly Label _keyCaption = new Label();
        private readonly TextBox _key = new TextBox();
        private readonly Button _activate = new Button();
        private readonly Label _result = new Label();
        protected readonly Button CloseButton = new Button();

        public QlmBaseControl()
        {
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            var panel = new FlowLayoutPanel { Dock = DockStyle.Fill, FlowDirection = FlowDirection.TopDown, WrapContents = false, Padding = new Padding(12) };
            foreach (var label in new[] { _header, _caption, _computer, _keyCaption, _result })
            {
                label.AutoSize = true;
                label.MaximumSize = new Size(600, 0);
            }
            _header.Font = new Font(Font.FontFamily, 13f);
            _result.ForeColor = Color.Firebrick;
            _key.Width = 400;
            _activate.Text = "Activate";
            _activate.AutoSize = true;
            _activate.Click += (s, e) => Activate();
            CloseButton.Text = "Close";
            CloseButton.AutoSize = true;
            CloseButton.Click += (s, e) => FindForm()?.Close();
            panel.Controls.AddRange(new Control[] { _header, _caption, _computer, _keyCaption, _key, _activate, _result, CloseButton });
            Controls.Add(panel);
        }

        public string QlmActivationKey { get { return _key.Text; } set { _key.Text = value; } }
        /// <summary>
        /// These settings are only stored: no colour, key, URL or storage option here changes what
        /// the control shows or does, while the real Qlm control applies its colours and uses the
        /// keys, web service and key store.
        /// </summary>
        public string QlmCommunicationEncryptionKey { get; set; }
        public string QlmComputerID { get; set; }
        public string QlmComputerKey { get; set; }
        public bool QlmEnableMultiByte { get; set; }
        public bool QlmEnableSoapExtension { get; set; }
        public bool QlmEvaluationPerUser { get; set; }
        public bool QlmFavorMachineLevelLicenseKey { get; set; }
        public Color QlmForeColorText { get; set; }
        public Color QlmFormBackColor2 { get; set; }
        public Color QlmGlowColor { get; set; }
        public string QlmGUID { get; set; }
        public int QlmMajorVersion { get; set; }
        public int QlmMinorVersion { get; set; }
        public int QlmProductID { get; set; }
        public string QlmProductName { get; set; }
        public string QlmPublicKey { get; set; }
        public EStoreKeysTo QlmStoreKeysLocation { get; set; }
        public EStoreKeysOptions QlmStoreKeysOptions { get; set; }
        public string QlmWebServiceUrl { get; set; }

        protected virtual string HeaderText { get { return QlmProductName; } }
        protected virtual string PageCaption { get { return ""; } }
        protected virtual string KeyCaption { get { return "Activation key"; } }

        /// <summary>Puts the current settings into the fields.</summary>
        protected void ShowFields()
        {
            _header.Text = HeaderText;
            _caption.Text = PageCaption;
            _computer.Text = "Computer: " + QlmComputerID;
            _keyCaption.Text = KeyCaption;
        }

        protected override void OnLoad(System.EventArgs e)
        {
            ShowFields();
            base.OnLoad(e);
        }

        /// <summary>Sends the key to the licence server and shows its answer.</summary>
        public void Activate()
        {
            var answer = new LicenseServer().Activate(QlmProductID, QlmComputerID, QlmActivationKey);
            _result.Text = answer.Reason;
        }
    }

    public class QlmBaseControlProperties
    {
        public string EQlmCommunicationEncryptionKey { get; set; }
        public string EQlmEncryptionKey { get; set; }
        public string EQlmGUID { get; set; }
        public string EQlmProductID { get; set; }
        public string QlmCommunicationEncryptionKey { get; set; }
        public string QlmComputerID { get; set; }
        public bool QlmEnableMultiByte { get; set; }
        public bool QlmEnableSoapExtension { get; set; }
        public string QlmEncryptionKey { get; set; }
        public string QlmEvaluationLicenseKey { get; set; }
        public bool QlmEvaluationPerUser { get; set; }
        public bool QlmFavorMachineLevelLicenseKey { get; set; }
        public bool QlmFormatLicenseKey { get; set; }
        public int QlmFormatLicenseKeyGroupSize { get; set; }
        public int QlmFormatLicenseKeyMaxGroupSize { get; set; }
        public string QlmGUID { get; set; }
        public ELicenseStatus QlmLicenseStatus { get; set; }
        public QlmBaseControl.LicenseType QlmLicenseType { get; set; }
        public int QlmMajorVersion { get; set; }
        public int QlmMinorVersion { get; set; }
        public string QlmOverrideKeyStoreRegistry { get; set; }
        public int QlmProductID { get; set; }
        public string QlmProductName { get; set; }
        public string QlmPublicKey { get; set; }
        public EStoreKeysTo QlmStoreKeysLocation { get; set; }
        public EStoreKeysOptions QlmStoreKeysOptions { get; set; }
        public bool QlmValidateCertificate { get; set; }
        public string QlmVersion { get; set; }
        public string QlmWebServiceUrl { get; set; }
    }

    public class QlmActivationControl : QlmBaseControl
    {
        private bool _closeButtonVisible = true;
        public bool QlmCloseButtonVisible { get { return _closeButtonVisible; } set { _closeButtonVisible = value; CloseButton.Visible = value; } }
        public string QlmEncryptionKey { get; set; }
        public string QlmEvaluationLicenseKey { get; set; }
        public string QlmEvaluationTrialHelpText { get; set; }
        public Color QlmForeColorControls { get; set; }
        public Color QlmForeColorResult { get; set; }
        public bool QlmFormatLicenseKey { get; set; }
        public int QlmFormatLicenseKeyGroupSize { get; set; }
        public Color QlmFormBackColor { get; set; }
        public Color QlmHeaderBackColor { get; set; }
        public Color QlmHeaderBackColor2 { get; set; }
        public bool QlmHeaderVisible { get; set; }
        public QlmBaseControlProperties QlmLicenseProperties { get; set; }
        public LicenseType QlmLicenseType { get; set; }
        public Font QlmLogoFont { get; set; }
        public Image QlmLogoImage { get; set; }
        public string QlmOverrideKeyStoreRegistry { get; set; }
        public bool QlmProxyButtonVisible { get; set; }
        public bool QlmValidateCertificate { get; set; }
        public string QlmVersion { get; set; }
    }
}
