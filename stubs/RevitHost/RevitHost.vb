' Stand-in for Revit as host of its add-ins: opens a model file, starts the add-ins of the .addin manifests beside this program, shows the ribbon they built and runs the command of a clicked button.
Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Windows.Media.Imaging
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.RevitAddIns

Module RevitHost

    ''' <summary> RevitHost model-file: the model is saved on exit when a command changed it. </summary>
    Function Main(ByVal args As String()) As Integer
        If args.Length <> 1 Then
            Console.Error.WriteLine("usage: RevitHost <model file>")
            Return 2
        End If
        Dim revit As New Autodesk.Revit.ApplicationServices.Application()
        Dim document As Document = revit.OpenDocumentFile(args(0))
        Dim uiApplication As New UIApplication(revit)
        Dim controlled As New UIControlledApplication(uiApplication)
        Dim started As New List(Of IExternalApplication)

        Dim invalid As New Dictionary(Of String, String)
        For Each manifest As RevitAddInManifest In AddInManifestUtility.GetRevitAddInManifests(AppDomain.CurrentDomain.BaseDirectory, invalid)
            For Each addIn As RevitAddInApplication In manifest.AddInApplications
                Dim assemblyPath As String = Path.Combine(Path.GetDirectoryName(manifest.FullName), addIn.Assembly)
                Dim application As IExternalApplication = CType(Assembly.LoadFrom(assemblyPath).CreateInstance(addIn.FullClassName), IExternalApplication)
                Console.WriteLine("{0}: OnStartup {1}", addIn.FullClassName, application.OnStartup(controlled))
                started.Add(application)
            Next
        Next
        For Each entry As KeyValuePair(Of String, String) In invalid
            Console.Error.WriteLine("{0}: {1}", entry.Key, entry.Value)
        Next

        System.Windows.Forms.Application.EnableVisualStyles()
        Using window As New RibbonWindow(uiApplication, controlled, document.Title)
            System.Windows.Forms.Application.Run(window)
        End Using

        For Each application As IExternalApplication In started
            Console.WriteLine("{0}: OnShutdown {1}", application.GetType().FullName, application.OnShutdown(controlled))
        Next
        ' A modified model is saved without asking. Revit, when closing a changed document, asks
        ' the user whether to save it.
        If document.IsModified Then
            document.Save()
            Console.WriteLine("saved {0}", document.PathName)
        End If
        Return 0
    End Function

    ''' <summary> The ribbon: a page for each tab, a group for each panel, a button for each push button. </summary>
    Private Class RibbonWindow
        Inherits Form

        Private ReadOnly uiApplication As UIApplication
        Private ReadOnly status As New Label With {.Dock = DockStyle.Bottom, .AutoSize = False, .Height = 40}

        Public Sub New(uiApplication As UIApplication, controlled As UIControlledApplication, title As String)
            Me.uiApplication = uiApplication
            Text = "Revit - " & title
            Size = New Size(640, 240)
            Dim tabs As New TabControl With {.Dock = DockStyle.Fill}
            For Each tab As KeyValuePair(Of String, List(Of RibbonPanel)) In controlled.Ribbon.tabs
                Dim page As New TabPage(tab.Key)
                Dim panels As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
                For Each panel As RibbonPanel In tab.Value
                    Dim group As New GroupBox With {.Text = panel.Title, .AutoSize = True}
                    Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True, .Padding = New Padding(0, 16, 0, 0)}
                    For Each button As PushButton In panel.GetItems().OfType(Of PushButton)()
                        Dim control As New Button With {.Text = button.ItemText, .Image = ToBitmap(button.LargeImage), .TextImageRelation = TextImageRelation.ImageAboveText, .AutoSize = True, .Enabled = button.Enabled, .Tag = button}
                        AddHandler control.Click, AddressOf Button_Click
                        buttons.Controls.Add(control)
                    Next
                    group.Controls.Add(buttons)
                    panels.Controls.Add(group)
                Next
                page.Controls.Add(panels)
                tabs.TabPages.Add(page)
            Next
            tabs.SelectedIndex = tabs.TabCount - 1
            Controls.Add(tabs)
            Controls.Add(status)
        End Sub

        ''' <summary> Runs the button's command on the active document, as Revit does. </summary>
        Private Sub Button_Click(sender As Object, e As EventArgs)
            Dim button As PushButton = CType(CType(sender, Control).Tag, PushButton)
            Dim command As IExternalCommand = CType(Assembly.LoadFrom(button.AssemblyName).CreateInstance(button.ClassName), IExternalCommand)
            Dim message As String = ""
            ' Unlike Revit, nothing here undoes the command's changes when it returns Cancelled or
            ' Failed. An exception from Execute is not caught and reported as Revit does. The
            ' message only goes to the status line and console, not to a dialog.
            Dim result As Result = command.Execute(New ExternalCommandData(uiApplication), message, New ElementSet())
            status.Text = String.Format("{0}: {1} {2}", button.ClassName, result, message)
            Console.WriteLine(status.Text)
        End Sub

        Private Shared Function ToBitmap(source As System.Windows.Media.ImageSource) As Bitmap
            Dim bitmapSource As BitmapSource = TryCast(source, BitmapSource)
            If bitmapSource Is Nothing Then Return Nothing
            Dim bitmap As New Bitmap(bitmapSource.PixelWidth, bitmapSource.PixelHeight, Imaging.PixelFormat.Format32bppArgb)
            Dim data As Imaging.BitmapData = bitmap.LockBits(New Rectangle(0, 0, bitmap.Width, bitmap.Height), Imaging.ImageLockMode.WriteOnly, bitmap.PixelFormat)
            Dim pixels(data.Stride * bitmap.Height - 1) As Byte
            bitmapSource.CopyPixels(pixels, data.Stride, 0)
            Runtime.InteropServices.Marshal.Copy(pixels, 0, data.Scan0, pixels.Length)
            bitmap.UnlockBits(data)
            Return bitmap
        End Function
    End Class

End Module
