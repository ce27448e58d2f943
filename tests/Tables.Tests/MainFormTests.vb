Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.Revit.UI
Imports DevExpress.XtraBars.Ribbon
Imports Wellalor.RevitAddin.Tables.Configuration
Imports Wellalor.RevitAddin.Tables.Dialogs

''' <summary> MainForm as the command opens it, behind the licence check: its ribbon, start sheet and stored layout. </summary>
Public Class MainFormTests

    Private Shared Function Member(target As Object, name As String) As Object
        ' Reads properties only, public or not, of the instance; fields are not searched, unlike
        ' the driver module's Member.
        Return target.GetType().GetProperty(name, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    <Fact>
    Public Sub MainFormOnTheSampleModelLoadsAndClosesSavingItsLayout()
        Dim revit As New Autodesk.Revit.ApplicationServices.Application()
        revit.OpenDocumentFile(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Sample.model.xml"))
        Dim uiDoc As UIDocument = New UIApplication(revit).ActiveUIDocument
        Wellalor.RevitAddin.Tables.Utils.MyRegistry.Initialize(uiDoc)
        ' the settings as MainCommand leaves them before its licence check on a first run
        Dim settings As Object = GetType(MainForm).Assembly.GetType("My.MySettings").GetProperty("Default").GetValue(Nothing)
        If Member(settings, "GlobalSettings") Is Nothing Then settings.GetType().GetProperty("GlobalSettings").SetValue(settings, New GlobalSettings())
        ' An empty start file keeps the first sheet empty, which the used-range check below needs.
        CType(Member(settings, "GlobalSettings"), GlobalSettings).StartFileMode = StartFileMode.EmptyFile

        ' a dialog opened on the way (an error in Load) is noted and closed, so that it can't hang the run
        Dim shown As New List(Of String)
        ' A Windows Forms timer ticks on this thread whenever messages are pumped, such as during
        ' Show and Close.
        Dim closer As New Timer With {.Interval = 300}
        AddHandler closer.Tick, Sub()
                                    For Each f As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Where(Function(x) Not TypeOf x Is MainForm).ToList()
                                        shown.Add(f.GetType().Name & ": " & f.Text)
                                        f.Close()
                                    Next
                                End Sub
        closer.Start()
        ' a place that no earlier run stored
        Dim place As New Point(20 + Environment.TickCount Mod 200, 30)
        Using form As New MainForm(uiDoc)
            form.Show()
            Dim ribbon As RibbonControl = CType(Member(form, "ribbonControl"), RibbonControl)
            Assert.Same(Member(form, "rpRevit"), ribbon.SelectedPage)
            ' More than 20 item links on the selected page show that the ribbon was filled.
            Assert.True(ribbon.SelectedPage.Groups.Sum(Function(g) g.ItemLinks.Count) > 20)
            Assert.IsType(Of ShortCutDevExpressUI.ShortcutContextMenu)(CType(Member(form, "bbiShortcuts"), DevExpress.XtraBars.BarButtonItem).DropDownControl)
            Dim sheet As DevExpress.Spreadsheet.Worksheet = CType(Member(form, "sscMain"), DevExpress.XtraSpreadsheet.SpreadsheetControl).ActiveWorksheet
            Assert.True(sheet.GetUsedRange().Value.IsEmpty)
            form.Location = place
            form.Size = New Size(900, 600)
            ' Closing a modelessly shown form disposes it; the layout checked below is what this
            ' close stored.
            form.Close()
            Assert.True(form.IsDisposed)
        End Using

        ' Reload rereads the stored settings, so the checks below see what Close wrote rather than
        ' values still in memory.
        settings.GetType().GetMethod("Reload").Invoke(settings, Nothing)
        Dim layout As GUILayout = CType(Member(settings, "LastGUILayout"), GUILayout)
        Assert.Equal(place, layout.StartPosition)
        Assert.False(layout.Maximized)
        Assert.NotNull(CType(Member(settings, "GlobalSettings"), GlobalSettings).TablePresetsXmlString)
        ' A second form takes its place and size from the stored layout.
        Using second As New MainForm(uiDoc)
            second.Show()
            Assert.Equal(place, second.Location)
            Assert.Equal(New Size(900, 600), second.Size)
            second.Close()
        End Using
        closer.Dispose()
        ' Checked last, after the timer is gone, so a dialog that showed at any point fails the
        ' test.
        Assert.Empty(shown)
    End Sub

End Class
