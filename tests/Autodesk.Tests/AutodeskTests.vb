Imports System.Configuration.Install
Imports System.IO
Imports System.Xml
Imports Autodesk.RevitAddIns
Imports Microsoft.Win32
Imports Xunit

Public Class AutodeskTests
    ''' <summary>
    ''' One entry of each accepted AddIn type; the DB application's LoadInRevitWorker is written as
    ''' " true " with spaces, yet reads back as True. Tests reuse this text, sometimes edited with
    ''' Replace, as a good manifest.
    ''' </summary>
    Private Const ManifestXml As String = "<RevitAddIns>
  <AddIn Type=""Application""><Name>Tool</Name><Assembly>Tool.dll</Assembly><AddInId>6f0b5c6e-2f43-4c4e-9a55-1e1f0d3c8a01</AddInId><FullClassName>Tool.App</FullClassName><VendorId>ACME</VendorId></AddIn>
  <AddIn Type=""Command""><Text>Run</Text><Assembly>Tool.dll</Assembly><FullClassName>Tool.Run</FullClassName><VisibilityMode>NotVisibleInFamily</VisibilityMode><Discipline>Structure</Discipline></AddIn>
  <AddIn Type=""DBApplication""><Name>Db</Name><Assembly>Db.dll</Assembly><FullClassName>Tool.Db</FullClassName><LoadInRevitWorker> true </LoadInRevitWorker></AddIn>
</RevitAddIns>"

    ''' <summary>
    ''' Shared field initialisers run before the shared constructor's body, so Root has its value
    ''' before the registry path is built from it; the Guid in "N" form gives each run its own
    ''' folder, so data of earlier runs is never read.
    ''' </summary>
    Private Shared ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "autodesk-tests-" & Guid.NewGuid().ToString("N"))

    ' Mono reads MONO_REGISTRY_PATH at the first registry use, so the products are registered before any test.
    Shared Sub New()
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Root, "registry"))
        ' Of the three products registered, only 2019 and 2018 are at or above 2016, so
        ' AddInFolders returns two folders, as the install test asserts.
        Register("{11111111-1900-0510-0409-000000000001}", "Autodesk Revit 2019")
        Register("{11111111-1800-0510-0407-000000000001}", "Autodesk Revit 2018")
        Register("{4C07E04B-B93B-464D-B70E-93FAE794F471}", "Autodesk Revit 2013", 1036)
    End Sub

    ' Closing the key writes it to disk, where the msi.dll stand-in reads it.
    Private Shared Sub Register(code As String, name As String, Optional language As Integer = 0)
        Using key = Registry.LocalMachine.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Uninstall\" & code)
            key.SetValue("DisplayName", name)
            ' The location is the display name inside C:\ and a trailing backslash, e.g.
            ' "C:\Autodesk Revit 2019\" as ListsInstalledProducts expects; Language is written
            ' only when a nonzero value is passed.
            key.SetValue("InstallLocation", "C:\" & name & "\")
            If language <> 0 Then key.SetValue("Language", language)
        End Using
    End Sub

    Private Shared Function WriteFile(relativePath As String, text As String) As String
        Dim file = Path.Combine(Root, relativePath)
        ' Parent folders are made first and an existing file is overwritten; the full path is
        ' returned so callers can match it against error keys.
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllText(file, text)
        Return file
    End Function

    ''' <summary>The add-in folders of the registered products the installer serves (2016 to 2019), made as a Revit install would.</summary>
    Private Shared Function AddInFolders() As String()
        ' CreateDirectory also returns a folder that already exists, so repeated calls are
        ' harmless; FullName is the absolute path the tests read and delete.
        Return RevitProductUtility.GetAllInstalledRevitProducts().Where(Function(p) p.Version >= RevitVersion.Revit2016).
            Select(Function(p) Directory.CreateDirectory(p.AllUsersAddInFolder).FullName).ToArray()
    End Function

    Private Shared Function NewInstaller() As RevitEntryInstaller.RevitEntryInstaller
        Dim installer As New RevitEntryInstaller.RevitEntryInstaller()
        ' Install and Uninstall read Context.Parameters, so a context must be set;
        ' Path_Destination is the folder whose dll the written manifest's Assembly points at.
        installer.Context = New InstallContext()
        installer.Context.Parameters("Path_Destination") = Path.Combine(Root, "FamilyDoctor")
        Return installer
    End Function

    <Fact>
    Public Sub ReadsOneManifest()
        Dim manifest = AddInManifestUtility.GetRevitAddInManifest(WriteFile("one.addin", ManifestXml))
        Dim app = manifest.AddInApplications.Single()
        Assert.Equal({"Tool", "Tool.dll", "Tool.App", "ACME"}, {app.Name, app.Assembly, app.FullClassName, app.VendorId})
        Assert.Equal(New Guid("6f0b5c6e-2f43-4c4e-9a55-1e1f0d3c8a01"), app.AddInId)
        Dim cmd = manifest.AddInCommands.Single()
        Assert.Equal({"Run", "Tool.Run"}, {cmd.Text, cmd.FullClassName})
        Assert.Equal(VisibilityMode.NotVisibleInFamily, cmd.VisibilityMode)
        Assert.Equal(Discipline.Structure, cmd.Discipline)
        ' Reads True although the value has spaces around it.
        Assert.True(manifest.AddInDBApplications.Single().LoadInRevitWorker)
    End Sub

    <Fact>
    Public Sub ReadsFolderAndCollectsErrors()
        WriteFile("folder/good.addin", ManifestXml)
        Dim unknownType = WriteFile("folder/macro.addin", "<RevitAddIns><AddIn Type=""Macro""/></RevitAddIns>")
        Dim brokenXml = WriteFile("folder/broken.addin", "<RevitAddIns><AddIn>")
        ' Same text as good.addin but not an .addin file: it is neither returned nor reported.
        WriteFile("folder/notes.txt", ManifestXml)
        Dim errors As New Dictionary(Of String, String)
        Dim manifests = AddInManifestUtility.GetRevitAddInManifests(Path.Combine(Root, "folder"), errors)
        Assert.Equal("good.addin", manifests.Single().Name)
        ' Keys are the full paths WriteFile returned; sorting keeps the check free of the folder's
        ' listing order.
        Assert.Equal({brokenXml, unknownType}, errors.Keys.OrderBy(Function(k) k))
        Assert.Contains("Application, Command or DBApplication", errors(unknownType))
    End Sub

    <Fact>
    Public Sub ReadsBundleManifests()
        ' Bundles are searched under the folder this variable names; it stays set for the rest of
        ' the process.
        Environment.SetEnvironmentVariable("AUTODESK_BUNDLE_FOLDER", Path.Combine(Root, "plugins"))
        WriteFile("plugins/Tool.bundle/Contents/2019/Tool.addin", ManifestXml)
        ' A manifest outside a .bundle folder is not returned; only Tool.addin, under
        ' Tool.bundle/Contents/2019, is.
        WriteFile("plugins/Loose/Other.addin", ManifestXml)
        Dim manifests = AddInManifestUtility.GetRevitAddInBundleManifests("2019", "x64", New Dictionary(Of String, String))
        Assert.Equal("Tool.addin", manifests.Single().Name)
    End Sub

    <Fact>
    Public Sub EditsAndSavesManifest()
        ' Only the application entry gets ProductVersion and AllowLoadingIntoExistingSession; the
        ' DB entry has neither, and after the save it reads True, so an absent element counts as
        ' True.
        Dim file = WriteFile("edit.addin", ManifestXml.Replace("<VendorId>ACME</VendorId>", "<VendorId>ACME</VendorId><ProductVersion>2.1</ProductVersion><AllowLoadingIntoExistingSession>False</AllowLoadingIntoExistingSession>"))
        Dim manifest = AddInManifestUtility.GetRevitAddInManifest(file)
        manifest.AddInApplications(0).Name = "Renamed"
        manifest.AddInCommands.Clear()
        ' Save writes to the file the manifest came from, so reading it again shows the edits, the
        ' removed commands and the untouched DB entry on disk.
        manifest.Save()
        Dim saved = AddInManifestUtility.GetRevitAddInManifest(file)
        Assert.Equal("Renamed", saved.AddInApplications.Single().Name)
        Assert.Equal("2.1", saved.AddInApplications.Single().ProductVersion)
        Assert.False(saved.AddInApplications.Single().AllowLoadingIntoExistingSession)
        Assert.True(saved.AddInDBApplications.Single().AllowLoadingIntoExistingSession)
        Assert.Empty(saved.AddInCommands)
        Assert.True(saved.AddInDBApplications.Single().LoadInRevitWorker)
    End Sub

    <Fact>
    Public Sub LongDescriptionStaysTheSameOverASave()
        Dim file = WriteFile("long.addin", ManifestXml.Replace("<Text>Run</Text>", "<Text>Run</Text><LongDescription>a &amp; b<p>c</p></LongDescription>"))
        Dim manifest = AddInManifestUtility.GetRevitAddInManifest(file)
        manifest.Save()
        ' LongDescription is kept as its inner markup, the entity still escaped and the p element
        ' as text, after a read and a save.
        Assert.Equal("a &amp; b<p>c</p>", AddInManifestUtility.GetRevitAddInManifest(file).AddInCommands.Single().LongDescription)
    End Sub

    <Fact>
    Public Sub ListsInstalledProducts()
        ' Products are sorted by version so the check does not depend on the order they are listed
        ' in; Version prints as the enum name, e.g. Revit2019.
        Dim products = RevitProductUtility.GetAllInstalledRevitProducts().OrderBy(Function(p) p.Version).ToList()
        Assert.Equal({"Revit2013 Autodesk Revit 2013 French", "Revit2018 Autodesk Revit 2018 German", "Revit2019 Autodesk Revit 2019 English_USA"},
                     products.Select(Function(p) $"{p.Version} {p.Name} {p.Language}"))
        Assert.Equal("C:\Autodesk Revit 2019\", products(2).InstallLocation)
        Assert.Equal(ProductType.Revit, products(2).Product)
        Assert.EndsWith("\Autodesk\Revit\Addins\2019", products(2).AllUsersAddInFolder)
    End Sub

    <Fact>
    Public Sub InstallWritesManifestIntoEachAddInFolder()
        Dim folders = AddInFolders()
        NewInstaller().Install(New Hashtable())
        Assert.Equal(2, folders.Length)
        For Each folder In folders
            Dim app = AddInManifestUtility.GetRevitAddInManifest(Path.Combine(folder, "RevitEntryInstaller.addin")).AddInApplications.Single()
            Assert.Equal({"FamilyDoctor", Path.Combine(Root, "FamilyDoctor", "FamilyDoctor.dll"), "RevitEntryInstaller.RevitEntryInstaller"}, {app.Name, app.Assembly, app.VendorId})
            ' The folder is removed so later tests don't see this manifest; AddInFolders makes it
            ' again.
            Directory.Delete(folder, True)
        Next
    End Sub

    <Fact>
    Public Sub UninstallDeletesManifests()
        Dim folders = AddInFolders()
        For Each folder In folders
            IO.File.WriteAllText(Path.Combine(folder, "RevitEntryInstaller.addin"), ManifestXml)
        Next
        NewInstaller().Uninstall(New Hashtable())
        ' Each folder must end up empty, which also lets the non-recursive Directory.Delete below
        ' succeed.
        Assert.All(folders, Sub(folder) Assert.Empty(Directory.GetFiles(folder)))
        Array.ForEach(folders, Sub(folder) Directory.Delete(folder))
    End Sub

    <Fact>
    Public Sub RejectsBadManifests()
        ' Only the .addin extension is accepted: the same good XML in a .xml file gives
        ' ArgumentException; an unclosed root gives an XmlException (ThrowsAny also takes its
        ' subclasses); a root other than RevitAddIns gives ArgumentException.
        Assert.Throws(Of ArgumentException)(Function() AddInManifestUtility.GetRevitAddInManifest(WriteFile("tool.xml", ManifestXml)))
        Assert.ThrowsAny(Of XmlException)(Function() AddInManifestUtility.GetRevitAddInManifest(WriteFile("broken.addin", "<RevitAddIns>")))
        Assert.Throws(Of ArgumentException)(Function() AddInManifestUtility.GetRevitAddInManifest(WriteFile("root.addin", "<Manifest><AddIn/></Manifest>")))
    End Sub

    <Fact>
    Public Sub MissingFolderGivesNoManifests()
        ' A missing folder yields an empty result, even with Nothing for the error dictionary.
        Assert.Empty(AddInManifestUtility.GetRevitAddInManifests(Path.Combine(Root, "missing"), Nothing))
    End Sub

    <Fact>
    Public Sub SavesNothingWithoutEntries()
        Dim file = Path.Combine(Root, "empty.addin")
        ' Root is made first so the file's absence can only come from SaveAs writing nothing for a
        ' manifest without entries.
        Directory.CreateDirectory(Root)
        Call New RevitAddInManifest().SaveAs(file)
        Assert.False(IO.File.Exists(file))
    End Sub
End Class
