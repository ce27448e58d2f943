' Stand-in for the installer host (InstallUtil / a setup custom action), which also shows the add-in manifest library.
Imports System.Configuration.Install
Imports Autodesk.RevitAddIns

Module InstallerHost
    Sub Main(ByVal args As String())
        Select Case If(args.Length > 0, args(0), "")
            Case "install", "uninstall"
                Dim installer As New RevitEntryInstaller.RevitEntryInstaller()
                ' Mono's InstallContext lower-cases "Path_Destination=..." arguments, so the value is set directly.
                installer.Context = New InstallContext()
                installer.Context.Parameters("Path_Destination") = If(args.Length > 1, args(1), "")
                ' Install gets a fresh Hashtable and Commit is never called. InstallUtil calls
                ' Commit after Install (Rollback on failure) and passes Uninstall the state saved
                ' at install; here Uninstall starts from an empty table.
                If args(0) = "install" Then installer.Install(New Hashtable()) Else installer.Uninstall(New Hashtable())
                Console.WriteLine(args(0) & " done")
            Case "products"
                For Each product In RevitProductUtility.GetAllInstalledRevitProducts()
                    Console.WriteLine("{0} {1} {2} {3} {4} add-ins: {5}", product.ProductCode, product.Version, product.Name, product.Language, product.InstallLocation, product.AllUsersAddInFolder)
                Next
            Case "manifests"
                Dim errors As New Dictionary(Of String, String)
                Dim manifests = If(args(1).EndsWith(".addin"), New List(Of RevitAddInManifest) From {AddInManifestUtility.GetRevitAddInManifest(args(1))}, AddInManifestUtility.GetRevitAddInManifests(args(1), errors))
                For Each manifest In manifests
                    Console.WriteLine(manifest.FullName)
                    For Each app In manifest.AddInApplications
                        Console.WriteLine("  Application {0}: {1} {2} vendor {3}", app.Name, app.Assembly, app.FullClassName, app.VendorId)
                    Next
                    For Each cmd In manifest.AddInCommands
                        Console.WriteLine("  Command {0}: {1} {2} vendor {3}", cmd.Text, cmd.Assembly, cmd.FullClassName, cmd.VendorId)
                    Next
                    For Each dbApp In manifest.AddInDBApplications
                        Console.WriteLine("  DBApplication {0}: {1} {2} vendor {3}", dbApp.Name, dbApp.Assembly, dbApp.FullClassName, dbApp.VendorId)
                    Next
                Next
                For Each item In errors
                    Console.WriteLine("{0}: {1}", item.Key, item.Value)
                Next
            Case Else
                Console.WriteLine("usage: InstallerHost install <Path_Destination> | uninstall | products | manifests <folder or .addin file>")
        End Select
    End Sub
End Module
