' Holds the fixed strings for Revit add-in manifests: XML element and attribute names, message
' texts and format templates, the file pattern and extension, registry value names and product
' GUIDs. The second block gives the same values longer aliases, so either name can be used. Since
' Const values are built into the code that uses them, changing one changes both names and every
' place that reads them, including AddInManifestUtility's file filter and error messages.
Option Strict On
Namespace Autodesk.RevitAddIns
    ''' <summary>
    ''' Revit Addin Manifest constants.
    ''' </summary>
    ''' <remarks>These Constants can not be breakchanged because it echo with developing addin.</remarks>
    Friend Class RevitAddInConstants
        ''' <summary>
        ''' Every member is a Const, reached through the class name, so no instance is ever needed
        ''' to read them.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Two root names are accepted: the plural form and the single form, which
        ''' ROOT_ELEMENT_NAME_OLD aliases below.
        ''' </summary>
        Friend Const ROOT_NODE As String = "RevitAddIns"
        Friend Const ROOT_NODE_SINGLE As String = "RevitAddIn"
        Friend Const ADDIN_NODE As String = "AddIn"
        Friend Const APPLICATION_NODE As String = "Application"
        Friend Const COMMAND_NODE As String = "Command"
        Friend Const DBAPPLICATION_NODE As String = "DBApplication"
        ''' <summary>
        ''' The Type attribute on an AddIn node holds one of the three values Application, Command
        ''' or DBApplication, which TYPE_ATTRIBUTE_VALUE_RVTADDIN, RVTCMD and RVTDBPLUGIN alias.
        ''' </summary>
        Friend Const TYPE_ATTRIBUTE As String = "Type"

        ''' <summary>
        ''' These are String.Format templates. For example, INCORRECT_ROOT_TAG with "RevitAddIn" and
        ''' "RevitAddIns" gives "The 'RevitAddIn' root tag is incorrect, should be replaced with
        ''' 'RevitAddIns'." INCORRECT_COMMAND_TAG has four placeholders, so it needs four arguments,
        ''' or String.Format throws a FormatException.
        ''' </summary>
        Friend Const INCORRECT_ROOT_TAG As String = "The '{0}' root tag is incorrect, should be replaced with '{1}'."
        Friend Const INCORRECT_ADDIN_TAG As String = "The '{0}' tag is incorrect, should be replaced with '{1}'."
        Friend Const INCORRECT_COMMAND_TAG As String = "The '{0}' attribute is incorrect, should be replaced with '{1}', '{2}' or '{3}'."

        Friend Const EMPTY_ADDIN As String = "Empty addin file!"
        Friend Const EMPTY_ADDIN_Save As String = "Cannot save a manifest file when there are no external commands or applications to write to it."

        Friend Const ASSEMBLY As String = "Assembly"
        Friend Const CLIENTID As String = "ClientId"
        Friend Const ADDINID As String = "AddInId"
        Friend Const FULLCLASSNAME As String = "FullClassName"

        Friend Const NAME_NODE As String = "Name"
        Friend Const TEXT_NODE As String = "Text"
        Friend Const DESCRIPTION As String = "Description"
        Friend Const LARGEIMAGE As String = "LargeImage" 
        Friend Const LONGDESCRIPTION As String = "LongDescription"
        Friend Const TOOLTIPIMAGE As String = "TooltipImage"
        Friend Const SUPPRESSEDWARNING As String = "SuppressedWarning"
        Friend Const VISIBILITYMODE As String = "VisibilityMode"
        Friend Const DISCIPLINE As String = "Discipline"
        Friend Const AVAILABILITYCLASSNAME As String = "AvailabilityClassName"

        Friend Const UNKNOW_WARNINGTYPE As String = "Unrecognizable WarningType!"
        Friend Const UNKNOW_VISIBILITYMODE As String = "Unrecognizable VisibilityMode!"
        Friend Const UNKNOW_DISCIPLINE As String = "Unrecognizable Discipline!"

        Friend Const LANGUAGETYPE_NODE As String = "LanguageType"

        Friend Const VENDORID As String = "VendorId"
        Friend Const VENDORDESCRIPTION As String = "VendorDescription"
        Friend Const PRODUCTIMAGE As String = "ProductImage"
        Friend Const PRODUCTDESCRIPTION As String = "ProductDescription"
        ''' <summary>
        ''' PRODUCTVERSION is also the first constructor argument that GetRevitAddInBundleManifests
        ''' passes through reflection, ahead of the OS string and the Revit version.
        ''' </summary>
        Friend Const PRODUCTVERSION As String = "ProductVersion"
        Friend Const ALLOWLOADINGINTOEXISTINGSESSION As String = "AllowLoadingIntoExistingSession" 
        Friend Const LOADINREVITWORKER As String = "LoadInRevitWorker"

        ''' <summary>
        ''' ADDINFILE is the wildcard given to GetFiles. ADDIN is the suffix that
        ''' createRevitAddInManifest checks against the lower-cased name, so "Tool.ADDIN" passes but
        ''' "Tool.addin.bak" raises an ArgumentException.
        ''' </summary>
        Friend Const ADDINFILE As String = "*.addin"
        Friend Const ADDIN As String = ".addin"
        ''' <summary>
        ''' createRevitAddInManifest joins this text straight to the file name, with no separator,
        ''' so "a.txt" gives "...not .addin file .a.txt".
        ''' </summary>
        Friend Const FILENAME_INCORRECT_WARNING As String = "File name is incorrect, not .addin file ."

        Friend Const FILENAME_NULL_OR_EMPTY As String = "File name for RevitAddInManifest is null or empty"

        Friend Const DISPLAY_VERSION As String = "DisplayVersion"

        Friend Const INSTALL_LOCATION As String = "InstallLocation"

        Friend Const DISPLAY_NAME As String = "DisplayName"
        Friend Const LANGUAGE_TYPE As String = "Language"

        ''' <summary>
        ''' It starts and ends with a backslash, so it can be added by plain concatenation to a base
        ''' path that has no trailing separator.
        ''' </summary>
        Friend Const ADDIN_FOLDER As String = "\Autodesk\Revit\AddIns\"

        Friend Const SUBSCRIPTION_NAME As String = "SubscriptionUpdate"

        Friend Const RAC2011_32bitRegGUID As String = "{4AF99FCA-1D0C-4D5A-9BFE-0D4376A52B23}"
        Friend Const RST2011_32bitRegGUID As String = "{0EE1FCA9-7474-4143-8F22-E7AD998FACBF}"
        Friend Const RME2011_32bitRegGUID As String = "{CCCB80C8-5CC5-4EB7-89D0-F18E405F18F9}"
        Friend Const RVT2013_32bitRegGUID As String = "{7A177659-6ADE-439F-9B68-AAB03739A5CF}"


        Friend Const RAC2011_64bitRegGUID As String = "{94D463D0-2B13-4181-9512-B27004B1151A}"
        Friend Const RST2011_64bitRegGUID As String = "{23853368-22DD-4817-904B-DB04ADE9B0C8}"
        Friend Const RME2011_64bitRegGUID As String = "{C31F3560-0007-4955-9F65-75CB47F82DB5}"
        Friend Const RVT2013_64bitRegGUID As String = "{2F816EFF-FACE-4000-AC88-C9AAA4A05E5D}"

        ''' <summary>
        ''' The names the manifest reader and writer use, joined to the constants above.
        ''' </summary>
        Friend Const ROOT_ELEMENT_NAME As String = ROOT_NODE
        ''' <summary>
        ''' Each alias is a Const bound to the constant above it, so the two names always hold the
        ''' same text.
        ''' </summary>
        Friend Const ROOT_ELEMENT_NAME_OLD As String = ROOT_NODE_SINGLE
        Friend Const ADD_IN_ELEMENT_NAME As String = ADDIN_NODE
        Friend Const TYPE_ATTRIBUTE_NAME As String = TYPE_ATTRIBUTE
        Friend Const TYPE_ATTRIBUTE_VALUE_RVTADDIN As String = APPLICATION_NODE
        Friend Const TYPE_ATTRIBUTE_VALUE_RVTCMD As String = COMMAND_NODE
        Friend Const TYPE_ATTRIBUTE_VALUE_RVTDBPLUGIN As String = DBAPPLICATION_NODE
        Friend Const ASSEMBLY_NODE_NAME As String = ASSEMBLY
        Friend Const ADD_IN_ID_NODE_NAME As String = ADDINID
        Friend Const CLIENT_ID_NODE_NAME As String = CLIENTID
        Friend Const FULL_CLASS_NAME_NODE_NAME As String = FULLCLASSNAME
        Friend Const NAME_NODE_NAME As String = NAME_NODE
        Friend Const TEXT_NODE_NAME As String = TEXT_NODE
        Friend Const DESCRIPTION_NODE_NAME As String = DESCRIPTION
        Friend Const LARGE_IMAGE_NODE_NAME As String = LARGEIMAGE
        Friend Const LONG_DESCRIPTION_NODE_NAME As String = LONGDESCRIPTION
        Friend Const TOOLTIP_IMAGE_NODE_NAME As String = TOOLTIPIMAGE
        Friend Const AVAILABILITY_CLASS_NAME_NODE_NAME As String = AVAILABILITYCLASSNAME
        Friend Const VISIBILITY_MODE_NODE_NAME As String = VISIBILITYMODE
        Friend Const DISCIPLINE_NODE_NAME As String = DISCIPLINE
        Friend Const LANGUAGE_TYPE_NODE_NAME As String = LANGUAGETYPE_NODE
        Friend Const SUPPRESSED_WARNING As String = SUPPRESSEDWARNING
        Friend Const VENDOR_ID_NODE_NAME As String = VENDORID
        Friend Const VENDOR_DESCRIPTION_NODE_NAME As String = VENDORDESCRIPTION
        Friend Const PRODUCT_IMAGE_NAME As String = PRODUCTIMAGE
        Friend Const PRODUCT_DESCRIPTION_NAME As String = PRODUCTDESCRIPTION
        Friend Const PRODUCT_VERSION_NAME As String = PRODUCTVERSION
        Friend Const ALLOW_LOAD_INTO_EXISTING_SESSION As String = ALLOWLOADINGINTOEXISTINGSESSION
        Friend Const REVIT_ADD_IN_DB_LOAD_IN_WORKER_NAME As String = LOADINREVITWORKER

        ''' <summary>
        ''' Read values are trimmed and upper-cased before they are compared with these, so they
        ''' stay upper case.
        ''' </summary>
        Friend Const TRUE_VALUE_STRING As String = "TRUE"
        Friend Const REVIT_ADD_IN_DB_LOAD_IN_WORKER_NAME_TRUE As String = TRUE_VALUE_STRING
        ''' <summary>
        ''' Only the true value has a shared constant; FALSE is written out here and, like TRUE,
        ''' stays upper case for the upper-cased comparison.
        ''' </summary>
        Friend Const REVIT_ADD_IN_DB_LOAD_IN_WORKER_NAME_FALSE As String = "FALSE"

        ''' <summary>
        ''' A flags enum's text joins its names with NODE_SEPARATOR_NULL; it is split on
        ''' NODE_SEPARATOR to write one node per flag.
        ''' </summary>
        Friend Const NODE_SEPARATOR As String = ","
        ''' <summary>
        ''' Enum.ToString on a flags value joins names with ", ", as in "A, B". Splitting that on
        ''' "," leaves " B" with a leading space, so each part has to be trimmed before it is parsed
        ''' or written as a node.
        ''' </summary>
        Friend Const NODE_SEPARATOR_NULL As String = ", "
    End Class
End Namespace
