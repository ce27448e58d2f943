Namespace RevitEntryInstaller
    ''' <summary>
    ''' REVIT_ADDIN_FILE_NAME is used to write, copy and delete the manifest. If it is renamed,
    ''' manifests from earlier installs are left behind on uninstall.
    ''' </summary>
    Public Module Strings

        ''' <summary>
        ''' Text for showing alert in dialog
        ''' </summary>
        Public Const ERROR_OCCURRED As String = "An error occurred in {0}: "

        ''' <summary>
        ''' Text for showing alert in dialog when uninstalling
        ''' </summary>
        Public Const UNINSTALL_ERROR_OCCURRED As String = "An error occurred during uninstall of {0}: "

        ''' <summary>
        ''' Text for showing title in dialug
        ''' </summary>
        Public Const INSTALL_ERROR As String = "Installation Error"

        ''' <summary>
        ''' Text file name used to describe the addin manifest file
        ''' expected in the user temp directory before copying
        ''' and in the All Users Autodesk folder.
        ''' </summary>
        Public Const REVIT_ADDIN_FILE_NAME As String = "RevitEntryInstaller.addin"

        ''' <summary>
        ''' Manufacturer/Vendor name to use in the <see cref="RevitAddInApplication.VendorDescription"/> node.
        ''' </summary>
        Public Const VENDOR_DESCRIPTION As String = "Northwind Software LLC"

        ''' <summary>
        ''' Vendor id for the revit add in application node
        ''' </summary>
        Public Const VENDOR_ID As String = "RevitEntryInstaller.RevitEntryInstaller"

        ''' <summary>
        ''' This is the add-in name and the base of the assembly file name, and it fills {0} in the
        ''' error dialogs.
        ''' </summary>
        Public Const FAMILY_DOCTOR As String = "FamilyDoctor"

    End Module
End Namespace
