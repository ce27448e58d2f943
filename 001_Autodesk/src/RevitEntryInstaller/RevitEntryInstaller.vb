Imports Autodesk.RevitAddIns
Imports System.Configuration.Install
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Forms

Namespace RevitEntryInstaller
''' <summary>
''' Without RunInstaller(True) the setup custom action does not find this class, so neither Install
''' nor Uninstall would run.
''' </summary>
<RunInstaller(True)>
Public Class RevitEntryInstaller
    Inherits Installer

    Private components As IContainer

    ''' <summary>
    ''' The Finally makes sure the base Dispose still runs if disposing the container throws.
    ''' </summary>
    <DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The manifests are written before the base install. On failure MyBase.Install is skipped, the
    ''' error is shown in a dialog and rolled back, and it is not rethrown to the caller.
    ''' </summary>
    Public Overrides Sub Install(ByVal stateSaver As IDictionary)
        Try
            'called by installer to add revit add-in manifest(s) in installer destination folder
            CreateRevitAddins(Context.Parameters("Path_Destination"))
            MyBase.Install(stateSaver)
        Catch ex As Exception
            MessageBox.Show(String.Format(Strings.ERROR_OCCURRED, Strings.FAMILY_DOCTOR) & ex.Message, Strings.INSTALL_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
            MyBase.Rollback(stateSaver)
        End Try
    End Sub

    ''' <summary>
    ''' The base uninstall runs first. Cleanup errors only show a dialog, so the uninstall still
    ''' completes. Errors for each version are already caught inside Cleanup, so this catch mainly
    ''' sees a failure while listing the products.
    ''' </summary>
    Public Overrides Sub Uninstall(savedState As IDictionary)
        MyBase.Uninstall(savedState)
        Try
            ' called by installer to clean up revit addins folders
            Cleanup()
        Catch ex As Exception
            MessageBox.Show(String.Format(Strings.UNINSTALL_ERROR_OCCURRED, Strings.FAMILY_DOCTOR) & ex.Message, Strings.INSTALL_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Cleans up all the revit addins folders that exist
    ''' </summary>
    Private Sub Cleanup()
        ' Each version is tried on its own, so one failing folder does not stop the others. A
        ' manifest that is already gone is not an error for File.Delete.
        For Each product In RevitProductUtility.GetAllInstalledRevitProducts()
            Try
                Select Case product.Version
                    Case RevitVersion.Revit2016, RevitVersion.Revit2017, RevitVersion.Revit2018, RevitVersion.Revit2019
                        File.Delete(Path.Combine(product.AllUsersAddInFolder, Strings.REVIT_ADDIN_FILE_NAME))
                End Select
            Catch ex As Exception
                'catch all
                ' Cannot throw errors to MSI installer all entire msi install will rollback
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Creates the revit addin manifests based on installed revit versions on machine
    ''' </summary>
    ''' <param name="destinationPath">The current Destination_Path directory when user installed the installer msi</param>
    Private Sub CreateRevitAddins(ByVal destinationPath As String)
        ' Unlike Cleanup there is no Try for each version, so the first failure skips the
        ' remaining versions and reaches the catch in Install.
        For Each product In RevitProductUtility.GetAllInstalledRevitProducts()
            Select Case product.Version
                Case RevitVersion.Revit2016, RevitVersion.Revit2017, RevitVersion.Revit2018, RevitVersion.Revit2019
                    ' tempFileName is the fully qualified file name to the manfiest file created in the temporary directory
                    Dim tempFileName As String
                    ' Only 2016 gets a versioned assembly name. "Revit2016".Substring(5) gives
                    ' "2016", so that manifest points at FamilyDoctor2016.dll, and the later
                    ' versions point at FamilyDoctor.dll.
                    tempFileName = CreateRevitAddinManifest(product, destinationPath, product.Version = RevitVersion.Revit2016)

                    ' overwrite the manifest created to Autodesk all users folder
                    File.Copy(tempFileName, Path.Combine(product.AllUsersAddInFolder, Strings.REVIT_ADDIN_FILE_NAME), True)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Creates a revit addin manifest files based on the parameters given
    ''' </summary>
    ''' <param name="product">Revit product</param>
    ''' <param name="pathToAddin">path to the installed addin</param>
    ''' <param name="showVersion">(optional) defaults to false must set to TRUE for REVIT 2016</param>
    ''' <returns>the fully qualified name the addin manifest file created in the temporary directory </returns>
    Private Function CreateRevitAddinManifest(ByVal product As RevitProduct, ByVal pathToAddin As String, Optional showVersion As Boolean = False) As String
        ' Every call writes the same temp file, so each manifest has to be copied out before the
        ' next version overwrites it.
        Dim tempFileName = Path.Combine(Path.GetTempPath(), Strings.REVIT_ADDIN_FILE_NAME)
        Dim applications As List(Of AddInApplicationInfo) = New List(Of AddInApplicationInfo)

        applications.Add(New AddInApplicationInfo(Strings.FAMILY_DOCTOR, If(showVersion, product.Version.ToString().Substring(5), String.Empty)))

        Dim manifestFile = New RevitAddInManifest()
        For Each addin In applications
            ' AssemblyPath holds only the file name up to here. This makes it absolute under the
            ' install folder, e.g. <destination>\FamilyDoctor.dll.
            addin.AssemblyPath = Path.Combine(pathToAddin, addin.AssemblyPath)
            Dim appAddin = CreateAddInApplication(addin)
            manifestFile.AddInApplications.Add(appAddin)
        Next

        manifestFile.SaveAs(tempFileName)
        Return tempFileName
    End Function

    ''' <summary>
    ''' Creates a new Revit addin application
    ''' </summary>
    ''' <param name="addinInfo">An <see cref="AddInApplicationInfo" /> object used to generate a Revit addin applciation</param>
    ''' <returns>a <see cref="RevitAddInApplication" /> object</returns>
    Private Function CreateAddInApplication(ByVal addinInfo As AddInApplicationInfo) As RevitAddInApplication
        Dim app As RevitAddInApplication = New RevitAddInApplication(addinInfo.Name, addinInfo.AssemblyPath, addinInfo.ApplicationId, addinInfo.ClassName, Strings.VENDOR_ID)
        app.VendorDescription = Strings.VENDOR_DESCRIPTION
        Return app
    End Function

    ''' <summary>
    ''' A private class used to hold all the information for each component of the <see cref="RevitAddInApplication"/> class
    ''' </summary>
    Private Class AddInApplicationInfo
        Public Property Name As String
        Public Property ClassName As String
        Public Property AssemblyPath As String
        Public Property ApplicationId As Guid

        ''' <summary>
        ''' The assembly file name is built from the name and the version,
        ''' e.g. name "RevitPlugin" and version "2017" give "RevitPlugin2017.dll"
        ''' </summary>
        Public Sub New(addInNameBase As String, version As String)
            Me.Name = addInNameBase
            Me.AssemblyPath = addInNameBase & version & ".dll"
        End Sub
    End Class
End Class

End Namespace
