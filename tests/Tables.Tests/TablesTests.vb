Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Wellalor.RevitAddin.Tables

''' <summary> The add-in's start as Revit runs it: the ribbon button, then its command on a model. </summary>
Public Class TablesTests

    ''' <summary> Runs the call while a timer on this thread notes and closes each modal dialog it opens (type: message). </summary>
    Private Shared Function RunClosingDialogs(run As Func(Of Result), shown As List(Of String)) As Result
        ' The timer ticks through the message loop of whichever modal dialog is open on this
        ' thread, so it can close dialogs while run() is blocked; Using stops and disposes it once
        ' run() returns.
        Using closer As New Timer With {.Interval = 300}
            AddHandler closer.Tick, Sub()
                                        ' ToList copies the open forms first, because closing a
                                        ' form inside the loop would otherwise change OpenForms
                                        ' while it is being enumerated.
                                        For Each form As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
                                            ' The text comes from the private field msgbox_text
                                            ' when the form type has one, otherwise from the
                                            ' form's title.
                                            Dim message As FieldInfo = form.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                            shown.Add(form.GetType().Name & ": " & If(message Is Nothing, form.Text, CStr(message.GetValue(form))))
                                            form.Close()
                                        Next
                                    End Sub
            ' The timer has to start before run(), since run() does not return while a dialog it
            ' opened is still showing.
            closer.Start()
            Return run()
        End Using
    End Function

    <Fact>
    Public Sub OnStartupPutsTheButtonOfMainCommandOnTheTablesTab()
        Dim controlled As New UIControlledApplication(New UIApplication(New Autodesk.Revit.ApplicationServices.Application()))
        Dim shown As New List(Of String)

        Assert.Equal(Result.Succeeded, RunClosingDialogs(Function() New Wellalor.RevitAddin.Tables.Application().OnStartup(controlled), shown))

        ' Startup must finish without raising any dialog.
        Assert.Empty(shown)
        Dim panel As RibbonPanel = Assert.Single(controlled.GetRibbonPanels("Tables"))
        Dim button As PushButton = Assert.IsType(Of PushButton)(Assert.Single(panel.GetItems()))
        ' ClassName and AssemblyName are what make the button launch MainCommand from this
        ' assembly file.
        Assert.Equal(GetType(MainCommand).FullName, button.ClassName)
        Assert.Equal(GetType(MainCommand).Assembly.Location, button.AssemblyName)
        Assert.NotNull(button.LargeImage)
        Assert.NotNull(button.Image)
    End Sub

    <Fact>
    Public Sub MainCommandOnTheSampleModelEndsAtTheLicenceRefusal()
        Dim revit As New Autodesk.Revit.ApplicationServices.Application()
        revit.OpenDocumentFile(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Sample.model.xml"))
        Dim commandData As New ExternalCommandData(New UIApplication(revit))
        Dim shown As New List(Of String)

        Dim result As Result = RunClosingDialogs(Function() New MainCommand().Execute(commandData, "", New ElementSet()), shown)

        Dim reason As String = ""
        ' Queried after the command has run, this confirms the licence is refused on this machine
        ' and fills reason with the text the command's refusal message should show.
        Assert.False(Utils.MyRegistry.GetLicenseManager().ValidateLicenseAtStartup(Environment.MachineName, False, reason))
        Assert.Equal(Result.Failed, result)
        ' The refusal message must show exactly that reason, the licence wizard must follow, and
        ' the main form must never open.
        Assert.Contains("MessageBoxForm: " & reason, shown)
        Assert.Contains(shown, Function(s) s.StartsWith(GetType(Licensing.LicenseWizard).Name & ":"))
        Assert.DoesNotContain(shown, Function(s) s.StartsWith(GetType(Dialogs.MainForm).Name & ":"))
        ' The server lists no newer version either, so no update is offered.
        Assert.Null(Utils.MyRegistry.GetLicenseManager().GetLatestVersion())
    End Sub

End Class
