Namespace Wellalor.RevitAddin.Tables
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LicenseActivationDialog
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso (Not (components Is Nothing)) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents QlmActivationControl As QlmControls.QlmActivationControl
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim _QlmProperties As New QlmControls.QlmBaseControlProperties
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LicenseActivationDialog))
        Me.QlmActivationControl = New QlmControls.QlmActivationControl()
        Me.SuspendLayout()
        '
        'QlmActivationControl
        '
        Me.QlmActivationControl.BackColor = System.Drawing.Color.Transparent
        Me.QlmActivationControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.QlmActivationControl.Location = New System.Drawing.Point(0, 0)
        Me.QlmActivationControl.Name = "QlmActivationControl"
        Me.QlmActivationControl.QlmActivationKey = ""
        Me.QlmActivationControl.QlmCloseButtonVisible = True
        Me.QlmActivationControl.QlmCommunicationEncryptionKey = ""
        Me.QlmActivationControl.QlmComputerID = ""
        Me.QlmActivationControl.QlmComputerKey = ""
        Me.QlmActivationControl.QlmEnableMultiByte = True
        Me.QlmActivationControl.QlmEnableSoapExtension = True
        Me.QlmActivationControl.QlmEncryptionKey = ""
        Me.QlmActivationControl.QlmEvaluationLicenseKey = ""
        Me.QlmActivationControl.QlmEvaluationPerUser = True
        Me.QlmActivationControl.QlmEvaluationTrialHelpText = ""
        Me.QlmActivationControl.QlmFavorMachineLevelLicenseKey = False
        Me.QlmActivationControl.QlmForeColorControls = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.QlmActivationControl.QlmForeColorResult = System.Drawing.Color.White
        Me.QlmActivationControl.QlmForeColorText = System.Drawing.Color.Black
        Me.QlmActivationControl.QlmFormatLicenseKey = True
        Me.QlmActivationControl.QlmFormatLicenseKeyGroupSize = 5
        Me.QlmActivationControl.QlmFormBackColor = System.Drawing.Color.LightGray
        Me.QlmActivationControl.QlmFormBackColor2 = System.Drawing.Color.WhiteSmoke
        Me.QlmActivationControl.QlmGlowColor = System.Drawing.Color.Orange
        Me.QlmActivationControl.QlmGUID = "<QLM_GUID>"
        Me.QlmActivationControl.QlmHeaderBackColor = System.Drawing.Color.DimGray
        Me.QlmActivationControl.QlmHeaderBackColor2 = System.Drawing.Color.Gray
        Me.QlmActivationControl.QlmHeaderVisible = True
        '
        '
        '
        _QlmProperties.EQlmCommunicationEncryptionKey = ""
        _QlmProperties.EQlmEncryptionKey = "<QLM_ENCRYPTED_ENCRYPTION_KEY>"
        _QlmProperties.EQlmGUID = "<QLM_ENCRYPTED_GUID>"
        _QlmProperties.EQlmProductID = "<QLM_ENCRYPTED_PRODUCT_ID>"
        _QlmProperties.QlmCommunicationEncryptionKey = ""
        _QlmProperties.QlmComputerID = ""
        _QlmProperties.QlmEnableMultiByte = True
        _QlmProperties.QlmEnableSoapExtension = True
        _QlmProperties.QlmEncryptionKey = ""
        _QlmProperties.QlmEvaluationLicenseKey = ""
        _QlmProperties.QlmEvaluationPerUser = True
        _QlmProperties.QlmFavorMachineLevelLicenseKey = False
        _QlmProperties.QlmFormatLicenseKey = True
        _QlmProperties.QlmFormatLicenseKeyGroupSize = 5
        _QlmProperties.QlmFormatLicenseKeyMaxGroupSize = 9
        _QlmProperties.QlmGUID = "<QLM_GUID>"
        _QlmProperties.QlmLicenseStatus = QlmLicenseLib.ELicenseStatus.Undefined
        _QlmProperties.QlmLicenseType = QlmControls.QlmBaseControl.LicenseType.Single
        _QlmProperties.QlmMajorVersion = 1
        _QlmProperties.QlmMinorVersion = 0
        _QlmProperties.QlmOverrideKeyStoreRegistry = ""
        _QlmProperties.QlmProductID = 3
        _QlmProperties.QlmProductName = ""
        _QlmProperties.QlmPublicKey = "<QLM_PUBLIC_KEY>"
        _QlmProperties.QlmStoreKeysLocation = QlmLicenseLib.EStoreKeysTo.KeyStoreRegistry
        _QlmProperties.QlmStoreKeysOptions = CType((QlmLicenseLib.EStoreKeysOptions.StoreKeysEncrypted Or QlmLicenseLib.EStoreKeysOptions.StoreKeysToEnterprise), QlmLicenseLib.EStoreKeysOptions)
        _QlmProperties.QlmValidateCertificate = True
        _QlmProperties.QlmVersion = "1.0.0.0"
        _QlmProperties.QlmWebServiceUrl = "https://secure.qdevnet.com/qdn/eqs/webservice.asmx"
        Me.QlmActivationControl.QlmLicenseProperties = _QlmProperties
        Me.QlmActivationControl.QlmLicenseType = QlmControls.QlmBaseControl.LicenseType.Single
        Me.QlmActivationControl.QlmLogoFont = New System.Drawing.Font("Microsoft Sans Serif", 13.0!)
        Me.QlmActivationControl.QlmLogoImage = CType(resources.GetObject("QlmActivationControl.QlmLogoImage"), System.Drawing.Image)
        Me.QlmActivationControl.QlmMajorVersion = 1
        Me.QlmActivationControl.QlmMinorVersion = 0
        Me.QlmActivationControl.QlmOverrideKeyStoreRegistry = ""
        Me.QlmActivationControl.QlmProductID = 3
        Me.QlmActivationControl.QlmProductName = ""
        Me.QlmActivationControl.QlmProxyButtonVisible = True
        Me.QlmActivationControl.QlmPublicKey = "<QLM_PUBLIC_KEY>"
        Me.QlmActivationControl.QlmStoreKeysLocation = QlmLicenseLib.EStoreKeysTo.KeyStoreRegistry
        Me.QlmActivationControl.QlmStoreKeysOptions = CType((QlmLicenseLib.EStoreKeysOptions.StoreKeysEncrypted Or QlmLicenseLib.EStoreKeysOptions.StoreKeysToEnterprise), QlmLicenseLib.EStoreKeysOptions)
        Me.QlmActivationControl.QlmValidateCertificate = True
        Me.QlmActivationControl.QlmVersion = "1.0.0.0"
        Me.QlmActivationControl.QlmWebServiceUrl = "https://secure.qdevnet.com/qdn/eqs/webservice.asmx"
        Me.QlmActivationControl.Size = New System.Drawing.Size(637, 467)
        Me.QlmActivationControl.TabIndex = 0
        '
        'LicenseActivationDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(637, 467)
        Me.Controls.Add(Me.QlmActivationControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "LicenseActivationDialog"
        Me.Text = "LicenseActivationDialog"
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
