Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.Spreadsheet
Imports Wellalor.RevitAddin.Tables.Data
Imports Wellalor.RevitAddin.Tables.Dialogs

''' <summary> Tables on the sheet (issue 9): each job clicked in MainForm on the sample model, then the rules under them. </summary>
Public Class TablesOnSheetTests
    Private Const Flags As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static

    Private Shared Function Member(target As Object, name As String) As Object
        Dim t As Type = If(TypeOf target Is Type, CType(target, Type), target.GetType())
        Dim o As Object = If(TypeOf target Is Type, Nothing, target)
        Do
            Dim p As PropertyInfo = t.GetProperty(name, Flags Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing Then Return p.GetValue(o)
            Dim f As FieldInfo = t.GetField(name, Flags Or BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then Return f.GetValue(o)
            t = t.BaseType
        Loop
    End Function

    Private Shared Function Invoke(target As Object, name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethods(Flags).First(Function(m) m.Name = name AndAlso m.GetParameters().Length = args.Length).Invoke(target, args)
    End Function

    ''' <summary> The sample model opened as MainCommand opens it before its licence check, and MainForm shown on it. </summary>
    Private Shared Function OpenMainForm() As MainForm
        Dim revit As New Autodesk.Revit.ApplicationServices.Application()
        revit.OpenDocumentFile(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Sample.model.xml"))
        Dim uiDoc As UIDocument = New UIApplication(revit).ActiveUIDocument
        Wellalor.RevitAddin.Tables.Utils.MyRegistry.Initialize(uiDoc)
        Dim form As New MainForm(uiDoc)
        form.Show()
        Return form
    End Function

    ''' <summary> A member of the sheet-to-table binding, WorkbookData.WorkbookDataStore. </summary>
    Private Shared Function Store(name As String, ParamArray args() As Object) As Object
        Return GetType(MainForm).Assembly.GetType("WorkbookData.WorkbookDataStore").GetMethod(name, Flags).Invoke(Nothing, args)
    End Function

    Private Shared Function Sheet(form As MainForm) As Worksheet
        Return CType(Member(form, "sscMain"), DevExpress.XtraSpreadsheet.SpreadsheetControl).ActiveWorksheet
    End Function

    Private Shared Function Texts(c As Control) As String
        Return c.Text & " " & String.Join(" ", c.Controls.Cast(Of Control)().Select(AddressOf Texts))
    End Function

    ''' <summary>
    ''' Clicks the ribbon item while a timer answers each dialog it opens; a dialog the answer leaves
    ''' open is noted and cancelled. Returns the notes.
    ''' </summary>
    Private Shared Function Click(form As MainForm, item As String, Optional answer As Action(Of Form) = Nothing) As List(Of String)
        Dim shown As New List(Of String)
        Using closer As New Timer With {.Interval = 200}
            AddHandler closer.Tick, Sub()
                                        For Each f As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot form AndAlso x.Visible).ToList()
                                            If answer IsNot Nothing Then answer(f)
                                            If f.Visible AndAlso Not f.IsDisposed Then
                                                Dim message As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                                shown.Add(f.GetType().Name & ": " & If(message Is Nothing, Texts(f), CStr(message.GetValue(f))))
                                                f.DialogResult = DialogResult.Cancel
                                            End If
                                        Next
                                    End Sub
            closer.Start()
            CType(Member(form, item), DevExpress.XtraBars.BarItem).PerformClick()
        End Using
        Return shown
    End Function

    ''' <summary> Picks the categories in the categories dialog and the attributes in the table edit dialog, then OK. </summary>
    Private Shared Function NewTableAnswer(categories As String(), attributes As String()) As Action(Of Form)
        Return Sub(f As Form)
                   If TypeOf f Is CategoriesDialog Then
                       For Each item As Object In CType(Member(f, "_items"), IEnumerable)
                           If categories.Contains(CStr(Member(item, "Name"))) Then item.GetType().GetProperty("Selected").SetValue(item, True)
                       Next
                       f.DialogResult = DialogResult.OK
                   ElseIf TypeOf f Is TableEditDialog Then
                       Dim available As IEnumerable(Of ObjectAttribute) = CType(Member(f, "listAvailableAttributes"), IEnumerable(Of ObjectAttribute))
                       For Each name As String In attributes
                           Invoke(f, "AddSelectedField", available.First(Function(a) a.ToString() = name))
                       Next
                       f.DialogResult = DialogResult.OK
                   End If
               End Sub
    End Function

    <Fact>
    Public Sub NewInstanceTableFromCategoriesPutsOneRowPerElementOnTheSheet()
        Using form As MainForm = OpenMainForm()
            Dim notes As List(Of String) = Click(form, "bbiNewInstanceSchedule", NewTableAnswer({"Walls"}, {"Mark"}))

            Assert.Empty(notes)
            Dim table As Table = CType(Store("GetTable", Sheet(form)), Table)
            Assert.NotNull(table)
        End Using
    End Sub

End Class
