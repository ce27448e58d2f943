Imports System.Configuration
Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraEditors
Imports Wellalor.RevitAddin.Tables
Imports Wellalor.RevitAddin.Tables.Dialogs
Imports Form = System.Windows.Forms.Form
Imports Color = System.Drawing.Color

''' <summary> MainForm opened on the sample model as MainCommand opens it once the licence is accepted, and driven as a user drives it. </summary>
Friend Module MainFormDriver

    ''' <summary>
    ''' Every member kind, instance and shared, public and not; the helpers use it to reach designer
    ''' fields and internal types of the add-in.
    ''' </summary>
    Private Const Any As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public

    ''' <summary> My.Settings of the add-in. </summary>
    Public ReadOnly Property Settings As ApplicationSettingsBase
        Get
            ' The add-in's My namespace is internal to its assembly, so the Default settings
            ' instance is found by type name and returned as its base class, whose indexer reads
            ' and writes a setting by name.
            Return CType(GetType(MainForm).Assembly.GetType("My.MySettings").GetProperty("Default", Any).GetValue(Nothing), ApplicationSettingsBase)
        End Get
    End Property

    ''' <summary> What MainCommand does before the licence check, then the form it opens after it. </summary>
    Public Function OpenMainForm() As MainForm
        ' Each call makes a new Application and opens the sample model from the test output
        ' folder.
        Dim revit As New Autodesk.Revit.ApplicationServices.Application()
        revit.OpenDocumentFile(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Sample.model.xml"))
        Dim uiDoc As UIDocument = New UIApplication(revit).ActiveUIDocument
        ' Later code reads the model back through Utils.MyRegistry.ActiveUIDocument.
        Utils.MyRegistry.Initialize(uiDoc)
        ' Made only when missing, so settings a test changed earlier in the process are kept.
        If Settings("GlobalSettings") Is Nothing Then Settings("GlobalSettings") = New Wellalor.RevitAddin.Tables.Configuration.GlobalSettings()
        ' Each test opens the form as on a first run: a layout that an earlier, failed run stored can make the form's load fail.
        Settings("LastGUILayout") = Nothing
        ' Mono's file dialogs start in the Desktop folder, as on a user's machine; where it is missing they stop on a message box.
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
        Dim form As New MainForm(uiDoc)
        form.Show()
        ' Lets the messages queued by Show run before the test drives the form.
        System.Windows.Forms.Application.DoEvents()
        Return form
    End Function

    Public Function Member(Of T)(o As Object, name As String) As T
        Dim type As Type = o.GetType()
        Do
            ' GetProperty and GetField skip private members declared on a base type, so each type
            ' up the BaseType chain is searched with DeclaredOnly, a property before a field.
            Dim p As PropertyInfo = type.GetProperty(name, Any Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing Then Return CType(p.GetValue(o), T)
            Dim f As FieldInfo = type.GetField(name, Any Or BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then Return CType(f.GetValue(o), T)
            type = type.BaseType
        Loop
    End Function

    Public Function Sheet(form As MainForm) As Worksheet
        ' Every helper reads the active sheet through the control, so switching worksheets changes
        ' what they all see.
        Return Member(Of DevExpress.XtraSpreadsheet.SpreadsheetControl)(form, "sscMain").ActiveWorksheet
    End Function

    ''' <summary> Clicks the ribbon item held in the form's designer field. </summary>
    Public Sub Click(form As MainForm, item As String)
        ' PerformClick runs the item's click handlers; if one shows a modal dialog, the call
        ' returns only after that dialog closes, so an Answer must be running first.
        Member(Of DevExpress.XtraBars.BarItem)(form, item).PerformClick()
    End Sub

    ''' <summary> While it lives, each form of type T that opens is handed to act (which closes it) and noted. </summary>
    Public Function Answer(Of T As Form)(act As Action(Of T), Optional shown As List(Of String) = Nothing) As IDisposable
        ' A Windows Forms timer ticks on the UI thread, also inside a modal dialog's message loop,
        ' which is how a dialog shown from a blocking Click gets answered.
        Dim timer As New Timer With {.Interval = 150}
        Dim seen As New HashSet(Of Form)
        AddHandler timer.Tick, Sub()
                                   ' A form is answered once it was already open at the tick before, so that it has loaded.
                                   For Each open As T In System.Windows.Forms.Application.OpenForms.OfType(Of T)().Where(Function(f) f.Modal AndAlso Not seen.Add(f)).ToList()
                                       ' Stopped while act runs, so a modal loop that act opens
                                       ' can't re-enter this handler; Finally restarts it even if
                                       ' act throws.
                                       timer.Stop()
                                       shown?.Add(Text(open))
                                       Try
                                           act(open)
                                       Finally
                                           timer.Start()
                                       End Try
                                   Next
                               End Sub
        timer.Start()
        ' Disposing the returned timer ends the answering, so a Using block confines it to the
        ' calls it wraps.
        Return timer
    End Function

    ''' <summary> The texts a form shows: a message box's message, else its caption and its controls' texts. </summary>
    Public Function Text(form As Form) As String
        Dim message As FieldInfo = form.GetType().GetField("msgbox_text", Any)
        If message IsNot Nothing Then Return CStr(message.GetValue(form))
        Dim texts As New List(Of String) From {form.Text}
        ' Depth first: each control's text, then its children's, in collection order; the lambda
        ' calls itself through its variable, assigned before the first call.
        Dim collect As Action(Of Control) = Sub(c)
                                                texts.Add(c.Text)
                                                For Each child As Control In c.Controls : collect(child) : Next
                                            End Sub
        For Each child As Control In form.Controls : collect(child) : Next
        ' Joined by "|", so callers can look for a part with Contains.
        Return String.Join("|", texts)
    End Function

    ''' <summary> Presses the button of the form whose text is given (a message box's Yes, No, Cancel...). </summary>
    Public Sub Press(form As Form, caption As String)
        Dim find As Func(Of Control, Button) = Function(c)
                                                   ' Ampersands are removed so a mnemonic caption such
                                                   ' as "&Yes" matches "Yes"; the first match depth
                                                   ' first is returned.
                                                   If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = caption Then Return CType(c, Button)
                                                   Return c.Controls.Cast(Of Control)().Select(find).FirstOrDefault(Function(b) b IsNot Nothing)
                                               End Function
        find(form).PerformClick()
    End Sub

    ''' <summary> Runs a spreadsheet command as the control's ribbon items and keys run it: through its command factory service. </summary>
    Public Sub Command(form As MainForm, id As DevExpress.XtraSpreadsheet.Commands.SpreadsheetCommandId)
        Dim control As DevExpress.XtraSpreadsheet.SpreadsheetControl = Member(Of DevExpress.XtraSpreadsheet.SpreadsheetControl)(form, "sscMain")
        ' The factory makes the same command a ribbon item or shortcut would run, so file commands
        ' go through the control's own dialogs.
        control.GetService(Of DevExpress.XtraSpreadsheet.Services.ISpreadsheetCommandFactoryService)().CreateCommand(id).Execute()
    End Sub

    ''' <summary> Answers an open or save file dialog with the given file. </summary>
    Public Sub ChooseFile(dialog As Form, file As String)
        ' The form's owner field holds an object with a fileNameComboBox control; the path is
        ' typed there and the button pressed, as a user would.
        Member(Of Control)(Member(Of Object)(dialog, "owner"), "fileNameComboBox").Text = file
        Press(dialog, If(dialog.Text = "Save As", "Save", "Open"))
    End Sub

    ''' <summary> Calls the target's method of that name that takes as many arguments. </summary>
    Public Function Invoke(target As Object, name As String, ParamArray args() As Object) As Object
        ' Only the name and the argument count choose the method, the first that GetMethods
        ' returns; private handlers can be called this way.
        Return target.GetType().GetMethods(Any).First(Function(m) m.Name = name AndAlso m.GetParameters().Length = args.Length).Invoke(target, args)
    End Function

    ''' <summary> Picks the categories in the categories dialog and the attributes in the table edit dialog, then OK. </summary>
    Public Function NewTableAnswer(categories As String(), attributes As String()) As Action(Of Form)
        Return Sub(f As Form)
                   If TypeOf f Is CategoriesDialog Then
                       For Each item As Object In Member(Of IEnumerable)(f, "_items")
                           ' Each entry of the dialog's _items whose Name is among the categories
                           ' gets Selected set True; the others are left as they are.
                           If categories.Contains(Member(Of String)(item, "Name")) Then item.GetType().GetProperty("Selected").SetValue(item, True)
                       Next
                       f.DialogResult = DialogResult.OK
                   ElseIf TypeOf f Is TableEditDialog Then
                       Dim available As IEnumerable(Of Data.ObjectAttribute) = Member(Of IEnumerable(Of Data.ObjectAttribute))(f, "listAvailableAttributes")
                       For Each name As String In attributes
                           ' Each named attribute goes through the dialog's own AddSelectedField,
                           ' taking the first available one of that name whose source is the
                           ' element itself, not its type.
                           Invoke(f, "AddSelectedField", available.First(Function(a) a.Name = name AndAlso a.Source = Data.AttributeSource.Element))
                       Next
                       ' Forms of other types are left alone; callers that need them answered add
                       ' that themselves.
                       f.DialogResult = DialogResult.OK
                   End If
               End Sub
    End Function

    ''' <summary> The sheet ⇄ table binding of the add-in (WorkbookData.WorkbookDataStore). </summary>
    Public Function Store(method As String, ParamArray args As Object()) As Object
        ' The store's methods are shared, so Nothing is the target; the result comes back untyped.
        Return GetType(MainForm).Assembly.GetType("WorkbookData.WorkbookDataStore").GetMethod(method, Any).Invoke(Nothing, args)
    End Function

    ''' <summary> A table of the model's levels (name, elevation, id) at the active sheet's A1. </summary>
    Public Function PutLevelsTable(form As MainForm) As Data.Table
        ' Name as text and elevation as length, both read from the level element itself.
        Dim levels As New List(Of Data.ObjectAttribute) From {
            Data.InternParameter.Create(BuiltInParameter.LEVEL_NAME, ParameterType.Text, Data.AttributeSource.Element, False),
            Data.InternParameter.Create(BuiltInParameter.LEVEL_ELEV, ParameterType.Length, Data.AttributeSource.Element, False)}
        ' Table's constructor is not public, so Activator is called with every binding flag; the
        ' arguments are the attributes, the model's levels and False.
        Dim table As Data.Table = CType(Activator.CreateInstance(GetType(Data.Table), Any, Nothing, {levels, Data.ElementCollection.Create(BuiltInCategory.OST_Levels, False), False}, Nothing), Data.Table)
        Sheet(form).Selection = Sheet(form)("A1")
        ' AddTable writes the table at the selection, A1, and binds it to the sheet, where
        ' GetTable finds it.
        Store("AddTable", Sheet(form), table)
        Return table
    End Function

End Module

''' <summary> Sheet tools of MainForm. </summary>
Public Class SheetToolsTests

    <Fact>
    Public Sub NumberingWritesTheNumbersOfTheSelectedRows()
        Using form As MainForm = OpenMainForm()
            Dim ws As Worksheet = Sheet(form)
            ws.Selection = ws("B2:B4")
            Using Answer(Of DialogNumbering)(Sub(d)
                                                 Member(Of SpinEdit)(d, "SpinEdit_StartValue").Value = 5
                                                 Member(Of SpinEdit)(d, "SpinEdit_Step").Value = 2
                                                 Member(Of SpinEdit)(d, "SpinEdit_Format").Value = 3
                                                 Member(Of Control)(d, "ComboBoxEdit_Prefix").Text = "P-"
                                                 ' OK is pressed through the button so the dialog's
                                                 ' own OK code runs, rather than only setting
                                                 ' DialogResult.
                                                 Member(Of SimpleButton)(d, "sbOK").PerformClick()
                                             End Sub)
                Click(form, "bbiNumberingDialog")
            End Using
            ' Start 5, step 2, three digits and the prefix give P-005, P-007 and P-009 for the
            ' three selected cells.
            Assert.Equal({"P-005", "P-007", "P-009"}, {ws("B2").Value.ToString(), ws("B3").Value.ToString(), ws("B4").Value.ToString()})
        End Using
    End Sub

    <Fact>
    Public Sub NumberingCountsInLettersPastZ()
        ' Rows are passed out of order; the results show they are numbered in ascending row order.
        Using dialog As New DialogNumbering(New List(Of Integer) From {7, 3, 5})
            dialog.Show()
            Member(Of LookUpEdit)(dialog, "LookUpEdit_Token").EditValue = "[LEVEL]"
            Member(Of SpinEdit)(dialog, "SpinEdit_StartValue").Value = 25
            dialog.Close()
            ' Counting in letters from 25: 25 is Y, 26 is Z and 27 runs past Z to AA, for rows 3,
            ' 5 and 7; DictRows is read after Close.
            Assert.Equal({"Y", "Z", "AA"}, {3, 5, 7}.Select(Function(row) dialog.DictRows(row).FormattedString))
        End Using
    End Sub

    <Fact>
    Public Sub CopyToColumnCopiesValueAndFormatOfTheSelectedRows()
        Using form As MainForm = OpenMainForm()
            ' Level names fill column A from row 2, so A2 and A3 hold two names; A2 alone gets the
            ' Bold style.
            Dim table As Data.Table = PutLevelsTable(form)
            Dim ws As Worksheet = Sheet(form)
            Dim bold As Style = ws.Workbook.Styles.Add("Bold")
            bold.Font.Bold = True
            ws("A2").Style = bold
            ws.Selection = ws("A2:A3")
            Using Answer(Of CopyToColumnDialog)(Sub(d)
                                                    ' EditValue 1 picks column B, as the checks on B2
                                                    ' and B3 show.
                                                    Member(Of LookUpEdit)(d, "LookUpEdit_Columns").EditValue = 1
                                                    Member(Of CheckEdit)(d, "CheckEditCopyStyleFormat").Checked = True
                                                    d.DialogResult = DialogResult.OK
                                                End Sub)
                Click(form, "bbiCopyToColumn")
            End Using
            Assert.Equal({ws("A2").Value, ws("A3").Value}, {ws("B2").Value, ws("B3").Value})
            ' B2 is not empty, so the equality above is not met by copying nothing.
            Assert.False(ws("B2").Value.IsEmpty)
            Assert.Equal("Bold", ws("B2").Style.Name)
        End Using
    End Sub

    <Fact>
    Public Sub NewStyleTakesTheChosenPartsOfTheSelectedCell()
        Using form As MainForm = OpenMainForm()
            Dim ws As Worksheet = Sheet(form)
            ' C3 is formatted directly, with no named style; ceFont and ceFill choose which of its
            ' parts the new style takes.
            ws("C3").Font.Bold = True
            ws("C3").FillColor = Color.Gold
            ws.Selection = ws("C3")
            Using Answer(Of NewStyleDialog)(Sub(d)
                                                Member(Of Control)(d, "teStyleName").Text = "Marked"
                                                For Each part As String In {"ceFont", "ceFill"}
                                                    Member(Of CheckEdit)(d, part).Checked = True
                                                Next
                                                Member(Of SimpleButton)(d, "sbOK").PerformClick()
                                            End Sub)
                Click(form, "bbiNewStyle")
            End Using
            Dim style As Style = ws.Workbook.Styles("Marked")
            Assert.True(style.Font.Bold)
            ' Compared as ARGB, since Color equality also compares whether a colour is named, so
            ' Gold and the same value read back would differ.
            Assert.Equal(Color.Gold.ToArgb(), style.Fill.BackgroundColor.ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub FillColourBecomesCodeAndCodeBecomesFillColour()
        Using form As MainForm = OpenMainForm()
            Dim ws As Worksheet = Sheet(form)
            ws("A1").FillColor = Color.FromArgb(10, 20, 30)
            ' A2's code uses dashes; the result shows it reads as red 200, green 100, blue 0.
            ws("A2").SetValue("R:200-100-0")
            ws.Selection = ws("A1:A2")
            Click(form, "bbiColorToCode")
            Assert.Equal("R:10 G:20 B:30", ws("A1").Value.ToString())
            ' A1's fill is cleared so Code to Color can only bring it back from the code just
            ' written.
            ws("A1").FillColor = Color.Empty
            Click(form, "bbiCodeToColor")
            Assert.Equal(Color.FromArgb(10, 20, 30).ToArgb(), ws("A1").FillColor.ToArgb())
            Assert.Equal(Color.FromArgb(200, 100, 0).ToArgb(), ws("A2").FillColor.ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub ABadColourCodeShowsTheErrorAndStopsThere()
        Using form As MainForm = OpenMainForm()
            Dim ws As Worksheet = Sheet(form)
            ' 300 is outside a colour channel's 0 to 255, so A1's code is bad while A2's is good.
            ws("A1").SetValue("R:300 G:0 B:0")
            ws("A2").SetValue("R:1 G:2 B:3")
            ws.Selection = ws("A1:A2")
            Dim shown As New List(Of String)
            Using Answer(Of ErrorDialog)(Sub(d) d.Close(), shown)
                Click(form, "bbiCodeToColor")
            End Using
            ' One error dialog and neither cell filled: A2 stays empty although its code is good,
            ' so the run stops at the first bad cell.
            Assert.Single(shown)
            Assert.True(ws("A1").FillColor.IsEmpty)
            Assert.True(ws("A2").FillColor.IsEmpty)
        End Using
    End Sub

    <Fact>
    Public Sub RevitColourFillsTheRowsOfTheSelectedElements()
        Using form As MainForm = OpenMainForm()
            PutLevelsTable(form)
            Dim ws As Worksheet = Sheet(form)
            ws.Selection = ws("A2:B2")
            Using Answer(Of Form)(Sub(d)
                                      ' The open window's owner field holds the ColorDialog; its
                                      ' Color is set before OK.
                                      Dim dialog As ColorDialog = Member(Of ColorDialog)(d, "owner")
                                      dialog.Color = Color.FromArgb(0, 128, 255)
                                      Press(d, "OK")
                                  End Sub)
                Click(form, "bbiRevitColorDialog")
            End Using
            ' A2:B2 spans one table row, so only that level's row is filled and A3 stays empty.
            Assert.Equal(Color.FromArgb(0, 128, 255).ToArgb(), ws("A2").FillColor.ToArgb())
            Assert.True(ws("A3").FillColor.IsEmpty)
        End Using
    End Sub

    <Fact>
    Public Sub CompareMarksChangedAddedAndRemovedRowsByKey()
        Using form As MainForm = OpenMainForm()
            Dim other As Worksheet = Sheet(form)
            ' The first sheet gets a levels table and its key column index is kept; the second
            ' sheet, made active, gets the same table.
            Dim otherKey As Integer = PutLevelsTable(form).GetKeyColumn().GetColumnIndex()
            Dim main As Worksheet = other.Workbook.Worksheets.Add()
            other.Workbook.Worksheets.ActiveWorksheet = main
            PutLevelsTable(form)
            ' A changed name on the main sheet makes that row differ from the row with the same
            ' key.
            main("A2").SetValue("Renamed")
            ' Zero-based row 2 is the other sheet's row 3; key 999 matches nothing on the main
            ' sheet, so row 3 on both sheets is left without a partner.
            other(2, otherKey).SetValue("999")
            Dim shown As New List(Of String)
            Using Answer(Of Form)(Sub(d) d.Close(), shown)
                Click(form, "bbiDCompareSimple")
            End Using
            Assert.Empty(shown)
            ' Changed rows turn light yellow on both sheets, rows whose key has no partner light
            ' salmon, and the header row stays unfilled.
            Assert.Equal(Color.LightYellow.ToArgb(), main("A2").Fill.BackgroundColor.ToArgb())
            Assert.Equal(Color.LightYellow.ToArgb(), other("A2").Fill.BackgroundColor.ToArgb())
            Assert.Equal(Color.LightSalmon.ToArgb(), main("A3").Fill.BackgroundColor.ToArgb())
            Assert.Equal(Color.LightSalmon.ToArgb(), other("A3").Fill.BackgroundColor.ToArgb())
            Assert.True(main("A1").Fill.BackgroundColor.IsEmpty)

            ' a key that stands twice in the other table is compared by its first row
            other(2, otherKey).SetValue(other(1, otherKey).Value)
            Using Answer(Of Form)(Sub(d) d.Close(), shown)
                Click(form, "bbiDCompareSimple")
            End Using
            Assert.Empty(shown)
            ' Row 2, the first with that key, is still the one compared, so it stays light yellow.
            Assert.Equal(Color.LightYellow.ToArgb(), other("A2").Fill.BackgroundColor.ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub RestyleGivesTheTablesOfTheSheetTheirFormatBack()
        Using form As MainForm = OpenMainForm()
            Dim table As Data.Table = PutLevelsTable(form)
            Dim ws As Worksheet = Sheet(form)
            ws.Workbook.Styles.Add("Marked").Font.Bold = True
            ' Only the odd-row style changes; the first data row, A2, counts as odd and A3 as
            ' even.
            table.FormatOptions.OddRowStyle.StyleName = "Marked"
            Click(form, "bbiUpdateTableStyles")
            Assert.Equal("Marked", ws("A2").Style.Name)
            Assert.NotEqual("Marked", ws("A3").Style.Name)
        End Using
    End Sub

    <Fact>
    Public Sub ColumnInfoShowsTheAttributeOfTheColumnAndCopiesIt()
        Using form As MainForm = OpenMainForm()
            Dim table As Data.Table = PutLevelsTable(form)
            Sheet(form).Selection = Sheet(form)("B2")
            ' B2 is in the table's second column, so Columns(1) is the one described.
            Click(form, "bbiColumnProperties")
            Dim label As Control = Member(Of Control)(form, "LabelControl2")
            Assert.Equal(table.Columns(1).BoundAttribute.Text, label.Text)
            Assert.True(Member(Of Control)(form, "FlyoutPanel1").Visible)
            ' Control.OnClick is protected, so it is invoked by reflection to click the label,
            ' which copies the attribute's ToString text to the clipboard.
            GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(label, {EventArgs.Empty})
            Assert.Equal(table.Columns(1).BoundAttribute.ToString(), Clipboard.GetText())
        End Using
    End Sub

End Class

''' <summary> Files of MainForm: New, Open, Save, Save As, recent files, the close question. </summary>
Public Class WorkbookFileTests

    <Fact>
    Public Sub SaveAsThenOpenBringsBackValuesFormulasAndTheTablesData()
        ' A new .xlsx path in the temp folder, typed into the save dialog by ChooseFile.
        Dim file As String = Path.Combine(Path.GetTempPath(), "tables-" & Guid.NewGuid().ToString("N") & ".xlsx")
        Using form As MainForm = OpenMainForm()
            Dim headers As String() = PutLevelsTable(form).Columns.Select(Function(c) c.HeaderText).ToArray()
            Dim ws As Worksheet = Sheet(form)
            ws("E1").Value = 5
            ws("E2").Formula = "=E1"
            Using Answer(Of Form)(Sub(d) ChooseFile(d, file))
                Command(form, DevExpress.XtraSpreadsheet.Commands.SpreadsheetCommandId.FileSaveAs)
            End Using
            ' The table binding lives in the workbook's first custom XML part; its text is kept to
            ' compare after reopening.
            Dim part As String = ws.Workbook.CustomXmlParts(0).CustomXmlPartDocument.OuterXml
            ' The saved file is also first in the recent files list.
            Assert.Equal(file, Member(Of ArrayList)(form, "m_MRU")(0))

            Command(form, DevExpress.XtraSpreadsheet.Commands.SpreadsheetCommandId.FileNew)
            ' A new workbook has no custom XML part and no bound table, so what is found after
            ' Open comes from the file.
            Assert.Equal(0, Sheet(form).Workbook.CustomXmlParts.Count)
            Assert.Null(Store("GetTable", Sheet(form)))

            Using Answer(Of Form)(Sub(d) ChooseFile(d, file))
                Command(form, DevExpress.XtraSpreadsheet.Commands.SpreadsheetCommandId.FileOpen)
            End Using
            ' Fetched again, since the sheet held before Open may no longer be the active one.
            ws = Sheet(form)
            Assert.Equal(5.0, ws("E1").Value.NumericValue)
            Assert.Equal("=E1", ws("E2").Formula)
            Assert.Equal("Level 1", ws("A2").Value.ToString())
            Assert.Equal(part, ws.Workbook.CustomXmlParts(0).CustomXmlPartDocument.OuterXml)
            Dim table As Data.Table = CType(Store("GetTable", ws), Data.Table)
            Assert.Equal(headers, table.Columns.Select(Function(c) c.HeaderText).ToArray())
        End Using
        System.IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub ARecentFileOpensAgainAndSaveWritesItInPlace()
        Dim file As String = Path.Combine(Path.GetTempPath(), "tables-" & Guid.NewGuid().ToString("N") & ".xlsx")
        Using form As MainForm = OpenMainForm()
            PutLevelsTable(form)
            Using Answer(Of Form)(Sub(d) ChooseFile(d, file))
                Command(form, DevExpress.XtraSpreadsheet.Commands.SpreadsheetCommandId.FileSaveAs)
            End Using
            Command(form, DevExpress.XtraSpreadsheet.Commands.SpreadsheetCommandId.FileNew)
            ' The recent-file label is found by its Tag, the full path, and clicked through the
            ' protected OnClick.
            Dim label As Control = Member(Of Control)(form, "pcAppMenuFileLabels").Controls.OfType(Of DevExpress.XtraBars.Ribbon.AppMenuFileLabel)().Single(Function(l) CStr(l.Tag) = file)
            GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(label, {EventArgs.Empty})
            Dim ws As Worksheet = Sheet(form)
            Assert.Equal(file, ws.Workbook.Path)
            Assert.NotNull(Store("GetTable", ws))

            ws("E1").Value = 9
            Command(form, DevExpress.XtraSpreadsheet.Commands.SpreadsheetCommandId.FileSave)
            ' Waits up to 5 seconds, pumping messages, until the workbook is no longer marked
            ' modified; a separate Workbook then reads what reached the disk.
            Dim waited As Stopwatch = Stopwatch.StartNew()
            While ws.Workbook.Modified AndAlso waited.ElapsedMilliseconds < 5000
                System.Windows.Forms.Application.DoEvents()
            End While
        End Using
        Dim saved As New Workbook()
        saved.LoadDocument(file)
        Assert.Equal(9.0, saved.Worksheets(0)("E1").Value.NumericValue)
        System.IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub WithAutoSaveOnClosingTheApplicationMenuSavesTheDocumentInPlace()
        Dim file As String = Path.Combine(Path.GetTempPath(), "tables-" & Guid.NewGuid().ToString("N") & ".xlsx")
        ' My.MyProject is internal too; its Application object is used late-bound to turn on
        ' SaveMySettingsOnExit for the close-up handler.
        Dim application As Object = GetType(MainForm).Assembly.GetType("My.MyProject").GetProperty("Application", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        Using form As MainForm = OpenMainForm()
            Using Answer(Of Form)(Sub(d) ChooseFile(d, file))
                Command(form, DevExpress.XtraSpreadsheet.Commands.SpreadsheetCommandId.FileSaveAs)
            End Using
            Sheet(form)("E1").Value = 7
            application.SaveMySettingsOnExit = True
            Try
                ' The menu's private CloseUp handler is called by name with the menu as sender.
                Invoke(form, "appMenu_CloseUp", Member(Of Object)(form, "appMenu"), EventArgs.Empty)
            Finally
                ' The flag is process-wide, so it is turned off even if the call throws.
                application.SaveMySettingsOnExit = False
            End Try
        End Using
        Dim saved As New Workbook()
        saved.LoadDocument(file)
        Assert.Equal(7.0, saved.Worksheets(0)("E1").Value.NumericValue)
        System.IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub RecentFilesKeepTheNewestFirstAndThePinnedOnesAcrossRuns()
        ' The stored list is emptied so the lists below start from nothing.
        Settings("RecentFileList") = ""
        Dim recent As New Utils.MRUArrayList(New Panel(), Nothing, Nothing)
        For i As Integer = 1 To 10
            recent.InsertElement("f" & i & ".xlsx")
        Next
        Dim labels As Control.ControlCollection = Member(Of Control)(recent, "RibbonControl").Controls
        labels.OfType(Of DevExpress.XtraBars.Ribbon.AppMenuFileLabel)().Single(Function(l) CStr(l.Tag) = "f1.xlsx").Checked = True
        recent.InsertElement("f11.xlsx")
        recent.InsertElement("f5.xlsx")
        ' f11 makes eleven, so the oldest unpinned entry, f2, drops out while pinned f1 stays
        ' last; re-adding f5 moves it to the front instead of adding it twice.
        Dim expected As String() = {"f5.xlsx", "f11.xlsx", "f10.xlsx", "f9.xlsx", "f8.xlsx", "f7.xlsx", "f6.xlsx", "f4.xlsx", "f3.xlsx", "f1.xlsx"}
        Assert.Equal(expected, recent.Cast(Of String)())

        recent.Save()
        Dim again As New Utils.MRUArrayList(New Panel(), Nothing, Nothing)
        ' Init reads what Save stored into a new list, so order and pinning must survive through
        ' the settings.
        again.Init()
        Assert.Equal(expected, again.Cast(Of String)())
        Assert.True(again.GetLabelChecked("f1.xlsx"))
        Assert.False(again.GetLabelChecked("f3.xlsx"))
    End Sub

    <Fact>
    Public Sub ClosingWithUnsavedEditsAsksAndCancelKeepsTheFormOpenYesSaves()
        Dim file As String = Path.Combine(Path.GetTempPath(), "tables-" & Guid.NewGuid().ToString("N") & ".xlsx")
        Using form As MainForm = OpenMainForm()
            Dim control As DevExpress.XtraSpreadsheet.SpreadsheetControl = Member(Of DevExpress.XtraSpreadsheet.SpreadsheetControl)(form, "sscMain")
            ' The user types 7 into A1.
            GetType(Control).GetMethod("OnKeyPress", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, {New KeyPressEventArgs("7"c)})
            control.GetType().GetMethod("CommitEdit", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, Nothing)
            Dim asked As New List(Of String)
            ' Every dialog is noted and answered with Cancel; exactly one, the unsaved-changes
            ' question, may show.
            Using Answer(Of Form)(Sub(d) Press(d, "Cancel"), asked)
                form.Close()
            End Using
            Assert.Single(asked)
            Assert.False(form.IsDisposed)
            Assert.False(System.IO.File.Exists(file))

            ' Yes to the question opens Save As, as the workbook has no file yet, and the path is
            ' typed there.
            Using Answer(Of Form)(Sub(d) If d.Text = "Save As" Then ChooseFile(d, file) Else Press(d, "Yes"))
                form.Close()
            End Using
            Assert.True(form.IsDisposed)
        End Using
        Dim saved As New Workbook()
        saved.LoadDocument(file)
        Assert.Equal(7.0, saved.Worksheets(0)("A1").Value.NumericValue)
        System.IO.File.Delete(file)
    End Sub

End Class

''' <summary> Table presets of MainForm. </summary>
Public Class TablePresetTests

    Private Shared Function Preset(table As Data.Table, name As String, category As String) As ShortcutTable
        ' A table preset is a ShortcutTable with ShortcutTable.ShortcutType as its Type; the
        ' manager looks shortcuts up by name, type and class.
        Dim result As New ShortcutTable With {.Table = table, .Name = name, .Category = category, .Type = ShortcutTable.ShortcutType}
        Return result
    End Function

    <Fact>
    Public Sub PresetsGoThroughTheirXmlWithTablesAndCategories()
        Dim manager As New ShortCutFramework.ShortcutManager()
        Dim headers As String()
        Using form As MainForm = OpenMainForm()
            Dim table As Data.Table = PutLevelsTable(form)
            headers = table.Columns.Select(Function(c) c.HeaderText).ToArray()
            Assert.True(manager.AddShortcut(Preset(table, "Levels", "Datum")))
            Assert.True(manager.AddShortcut(Preset(table, "Plain", "")))
            ' A name already present is refused, here Levels again under another category.
            Assert.False(manager.AddShortcut(Preset(table, "Levels", "Other")))
        End Using
        Dim again As New ShortCutFramework.ShortcutManager()
        Assert.True(again.XMLStringToShortcuts(manager.ShortcutsToXMLString()))
        ' Only non-empty categories are listed; Plain, under the empty category, is found by
        ' asking for the empty category.
        Assert.Equal({"Datum"}, again.GetCategories(ShortcutTable.ShortcutType, False))
        Assert.Equal({"Plain"}, again.GetShortcutsByCategory(ShortcutTable.ShortcutType, GetType(ShortcutTable), "").Select(Function(p) p.Name))
        Dim levels As ShortcutTable = CType(again.GetShortcut("Levels", ShortcutTable.ShortcutType, GetType(ShortcutTable)), ShortcutTable)
        Assert.Equal("Datum", levels.Category)
        Assert.Equal(headers, levels.Table.Columns.Select(Function(c) c.HeaderText).ToArray())
        ' Each column of the rebuilt table points back at that same table.
        Assert.All(levels.Table.Columns, Sub(c) Assert.Same(levels.Table, c.Table))
    End Sub

    <Fact>
    Public Sub AnExportedSetImportsOnlyThePresetsNotYetThere()
        Dim file As String = Path.Combine(Path.GetTempPath(), "presets-" & Guid.NewGuid().ToString("N") & ".xml")
        Dim manager As New ShortCutFramework.ShortcutManager()
        Dim other As New ShortCutFramework.ShortcutManager()
        Using form As MainForm = OpenMainForm()
            Dim table As Data.Table = PutLevelsTable(form)
            manager.AddShortcut(Preset(table, "Levels", "Datum"))
            manager.AddShortcut(Preset(table, "Plain", ""))
            ' other already holds Plain, so of the two exported presets only Levels is new.
            other.AddShortcut(Preset(table, "Plain", ""))
        End Using
        Assert.Equal(ShortCutFramework.ShortcutSource.SourceError.NONE, manager.ExportSources(file))
        Dim imported, total As Integer
        Assert.Equal(ShortCutFramework.ShortcutSource.SourceError.NONE, other.ImportSource(file, imported, total))
        ' imported and total come back by reference: 1 of 2.
        Assert.Equal({1, 2}, {imported, total})
        Assert.Equal("Datum", other.GetShortcut("Levels", ShortcutTable.ShortcutType, GetType(ShortcutTable)).Category)
        System.IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub PresetsAreKeptInTheSettingsFromOneRunToTheNext()
        Dim manager As New ShortCutFramework.ShortcutManager()
        Using form As MainForm = OpenMainForm()
            manager.AddShortcut(Preset(PutLevelsTable(form), "Levels", "Datum"))
        End Using
        Dim stored As Wellalor.RevitAddin.Tables.Configuration.GlobalSettings = CType(Settings("GlobalSettings"), Wellalor.RevitAddin.Tables.Configuration.GlobalSettings)
        ' The presets go into the settings as XML, where the form reads them when it opens.
        stored.TablePresetsXmlString = manager.ShortcutsToXMLString()
        Using form As MainForm = OpenMainForm()
            Assert.Equal(1, Member(Of ShortCutFramework.ShortcutManager)(form, "m_shortcutManager").Count())
            ' Cleared before Close, so the equality below shows the form writes its presets back
            ' when it closes.
            stored.TablePresetsXmlString = Nothing
            form.Close()
        End Using
        Assert.Equal(manager.ShortcutsToXMLString(), stored.TablePresetsXmlString)

        ' also when the start file is gone: its error shows, and the presets still load and are kept
        Dim mode As Wellalor.RevitAddin.Tables.Configuration.StartFileMode = stored.StartFileMode
        stored.StartFileMode = Wellalor.RevitAddin.Tables.Configuration.StartFileMode.DefaultFile
        stored.DefaultStartFilePath = Path.Combine(Path.GetTempPath(), "no such start file.xlsx")
        Dim shown As New List(Of String)
        Try
            ' The Answer is made before the form, so the start-file error shown while opening gets
            ' closed; Using disposes the form first.
            Using closing As IDisposable = Answer(Of Form)(Sub(d) d.Close(), shown), form As MainForm = OpenMainForm()
                Assert.Equal(1, Member(Of ShortCutFramework.ShortcutManager)(form, "m_shortcutManager").Count())
                stored.TablePresetsXmlString = Nothing
                ' back before closing saves the settings, so that the next run starts as before
                stored.StartFileMode = mode
                form.Close()
            End Using
        Finally
            stored.StartFileMode = mode
        End Try
        Assert.Contains(shown, Function(text) text.Contains("no such start file"))
        Assert.Equal(manager.ShortcutsToXMLString(), stored.TablePresetsXmlString)
    End Sub

    <Fact>
    Public Sub ThePresetMenuOffersSavingOnlyOnASheetWithATable()
        Using form As MainForm = OpenMainForm()
            Dim menu As ShortCutDevExpressUI.ShortcutContextMenu = CType(Member(Of DevExpress.XtraBars.BarButtonItem)(form, "bbiShortcuts").DropDownControl, ShortCutDevExpressUI.ShortcutContextMenu)
            Dim saveItem As DevExpress.XtraBars.BarButtonItem = Member(Of DevExpress.XtraBars.BarButtonItem)(menu, "m_barButtonItem_New")
            ' Showing the popup refreshes the items; with no table on the sheet there is nothing
            ' to save as a preset.
            menu.ShowPopup(Point.Empty)
            Assert.False(saveItem.Enabled)
            PutLevelsTable(form)
            menu.ShowPopup(Point.Empty)
            Assert.True(saveItem.Enabled)
        End Using
    End Sub

End Class

''' <summary> Settings, About and Help of MainForm. </summary>
Public Class SettingsTests

    <Fact>
    Public Sub SettingsButtonStoresTheEditedSettings()
        Using form As MainForm = OpenMainForm()
            Dim stored As Wellalor.RevitAddin.Tables.Configuration.GlobalSettings = CType(Settings("GlobalSettings"), Wellalor.RevitAddin.Tables.Configuration.GlobalSettings)
            ' False first, so True afterwards can only come from the dialog.
            stored.IgnoreCellWithFormulaOnUpdate = False
            Using Answer(Of SettingDialog)(Sub(d)
                                               Member(Of CheckBox)(d, "cbIgnoreCellWithFormula").Checked = True
                                               d.DialogResult = DialogResult.OK
                                           End Sub)
                Member(Of SimpleButton)(form, "sbSettings").PerformClick()
            End Using
            ' Reload rereads stored values, so the check shows the dialog's value was saved, not
            ' just set in memory.
            Settings.Reload()
            Assert.True(CType(Settings("GlobalSettings"), Wellalor.RevitAddin.Tables.Configuration.GlobalSettings).IgnoreCellWithFormulaOnUpdate)
        End Using
    End Sub

    <Fact>
    Public Sub AboutShowsTheProductAndItsVersion()
        Using form As MainForm = OpenMainForm()
            Dim shown As New List(Of String)
            Using Answer(Of AboutBox)(Sub(d) d.Close(), shown)
                Click(form, "iAbout")
            End Using
            ' Exactly one dialog opens, and its texts include the assembly version.
            Assert.Contains(GetType(MainForm).Assembly.GetName().Version.ToString(), Assert.Single(shown))
        End Using
    End Sub

End Class
