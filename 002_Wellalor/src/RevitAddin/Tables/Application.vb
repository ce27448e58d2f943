' Registers the add-in's ribbon button when Revit starts. It makes sure the tab and panel named in
' the resources exist, reusing a panel of that name if the tab already has one. It then adds a
' push button that runs MainCommand from this same assembly and sets its large and small icons.
' Any failure during setup is shown in a message box and makes startup return Failed. Shutdown
' does no work and returns Succeeded.
Imports System.Drawing
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports System.Reflection
Imports Autodesk.Revit.DB
Imports System.Windows.Forms
Imports System.Linq
Imports Wellalor.RevitAddin.Tables.Utils
Imports Wellalor.RevitAddin.Tables.Dialogs

Namespace Wellalor.RevitAddin.Tables

    ''' <summary>
    ''' Handles Revit ribbon setup on startup.
    ''' </summary>
    <Regeneration(RegenerationOption.Manual)> _
    <Transaction(TransactionMode.Manual)> _
    Public Class Application
        Implements IExternalApplication

        Public Function OnStartup(application As UIControlledApplication) As Autodesk.Revit.UI.Result Implements IExternalApplication.OnStartup
            Try
                Dim tabName As String = My.Resources.TabName
                Dim panelName As String = My.Resources.PanelName
                ' Any exception from creating the tab, such as when a tab of that name already
                ' exists, is ignored so the panel lookup below still runs.
                Try
                    application.CreateRibbonTab(tabName)
                Catch ex As Exception
                End Try

                ' Only the first panel whose name matches is used, and a new panel is created only
                ' when none matches.
                Dim panel As RibbonPanel = application.GetRibbonPanels(tabName).FirstOrDefault(Function(it) it.Name = panelName)
                If panel Is Nothing Then
                    panel = application.CreateRibbonPanel(tabName, panelName)
                End If
                Dim assemblyLocation As String = system.Reflection.Assembly.GetExecutingAssembly.Location

                ' The command is bound by its full class name as a string, so renaming or moving
                ' MainCommand breaks the button without any compile error.
                Dim button As PushButton = DirectCast(panel.AddItem(New PushButtonData(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.MDStreamVersion.ToString, My.Resources.ConfigureTablesCommandName, assemblyLocation, "Wellalor.RevitAddin.Tables.MainCommand")), PushButton)
                button.Enabled = True
                button.LargeImage = Utils.Helpers.ToBitmapSource(My.Resources.Tables)
                button.Image = Utils.Helpers.ToBitmapSource(My.Resources.TablesSmall)

                Using form As New MainForm(Nothing)
                End Using

                Return Result.Succeeded
            Catch ex As Exception
                MessageBox.Show(My.Resources.ErrorOccurred + "" + My.Resources.ErrorDetails + ex.Message, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Return Result.Failed
            End Try
        End Function

        Public Function OnShutdown(application As UIControlledApplication) As Autodesk.Revit.UI.Result Implements IExternalApplication.OnShutdown
            Try
                Return Result.Succeeded
            Catch ex As Exception
                Return Result.Failed
            End Try
        End Function
    End Class

End Namespace
