Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.Spreadsheet
Imports Wellalor.RevitAddin.Tables.Data
Imports Wellalor.RevitAddin.Tables.Dialogs

''' <summary> Tables on the sheet: each job clicked in MainForm on the sample model, then the rules under them. </summary>
Public Class TablesOnSheetTests
    ''' <summary> The used cells of the sheet as text, a line a row, cells split by "|". </summary>
    Private Shared Function Cells(s As Worksheet) As String
        ' GetUsedRange gives the smallest rectangle that holds every filled cell. Rows and columns
        ' are counted from its top-left corner, so the text starts at the first used row, not at
        ' A1.
        Dim used As Range = s.GetUsedRange()
        ' Rows are joined with a bare line feed and cells with "|". A 2-by-3 used range comes out
        ' as "a|b|c" and "d|e|f" on two lines, which is why callers split on CChar(vbLf).
        Return String.Join(vbLf, Enumerable.Range(used.TopRowIndex, used.RowCount).Select(Function(r) String.Join("|", Enumerable.Range(used.LeftColumnIndex, used.ColumnCount).Select(Function(c) s(r, c).Value.ToString()))))
    End Function

    ''' <summary>
    ''' Clicks the ribbon item while a timer answers each dialog it opens; a dialog the answer leaves
    ''' open is noted and cancelled. Returns the notes.
    ''' </summary>
    Private Shared Function Click(form As MainForm, item As String, Optional answer As Action(Of Form) = Nothing) As List(Of String)
        ' The bar item stored on the form under the given name is clicked inside WithDialogs. Any
        ' modal dialog the click opens is then answered by the timer, and the test does not hang
        ' waiting for a user.
        Return WithDialogs(form, Sub() Member(Of DevExpress.XtraBars.BarItem)(form, item).PerformClick(), answer)
    End Function

    ''' <summary>
    ''' Runs work while a WinForms timer watches for dialogs. The timer ticks on the UI thread, and
    ''' a modal ShowDialog keeps pumping messages, so ticks still fire while work is blocked inside
    ''' a dialog. Each tick lets answer act on every other visible form. A form whose DialogResult
    ''' is still None afterwards is noted and cancelled. Tests assert the notes are empty to mean
    ''' every dialog was handled as planned.
    ''' </summary>
    Private Shared Function WithDialogs(form As Form, work As Action, Optional answer As Action(Of Form) = Nothing) As List(Of String)
        ' Notes build up over all ticks, so a form that stays open across several ticks can be
        ' noted more than once.
        Dim shown As New List(Of String)
        ' The 200 ms interval means a dialog is answered a few tenths of a second after it opens.
        ' The Using block disposes the timer once work returns, so no tick reaches forms opened by
        ' the next step.
        Using closer As New Timer With {.Interval = 200}
            AddHandler closer.Tick, Sub()
                                        ' OpenForms is copied with ToList because closing a form
                                        ' changes that collection during the loop. The main form
                                        ' is excluded so it is never cancelled, and hidden forms
                                        ' are skipped.
                                        For Each f As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot form AndAlso x.Visible).ToList()
                                            Try
                                                ' When answer is Nothing, every dialog falls through
                                                ' to the cancel branch and is noted.
                                                If answer IsNot Nothing Then answer(f)
                                            Catch ex As Exception
                                                ' An exception thrown by answer is recorded as a
                                                ' note and not allowed to leave the tick handler, so
                                                ' it fails the test's Assert.Empty and does not
                                                ' break the message loop.
                                                shown.Add("answer: " & ex.Message)
                                            End Try
                                            ' A DialogResult the answer already set, including
                                            ' Cancel, counts as handled and is not noted. Forms
                                            ' the answer skips by returning early land here, so an
                                            ' unexpected message box shows up in the notes.
                                            If f.DialogResult = DialogResult.None Then
                                                shown.Add(f.GetType().Name & ": " & Text(f))
                                                ' Setting DialogResult on a modal form closes it,
                                                ' which returns control to the ShowDialog call
                                                ' inside work.
                                                f.DialogResult = DialogResult.Cancel
                                            End If
                                        Next
                                    End Sub
            ' The timer is started before work so it is already running when work blocks in a
            ' modal dialog.
            closer.Start()
            work()
        End Using
        ' The notes are returned only after the timer has been disposed, so the list can no longer
        ' change.
        Return shown
    End Function

    ''' <summary> As the user does it: a new table of the walls' Mark and height at A1. </summary>
    Private Shared Function NewWallTable(form As MainForm) As List(Of String)
        ' Later tests rely on this layout: row 0 holds the headers, rows 1 to 5 hold walls 22 to
        ' 26, column 0 is Mark, column 1 is the height and column 2 is the hidden UniqueId key.
        Return Click(form, "bbiNewInstanceSchedule", NewTableAnswer({"Walls"}, {"Mark", "Wall User Height"}))
    End Function

    Private Shared Function Document(form As MainForm) As Document
        ' Assertions read the same Document instance the form edits, not a reopened copy.
        Return Member(Of Document)(form, "m_Doc")
    End Function

    Private Shared Function Mark(doc As Document, id As Integer) As String
        ' The built-in mark parameter is read as a string. This is how the tests check what a
        ' write-back actually put into the model.
        Return doc.GetElement(New ElementId(id)).get_Parameter(BuiltInParameter.ALL_MODEL_MARK).AsString()
    End Function

    <Fact>
    Public Sub NewInstanceTableFromCategoriesPutsOneRowPerElementOnTheSheet()
        Using form As MainForm = OpenMainForm()
            ' An empty note list means the new-table dialogs were all answered and nothing else
            ' popped up.
            Assert.Empty(NewWallTable(form))

            ' one row per wall, one column per chosen attribute, and the hidden key column with each wall's unique id
            Dim doc As Document = Document(form)
            ' The expected text is the header line followed by one line per id from 22 to 26. Each
            ' line holds that wall's mark, the height 3.05 (10 ft shown in the model's metres) and
            ' its UniqueId. The rows therefore appear in id order.
            Assert.Equal("Mark|Wall User Height|UniqueId" & String.Concat(Enumerable.Range(22, 5).Select(Function(id) vbLf & Mark(doc, id) & "|3.05|" & doc.GetElement(New ElementId(id)).UniqueId)), Cells(Sheet(form)))
            ' Column index 2 holds the key. It must be hidden on the sheet while it still carries
            ' the ids.
            Assert.False(Sheet(form).Columns(2).Visible)
            ' The object connected to the sheet must be a Table and not another connected kind.
            Assert.IsType(Of Table)(Store("GetTable", Sheet(form)))
        End Using
    End Sub

    <Fact>
    Public Sub RefreshShowsValuesChangedInTheModel()
        Using form As MainForm = OpenMainForm()
            NewWallTable(form)
            ' Revit only allows parameter changes inside a started transaction. The edit is
            ' committed before the refresh reads it.
            Using t As New Transaction(Document(form), "edit")
                t.Start()
                Document(form).GetElement(New ElementId(23)).get_Parameter(BuiltInParameter.ALL_MODEL_MARK).Set("changed")
                t.Commit()
            End Using
            ' also with every column of the table hidden in the sheet
            Sheet(form).Columns(0).Visible = False
            Sheet(form).Columns(1).Visible = False

            Assert.Empty(Click(form, "bbiRefreshCurrentSheet"))

            ' Row 2 is wall 23 because the rows run in id order from 22.
            Assert.Equal("changed", Sheet(form)(2, 0).Value.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub RefreshKeepsOneRowPerElementWhereTheRowsFieldsAreEmpty()
        Using form As MainForm = OpenMainForm()
            ' Lining 90 has no type comments: its row holds only its key.
            Click(form, "bbiNewTypeSchedule", NewTableAnswer({"Walls"}, {"Type Comments"}))

            Assert.Empty(Click(form, "bbiRefreshCurrentSheet"))

            ' Three lines are expected: the header plus one row for each of the two wall types.
            ' The Lining 90 row, which holds only its key, must survive the refresh.
            Assert.Equal(3, Cells(Sheet(form)).Split(CChar(vbLf)).Length)
        End Using
    End Sub

    <Fact>
    Public Sub WriteBackPutsEditedCellsIntoTheElementsAndTheSavedModel()
        Using form As MainForm = OpenMainForm()
            NewWallTable(form)
            ' Row 1, column 0 is the Mark cell of wall 22.
            Sheet(form)(1, 0).SetValue("edited")
            ' Row 2, column 1 is the height of wall 23, entered in metres.
            Sheet(form)(2, 1).SetValue(6.1)

            Assert.Empty(Click(form, "bbiApplyChangesInCurrentSheet"))

            Dim doc As Document = Document(form)
            Assert.Equal("edited", Mark(doc, 22))
            ' Revit keeps lengths in feet, so 6.1 m is expected as 6.1 / 0.3048, about 20.0131 ft,
            ' compared to six decimal places.
            Assert.Equal(6.1 / 0.3048, doc.GetElement(New ElementId(23)).get_Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble(), 6)
            ' Saving and reopening through a new Application proves the edit reached the file and
            ' not only the open document.
            Dim saved As String = Path.GetTempFileName()
            doc.SaveAs(saved)
            Assert.Equal("edited", Mark(New Autodesk.Revit.ApplicationServices.Application().OpenDocumentFile(saved), 22))
        End Using
    End Sub

    <Fact>
    Public Sub EditTableRewritesTheSheetWithTheChosenFieldsAndKeepsTheRowsJoined()
        Using form As MainForm = OpenMainForm()
            ' The fields are chosen height first, so Mark starts in column 1. The edit can then
            ' show a column moving left.
            Click(form, "bbiNewInstanceSchedule", NewTableAnswer({"Walls"}, {"Wall User Height", "Mark"}))
            ' A cell inside the table is selected because the edit command works on the table
            ' under the selection.
            Sheet(form).Selection = Sheet(form)(2, 0)

            ' Wall User Height is removed, so the Mark column moves one place left.
            Assert.Empty(Click(form, "bbiEditSchedule", Sub(f)
                                                            ' Other forms are left alone here. They fall to
                                                            ' WithDialogs, which notes them and fails
                                                            ' Assert.Empty.
                                                            If TypeOf f IsNot TableEditDialog Then Return
                                                            ' The dialog's list of fields already chosen is read
                                                            ' to find the height attribute to remove.
                                                            Dim chosen As IEnumerable(Of ObjectAttribute) = Member(Of IEnumerable(Of ObjectAttribute))(f, "listSortGroupAttributes")
                                                            Dim height As ObjectAttribute = chosen.FirstOrDefault(Function(a) a.Name = "Wall User Height")
                                                            ' Removed already: the dialog refused OK and stays open, so it is closed.
                                                            If height Is Nothing Then f.DialogResult = DialogResult.Cancel : f.Close() : Return
                                                            Invoke(f, "RemoveSelectedField", height)
                                                            ' After the height is removed, the shared answer
                                                            ' adds Elem Level and finishes the dialog the same
                                                            ' way the new-table answers do.
                                                            NewTableAnswer({}, {"Elem Level"})(f)
                                                        End Sub))

            ' The columns it leaves are removed, and the key column moves left beside the others, so the rows still write into their elements.
            Assert.StartsWith("Mark|Elem Level|UniqueId" & vbLf & "W1|Level 1|", Cells(Sheet(form)))
            ' Writing to row 1 after the columns moved shows that the key column still pairs each
            ' row with wall 22.
            Sheet(form)(1, 0).SetValue("edited")
            Assert.Empty(Click(form, "bbiApplyChangesInCurrentSheet"))
            Assert.Equal("edited", Mark(Document(form), 22))
        End Using
    End Sub

    <Fact>
    Public Sub OpeningOneTablesEditDialogLeavesAnotherTablesColumnsAsTheyAre()
        Using form As MainForm = OpenMainForm()
            Click(form, "bbiNewTypeSchedule", NewTableAnswer({"Walls"}, {"Type Comments"}))
            ' The types sheet is kept so the test can return to it after working on a second
            ' sheet.
            Dim types As Worksheet = Sheet(form)
            Sheet(form).Workbook.Worksheets.ActiveWorksheet = Sheet(form).Workbook.Worksheets.Add()
            NewWallTable(form)

            ' The edit dialog is opened for the walls table on the active sheet and cancelled. The
            ' answer sets Cancel itself, so it is not noted.
            Assert.Empty(Click(form, "bbiEditSchedule", Sub(f) f.DialogResult = DialogResult.Cancel))

            Sheet(form).Workbook.Worksheets.ActiveWorksheet = types
            Assert.Empty(Click(form, "bbiRefreshCurrentSheet"))
            ' The types table still shows a type comment after refreshing. Opening the other
            ' table's edit dialog therefore did not change this table's columns.
            Assert.Contains("load bearing", Cells(types))
        End Using
    End Sub

    <Fact>
    Public Sub ACalculationAttributeAddedThroughTheEditDialogsBarBecomesAFormulaColumn()
        Using form As MainForm = OpenMainForm()
            NewWallTable(form)
            ' Inside this Using block, a calculation dialog gets the name "Copy" and the formula
            ' "=[Mark]" and is confirmed with its own OK button.
            Using calculation As IDisposable = Answer(Of Wellalor.RevitAddin.Tables.CalculationAttributeEditDialog)(Sub(calc)
                                                                                                                    Member(Of Control)(calc, "beName").Text = "Copy"
                                                                                                                    Member(Of Control)(calc, "beFormula").Text = "=[Mark]"
                                                                                                                    Member(Of Button)(calc, "kbtOK").PerformClick()
                                                                                                                End Sub),
                  edit As IDisposable = Answer(Of TableEditDialog)(Sub(d)
                                                                       ' The bars sit behind the dialog's first row; the top edge of their row shows above it.
                                                                       Try
                                                                           ' The point is 2 pixels below the dialog's top edge,
                                                                           ' in the dialog's client coordinates, where the
                                                                           ' bars' row shows above the first row.
                                                                           Dim at As New System.Drawing.Point(20, 2)
                                                                           Dim dock As Control = d.GetChildAtPoint(at)
                                                                           ' The same point is converted through screen
                                                                           ' coordinates into the dock's client space to find
                                                                           ' the ToolStrip under it. GetChildAtPoint expects
                                                                           ' coordinates relative to the control it is called
                                                                           ' on.
                                                                           Dim strip As ToolStrip = CType(dock.GetChildAtPoint(dock.PointToClient(d.PointToScreen(at))), ToolStrip)
                                                                           ' The item under that point is clicked, which leads
                                                                           ' to the calculation dialog handled by the answer
                                                                           ' above.
                                                                           strip.GetItemAt(strip.PointToClient(d.PointToScreen(at))).PerformClick()
                                                                       Finally
                                                                           ' OK is set in Finally so the edit dialog closes
                                                                           ' even if the lookup fails, for example when no
                                                                           ' control lies under the point or the cast throws.
                                                                           d.DialogResult = DialogResult.OK
                                                                       End Try
                                                                   End Sub)
                MainFormDriver.Click(form, "bbiEditSchedule")
            End Using

            Dim s As Worksheet = Sheet(form)
            ' The table now has four columns: Mark, height, UniqueId and Copy. The Copy column is
            ' found by its header among the first four.
            Dim copy As Integer = Enumerable.Range(0, 4).First(Function(c) s(0, c).Value.ToString() = "Copy")
            ' [Mark] becomes a same-row reference. Sheet row index 2 is row 3 and Mark sits in
            ' column A, so the formula reads =A3.
            Assert.Equal("=A3", s(2, copy).Formula)
            ' The formula's value is W2, the mark of wall 23 in that row.
            Assert.Equal("W2", s(2, copy).Value.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub DoubleClickingAFieldBesideAnotherTokenJoinsThemWithTheTextConnector()
        Using form As MainForm = OpenMainForm()
            Dim doc As Document = Document(form)
            ' The dialog is built directly with two wall attributes. Show and DoEvents let the
            ' grid lay out its rows before cell rectangles are asked for.
            Using calc As New Wellalor.RevitAddin.Tables.CalculationAttributeEditDialog(Nothing, New List(Of ObjectAttribute) From {WallAttribute(doc, "Mark"), WallAttribute(doc, "Wall User Height")})
                calc.Show()
                System.Windows.Forms.Application.DoEvents()
                Dim formula As TextBoxBase = Member(Of TextBoxBase)(calc, "beFormula")
                Dim grid As DataGridView = Member(Of DataGridView)(calc, "gcAttributes")
                ' Column 0, row 1 is the second attribute in the list, Wall User Height.
                Dim cell As System.Drawing.Rectangle = grid.GetCellDisplayRectangle(0, 1, False)
                ' Caret 6 is the end of "[Mark]" (six characters) and caret 0 is its start. The
                ' text is reset on each pass.
                For Each caret As Integer In {6, 0}
                    formula.Text = "[Mark]"
                    formula.SelectionStart = caret
                    ' The handler is called with empty event args, so the real cursor is placed
                    ' over the middle of that grid row for it to find the row.
                    Cursor.Position = grid.PointToScreen(New System.Drawing.Point(cell.X + 5, cell.Y + cell.Height \ 2))
                    Invoke(grid, "OnDoubleClick", EventArgs.Empty)
                    ' With the caret at the end, the field is joined after the existing token.
                    ' With the caret at the start, it is joined before it. In both cases " & "
                    ' goes between the two.
                    Assert.Equal(If(caret = 0, "[Wall User Height] & [Mark]", "[Mark] & [Wall User Height]"), formula.Text)
                Next
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SingleFieldShowsTheProjectInformationValueInItsCell()
        Using form As MainForm = OpenMainForm()
            Dim doc As Document = Document(form)
            ' The handler's attribute list also holds document properties whose names the code keeps hidden, so the field is made as the handler makes it.
            Dim number As ObjectAttribute = ElementCollection.GetAvailableAttributes(doc.ProjectInformation, AttributeSource.ProjectInfo, False).First(Function(a) a.Name = "Number")
            ' Row 1, column 4 is cell E2, outside any table.
            Sheet(form).Selection = Sheet(form)(1, 4)

            Store("AddSingleField", Sheet(form), New SingleField(doc, number))

            ' The project information value is written into the selected cell.
            Assert.Equal("2026-001", Sheet(form)(1, 4).Value.ToString())
            ' The cell is linked to the SingleField, so a later refresh can find what feeds it.
            Assert.IsType(Of SingleField)(Store("FindConnectedObject", Sheet(form).Workbook, Sheet(form)(1, 4)))
        End Using
    End Sub

    <Fact>
    Public Sub DeleteTakesTheTableOffTheSheetAfterTheQuestion()
        Using form As MainForm = OpenMainForm()
            NewWallTable(form)
            ' Any cell inside the table selects it for deletion. Row 3 belongs to wall 24.
            Sheet(form).Selection = Sheet(form)(3, 1)

            ' Yes answers the confirmation question. A question answered any other way would leave
            ' the table in place.
            Assert.Empty(Click(form, "bbiDeleteSchedule", Sub(f) f.DialogResult = DialogResult.Yes))

            ' After deletion, no table is connected to the sheet any longer.
            Assert.Null(Store("GetTable", Sheet(form)))
            ' The table's cells are emptied too, not just disconnected.
            Assert.True(Sheet(form)(1, 0).Value.IsEmpty)
        End Using
    End Sub

    Private Shared Function WallAttribute(doc As Document, name As String) As ObjectAttribute
        ' The attributes are taken from wall 22 as element attributes. FirstOrDefault returns
        ' Nothing for an unknown name, so a misspelt name fails only where the attribute is used.
        Return ElementCollection.GetAvailableAttributes(doc.GetElement(New ElementId(22)), AttributeSource.Element, False).FirstOrDefault(Function(a) a.Name = name)
    End Function

    <Fact>
    Public Sub ObjectAttributesReadAndWriteEachStorageTypeInDisplayUnits()
        Using form As MainForm = OpenMainForm()
            Dim doc As Document = Document(form)
            Dim wall As Element = doc.GetElement(New ElementId(22))
            Dim level As Element = doc.GetElement(New ElementId(12))
            ' Element 12 is the level named "Level 2", and its story flag serves as the yes/no
            ' case.
            Dim storey As ObjectAttribute = ElementCollection.GetAvailableAttributes(level, AttributeSource.Element, False).First(Function(a) a.Name = "Level Is Building Story")

            ' string, length in the model's metres (10 ft), element id as the element's name, yes/no as Boolean
            Assert.Equal("W1", WallAttribute(doc, "Mark").GetValue(wall))
            Assert.Equal(3.05, CDbl(WallAttribute(doc, "Wall User Height").GetValue(wall)), 6)
            ' An element-id parameter reads as the referenced element's name. Here the created
            ' phase reads as "Existing".
            Assert.Equal("Existing", WallAttribute(doc, "Phase Created").GetValue(wall))
            Assert.Equal(True, storey.GetValue(level))
            Using t As New Transaction(doc, "set")
                t.Start()
                ' SetValue returns True when the value was written.
                Assert.True(WallAttribute(doc, "Mark").SetValue(wall, "M"))
                Assert.True(WallAttribute(doc, "Wall User Height").SetValue(wall, 6.1))
                Assert.True(WallAttribute(doc, "Phase Created").SetValue(wall, "New Construction"))
                ' a cleared cell leaves a yes/no unchanged and is no number for a length
                Assert.False(storey.SetValue(level, Nothing))
                ' Nothing for a length throws, since there is no number to convert.
                Assert.Throws(Of Wellalor.RevitAddin.Tables.Exceptions.InvalidArgumentException)(Function() WallAttribute(doc, "Wall User Height").SetValue(wall, Nothing))
                Assert.True(storey.SetValue(level, False))
                ' a cut fill colour is an override of the element in the active view
                Assert.True(SpecialParameter.Create(SpecialParameterType.Graphic_CutFillColor).SetValue(wall, System.Drawing.Color.Red))
                ' The changes are committed before the model values are read back.
                t.Commit()
            End Using

            Assert.Equal("M", Mark(doc, 22))
            Assert.Equal(6.1 / 0.3048, wall.get_Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble(), 6)
            ' Phase id 3 is "New Construction". Wall 22 started on phase 2, "Existing", as the
            ' picking test shows.
            Assert.Equal(3, wall.CreatedPhaseId.IntegerValue)
            ' False is stored as 0 in the integer-backed yes/no parameter.
            Assert.Equal(0, level.get_Parameter(BuiltInParameter.LEVEL_IS_BUILDING_STORY).AsInteger())
            ' The red channel of the override colour must be 255, so the override reached the
            ' view.
            Assert.Equal(255, doc.ActiveView.GetElementOverrides(wall.Id).CutForegroundPatternColor.Red)
        End Using
    End Sub

    <Fact>
    Public Sub PickListsOfATypeOrALevelParameterHoldTheModelsTypesOrLevels()
        Using form As MainForm = OpenMainForm()
            Dim doc As Document = Document(form)
            Dim type As ElementParameter = CType(WallAttribute(doc, "Elem Type"), ElementParameter)
            ' A built-in parameter given by its numeric value is wrapped as a text element
            ' parameter. Its pick list must still resolve to levels.
            Dim level As ElementParameter = InternParameter.Create(CType(-1001107, BuiltInParameter), ParameterType.Text, AttributeSource.Element, False)

            ' The ids are sorted before comparing, so the order GetSelectionList returns does not
            ' matter. Types 20 and 21 are the model's two wall types.
            Assert.Equal({20, 21}, type.GetSelectionList(doc, BuiltInCategory.OST_Walls).Select(Function(e) e.Id.IntegerValue).OrderBy(Function(i) i))
            ' Elements 11 and 12 are the two levels.
            Assert.Equal({11, 12}, level.GetSelectionList(doc, BuiltInCategory.OST_Walls).Select(Function(e) e.Id.IntegerValue).OrderBy(Function(i) i))
        End Using
    End Sub

    <Fact>
    Public Sub ASecondWallsTableOffersTheSameFieldsAsTheFirst()
        Using form As MainForm = OpenMainForm()
            Dim offered As New List(Of String())
            For Each table As Integer In {1, 2}
                ' Each table goes on a fresh active sheet, so the second new-table command does
                ' not touch the first table.
                Sheet(form).Workbook.Worksheets.ActiveWorksheet = Sheet(form).Workbook.Worksheets.Add()
                Click(form, "bbiNewInstanceSchedule", Sub(f)
                                                          ' Each offered field is recorded as its source plus
                                                          ' its text. A field whose source changed between the
                                                          ' two dialogs then makes the lists differ.
                                                          If TypeOf f Is TableEditDialog Then offered.Add(Member(Of IEnumerable(Of ObjectAttribute))(f, "listAvailableAttributes").Select(Function(a) a.Source.ToString() & " " & a.ToString()).ToArray())
                                                          NewTableAnswer({"Walls"}, {"Mark"})(f)
                                                      End Sub)
            Next

            ' the second list is made of clones of the category's own fields, a class property's type included
            Assert.Equal(offered(0), offered(1))
        End Using
    End Sub

    <Fact>
    Public Sub ElementFilterDataAndAttributeFiltersChooseTheRows()
        Using form As MainForm = OpenMainForm()
            Dim doc As Document = Document(form)
            ' With the flag set to False, the collection yields the five walls 22 to 26.
            Dim walls As ElementCollection = ElementCollection.Create(New List(Of BuiltInCategory) From {BuiltInCategory.OST_Walls}, False)
            Assert.Equal(5, walls.GetData().Count)
            ' The same category with the flag set to True yields two items.
            Assert.Equal(2, ElementCollection.Create(New List(Of BuiltInCategory) From {BuiltInCategory.OST_Walls}, True).GetData().Count)

            walls.AttributeFilters.Add(AttributeFilter.Create(WallAttribute(doc, "Mark"), AttributeFilterType.Equal, "W2"))
            ' Only wall 23 has the mark W2, so the filter leaves exactly that element.
            Assert.Equal(23, Assert.IsAssignableFrom(Of Element)(Assert.Single(walls.GetData())).Id.IntegerValue)
            walls.AttributeFilters(0).Inverted = True
            ' Inverting the same filter keeps the other four walls.
            Assert.Equal(4, walls.GetData().Count)
            walls.AttributeFilters(0) = AttributeFilter.Create(WallAttribute(doc, "Wall User Height"), AttributeFilterType.Less, 3.0)
            ' Every wall is 3.05 m high, so "less than 3.0" leaves nothing.
            Assert.Empty(walls.GetData())

            ' the value must have the attribute's type
            Assert.ThrowsAny(Of Exception)(Function() AttributeFilter.Create(WallAttribute(doc, "Wall User Height"), AttributeFilterType.Less, 3))
        End Using
    End Sub

    Private Shared Function FirstTwoColumns(s As Worksheet) As String
        ' The header line is dropped. The first two cells of each row are joined by "|", and rows
        ' by a space, so two rows read "Level 1|W1 Level 2|W2".
        Return String.Join(" ", Cells(s).Split(CChar(vbLf)).Skip(1).Select(Function(l) String.Join("|", l.Split("|"c).Take(2))))
    End Function

    <Fact>
    Public Sub SortingAndGroupingOrderAndCombineTheRows()
        Using form As MainForm = OpenMainForm()
            Dim doc As Document = Document(form)
            Click(form, "bbiNewInstanceSchedule", NewTableAnswer({"Walls"}, {"Elem Level", "Mark"}))
            Dim table As Table = CType(Store("GetTable", Sheet(form)), Table)
            ' The sort column is Mark, column 1. It is only sorted, not grouped.
            table.SortGroupColumns.Add(New SortGroupColumn(table.Columns(1)) With {.IsGrouped = False})
            table.LoadData()
            ' With no SortOrder set, the rows come out W5 down to W1, so a new sort column orders
            ' them descending.
            Assert.Equal("Level 2|W5 Level 1|W4 Level 1|W3 Level 1|W2 Level 1|W1", FirstTwoColumns(Sheet(form)))
            table.SortGroupColumns.Clear()
            ' The sort list is cleared first. Otherwise the Mark sort would stay ahead of the
            ' level sort.
            table.SortGroupColumns.Add(New SortGroupColumn(table.Columns(0)) With {.SortOrder = SortingOrder.Ascending})
            table.IsItemized = False
            ' With itemizing off, the rows of a level merge into one, and the Mark column shows
            ' how many rows were merged.
            table.Columns(1).CalculationType = CalculationType.Count
            table.LoadData()
            ' a row per level, the Mark column counting the walls of the level
            Assert.Equal("Level 1|4 Level 2|1", FirstTwoColumns(Sheet(form)))
        End Using
    End Sub

    <Fact>
    Public Sub WriteBackSkipsReadOnlyAttributesAndWritesAFormulasValue()
        Using form As MainForm = OpenMainForm()
            Dim doc As Document = Document(form)
            Click(form, "bbiNewInstanceSchedule", NewTableAnswer({"Walls"}, {"Mark", "Elem Level"}))
            Dim s As Worksheet = Sheet(form)
            ' G1 lies outside the table. It holds the value that the formula in the Mark cell
            ' pulls in.
            s(0, 6).SetValue("F1")
            ' The Mark cell of wall 22 becomes a formula. Write-back must store the formula's
            ' result, F1, not its text.
            s(1, 0).Formula = "=G1"
            ' A level is typed into the Elem Level cell of wall 22. That attribute is read-only,
            ' so write-back must skip it.
            s(1, 1).SetValue("Level 2")

            Assert.Empty(Click(form, "bbiApplyChangesInCurrentSheet"))

            Assert.Equal("F1", Mark(doc, 22))
            ' Wall 22 stays on level 11, "Level 1", because the read-only column was skipped.
            Assert.Equal(11, doc.GetElement(New ElementId(22)).LevelId.IntegerValue)

            ' a refresh keeps the user's formula when the settings say so, and shows the model's value elsewhere
            Dim settings As Object = GetType(MainForm).Assembly.GetType("My.MySettings").GetProperty("Default").GetValue(Nothing)
            Dim globals As Wellalor.RevitAddin.Tables.Configuration.GlobalSettings = Member(Of Wellalor.RevitAddin.Tables.Configuration.GlobalSettings)(settings, "GlobalSettings")
            ' The flag is restored in Finally, so later tests run with formulas overwritten as
            ' usual.
            globals.IgnoreCellWithFormulaOnUpdate = True
            Try
                ' FromLTRB(0, 0, 1, 5) selects columns A to B and rows 1 to 6: the header and all
                ' five walls.
                s.Selection = s.Range.FromLTRB(0, 0, 1, 5)
                Assert.Empty(Click(form, "bbiPMRefreshSelectedColumns"))
            Finally
                globals.IgnoreCellWithFormulaOnUpdate = False
            End Try
            ' The user's formula survives the refresh while the flag is on.
            Assert.Equal("=G1", s(1, 0).Formula)
            ' The typed level is replaced by the model's value, since that cell held no formula.
            Assert.Equal("Level 1", s(1, 1).Value.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub TheWorkbookKeepsItsTablesEncryptedInItsCustomXmlPart()
        ' The extension is appended so SaveDocument writes a file ending in .xlsx.
        Dim saved As String = Path.GetTempFileName() & ".xlsx"
        Using form As MainForm = OpenMainForm()
            NewWallTable(form)
            Member(Of DevExpress.XtraSpreadsheet.SpreadsheetControl)(form, "sscMain").SaveDocument(saved, DocumentFormat.Xlsx)
            ' The first custom XML part carries the workbook's tables.
            Dim xml As String = Sheet(form).Workbook.CustomXmlParts(0).CustomXmlPartDocument.InnerXml
            ' A field name in plain text would show the tables are stored unencrypted.
            Assert.DoesNotContain("Wall User Height", xml)
        End Using
        ' A fresh form loads the saved file, so nothing can come from the first form's memory.
        Using form As MainForm = OpenMainForm()
            Dim control As DevExpress.XtraSpreadsheet.SpreadsheetControl = Member(Of DevExpress.XtraSpreadsheet.SpreadsheetControl)(form, "sscMain")
            control.LoadDocument(saved, DocumentFormat.Xlsx)
            ' The tables are rebuilt from the workbook's custom XML, using the loaded document and
            ' the form's UIDocument.
            Store("LoadFromCustomXml", control.Document, Member(Of Object)(form, "m_uiDoc"))
            Dim table As Table = Assert.IsType(Of Table)(Store("GetTable", Sheet(form)))

            ' The columns are restored in their original order, with the key column last.
            Assert.Equal({"Mark", "Wall User Height", "UniqueId"}, table.Columns.Select(Function(c) c.BoundAttribute.Name))
            Assert.Empty(Click(form, "bbiRefreshCurrentSheet"))
            ' A refresh after loading fills the Mark cell of wall 22 again.
            Assert.Equal("W1", Sheet(form)(1, 0).Value.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub RenameGivesTheSelectedRowsElementsTheNamesInTheirCellsAndRefusesATakenOrEmptyName()
        Using form As MainForm = OpenMainForm()
            Click(form, "bbiNewInstanceSchedule", NewTableAnswer({"Levels"}, {"Level Name"}))
            Dim s As Worksheet = Sheet(form)
            ' Both level rows get the same name. Levels keep unique names, so only the first
            ' rename can succeed.
            s(1, 0).SetValue("Ground")
            s(2, 0).SetValue("Ground")
            ' A2:A3 is selected, covering levels 11 and 12.
            s.Selection = s.Range.FromLTRB(0, 1, 0, 2)

            ' Levels keep unique names: the second row's rename is refused and the handler says so.
            Dim shown As List(Of String) = Click(form, "bbiRenameElements")

            Assert.Equal("Ground", Document(form).GetElement(New ElementId(11)).Name)
            Assert.Equal("Level 2", Document(form).GetElement(New ElementId(12)).Name)
            ' The refusal shows exactly one message box. The click's answer is Nothing, so
            ' WithDialogs notes the box and cancels it.
            Assert.Single(shown, Function(n) n.StartsWith("MessageBoxForm: "))

            ' An empty name is refused the same way.
            System.Windows.Forms.Application.DoEvents()
            s(2, 0).SetValue("")
            s.Selection = s(2, 0)
            ' Only row 2, now empty, is selected, so level 11 keeps the name it got above.
            shown = Click(form, "bbiRenameElements")

            Assert.Equal("Level 2", Document(form).GetElement(New ElementId(12)).Name)
            Assert.Single(shown, Function(n) n.StartsWith("MessageBoxForm: "))
        End Using
    End Sub

    <Fact>
    Public Sub DeleteElementsRemovesTheSelectedRowsElementsAfterTheLog()
        Using form As MainForm = OpenMainForm()
            NewWallTable(form)
            ' Rows 2 to 3 in columns A to B are the rows of walls 23 and 24.
            Sheet(form).Selection = Sheet(form).Range.FromLTRB(0, 2, 1, 3)
            Dim log As String = Nothing

            ' Yes on the log form confirms the deletion. The log's text is kept so the assertion
            ' can read it.
            Assert.Empty(Click(form, "bbiDeleteElements", Sub(f)
                                                               If TypeOf f IsNot Wellalor.RevitAddin.Tables.FormLogging Then Return
                                                               log = Text(f)
                                                               f.DialogResult = DialogResult.Yes
                                                           End Sub))
            System.Windows.Forms.Application.DoEvents()

            Assert.Contains("2", log)
            ' Both selected walls are gone from the document.
            Assert.Null(Document(form).GetElement(New ElementId(23)))
            Assert.Null(Document(form).GetElement(New ElementId(24)))
            ' Wall 22 was not selected and stays.
            Assert.NotNull(Document(form).GetElement(New ElementId(22)))
        End Using
    End Sub

    <Fact>
    Public Sub TheDeleteLogNestsTheDependentsUnderTheElementThatTakesThemAlong()
        Using form As MainForm = OpenMainForm()
            NewWallTable(form)
            ' Only the row of wall 22 is selected. Its dependents should appear under it in the
            ' log.
            Sheet(form).Selection = Sheet(form)(1, 0)
            Dim tree As TreeView = Nothing

            Click(form, "bbiDeleteElements", Sub(f)
                                                 If TypeOf f IsNot Wellalor.RevitAddin.Tables.FormLogging Then Return
                                                 tree = Member(Of TreeView)(f, "TreeListDeleteLog")
                                                 ' Cancel closes the log without deleting anything.
                                                 ' The answer set it, so it is not noted.
                                                 f.DialogResult = DialogResult.Cancel
                                             End Sub)

            ' wall 22 hosts door 33, which carries tag 77
            Assert.Equal(1, tree.Nodes.Count)
            ' The node's Tag holds the log item, and its Row carries the element id 22.
            Assert.Equal(22, Member(Of Wellalor.RevitAddin.Tables.DeletingLogItem)(tree.Nodes(0).Tag, "Row").ID)
            ' with no columns a node shows its row's values
            Assert.Contains(" | Walls | ", tree.Nodes(0).Text)
            Assert.Contains(" | 22 | ", tree.Nodes(0).Text)
            ' Both dependents are nested directly under the wall node.
            Assert.Equal(2, tree.Nodes(0).Nodes.Count)
        End Using
    End Sub

    <Fact>
    Public Sub SelectInRevitSelectsAndShowsTheSelectedRowsElements()
        Using form As MainForm = OpenMainForm()
            NewWallTable(form)
            ' FromLTRB(1, 1, 1, 2) is B2:B3, the rows of walls 22 and 23.
            Sheet(form).Selection = Sheet(form).Range.FromLTRB(1, 1, 1, 2)

            Assert.Empty(Click(form, "bbiSelectInRevit"))

            Dim uiDoc As UIDocument = Member(Of UIDocument)(form, "m_uiDoc")
            ' Both elements must be in the Revit selection.
            Assert.Equal({22, 23}, uiDoc.Selection.GetElementIds().Select(Function(id) id.IntegerValue).OrderBy(Function(i) i))
            ' Both elements must also be the ones shown in the view.
            Assert.Equal({22, 23}, uiDoc.ShownElementIds.Select(Function(id) id.IntegerValue).OrderBy(Function(i) i))
        End Using
    End Sub

    <Fact>
    Public Sub PreviewSelectsTheRowsElementAndZoomsItsViewToTheElementWithAMargin()
        Using form As MainForm = OpenMainForm()
            NewWallTable(form)
            ' Row 2 is the row of wall 23.
            Sheet(form).Selection = Sheet(form)(2, 0)

            Assert.Empty(Click(form, "bbiPreview"))

            Dim preview As ElementPreview = Member(Of ElementPreview)(form, "ePreview")
            Dim box As BoundingBoxXYZ = Document(form).GetElement(New ElementId(23)).BoundingBox(preview.RevitView)
            ' The zoom corners come from the view of the control hosted inside the preview.
            Dim corners As IList(Of XYZ) = Member(Of PreviewControl)(Member(Of Object)(preview, "ehElementPreviewHost"), "Child").UIView.GetZoomCorners()
            Assert.True(preview.Visible)
            ' The previewed element is also selected in Revit.
            Assert.Equal({23}, Member(Of UIDocument)(form, "m_uiDoc").Selection.GetElementIds().Select(Function(id) id.IntegerValue))
            ' Each corner extends past the box by half its size. A box from 0 to 4 is zoomed to -2
            ' to 6, twice its extent.
            Assert.True(corners(0).IsAlmostEqualTo(box.Min - (box.Max - box.Min) / 2) AndAlso corners(1).IsAlmostEqualTo(box.Max + (box.Max - box.Min) / 2))
        End Using
    End Sub

    <Fact>
    Public Sub ResetGraphicOverridesClearsThoseOfTheSelectedRowsElementsInTheActiveView()
        Using form As MainForm = OpenMainForm()
            Dim doc As Document = Document(form)
            ' Both walls get a red projection line override, so the test can show that only the
            ' selected one is cleared.
            Using t As New Transaction(doc, "override")
                t.Start()
                doc.ActiveView.SetElementOverrides(New ElementId(22), New OverrideGraphicSettings().SetProjectionLineColor(New Color(255, 0, 0)))
                doc.ActiveView.SetElementOverrides(New ElementId(23), New OverrideGraphicSettings().SetProjectionLineColor(New Color(255, 0, 0)))
                t.Commit()
            End Using
            NewWallTable(form)
            ' Row 1 is wall 22. Wall 23 is not selected.
            Sheet(form).Selection = Sheet(form)(1, 0)

            Assert.Empty(Click(form, "bbiResetGraphicsOverrides"))

            ' Wall 22's override colour must be cleared.
            Assert.False(doc.ActiveView.GetElementOverrides(New ElementId(22)).ProjectionLineColor.IsValid)
            ' Wall 23 keeps its override.
            Assert.True(doc.ActiveView.GetElementOverrides(New ElementId(23)).ProjectionLineColor.IsValid)
        End Using
    End Sub

    <Fact>
    Public Sub TheCellMenuOpensTheViewOfTheSelectedRow()
        Using form As MainForm = OpenMainForm()
            Click(form, "bbiNewInstanceSchedule", NewTableAnswer({"Views"}, {"View Name"}))
            Dim s As Worksheet = Sheet(form)
            ' The row whose view name is "Level 2" is looked for among rows 1 to 5. First throws
            ' if no such row exists.
            s.Selection = s(Enumerable.Range(1, 5).First(Function(r) s(r, 0).Value.ToString() = "Level 2"), 0)
            Dim menu As New DevExpress.XtraSpreadsheet.Menu.SpreadsheetPopupMenu()
            ' The menu starts with one ordinary item. The handler adds the view entries after it.
            menu.Items.Add(New DevExpress.XtraSpreadsheet.Menu.SpreadsheetMenuItem("Copy", Nothing))

            ' The handler is invoked by reflection as if the spreadsheet were showing a cell menu.
            ' WithDialogs handles any dialog it opens, and the notes are ignored.
            WithDialogs(form, Sub() Invoke(form, "sscMain_PopupMenuShowing", Member(Of Object)(form, "sscMain"), New DevExpress.XtraSpreadsheet.PopupMenuShowingEventArgs(menu, DevExpress.XtraSpreadsheet.Menu.SpreadsheetMenuType.Cell)))
            ' The first item tagged with a Revit View is clicked. That item belongs to the
            ' selected row.
            menu.Items.Cast(Of DevExpress.Utils.Menu.DXMenuItem)().First(Function(i) TypeOf i.Tag Is Autodesk.Revit.DB.View).PerformClick()

            ' The UI document's active view must become view 41.
            Assert.Equal(41, Member(Of UIDocument)(form, "m_uiDoc").ActiveView.Id.IntegerValue)
        End Using
    End Sub

    <Fact>
    Public Sub CopyToProjectCopiesTheSelectedRowsElementsIntoTheChosenOpenModel()
        Using form As MainForm = OpenMainForm()
            Dim other As String = Path.Combine(Path.GetTempPath(), "Other.model.xml")
            ' The sample model is copied to a temp file and opened as a second document, to serve
            ' as the copy target.
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Sample.model.xml"), other, True)
            Dim target As Document = Document(form).Application.OpenDocumentFile(other)
            NewWallTable(form)
            Sheet(form).Selection = Sheet(form).Range.FromLTRB(0, 1, 0, 2)

            ' Every document listed in the dialog is marked as selected before its OK handler
            ' runs. Setting OK afterwards closes the dialog.
            Dim notes As List(Of String) = Click(form, "bbiCopyToProject", Sub(f)
                                                                                If TypeOf f IsNot Wellalor.RevitAddin.Tables.DocumentsSelectionDialog Then Return
                                                                                For Each item As Object In Member(Of IEnumerable)(f, "Documents")
                                                                                    item.GetType().GetProperty("IsSelected").SetValue(item, True)
                                                                                Next
                                                                                Invoke(f, "sbOK_Click", Nothing, EventArgs.Empty)
                                                                                f.DialogResult = DialogResult.OK
                                                                            End Sub)

            ' The target started with the sample's five walls. Two selected rows make seven.
            Assert.Equal(7, New FilteredElementCollector(target).OfClass(GetType(Wall)).GetElementCount())
        End Using
    End Sub

    <Fact>
    Public Sub ATypeColumnsValueListOffersTheWallTypesAndThePickedTypeIsWrittenBack()
        Using form As MainForm = OpenMainForm()
            Click(form, "bbiNewInstanceSchedule", NewTableAnswer({"Walls"}, {"Mark", "Elem Type"}))
            ' Row 2, column 1 is the Elem Type cell of wall 23.
            Sheet(form).Selection = Sheet(form)(2, 1)
            Dim offered As New List(Of String)

            Assert.Empty(Click(form, "bbiShowValueList", Sub(f)
                                                              If TypeOf f IsNot SimpleElementDialog Then Return
                                                              For Each row As Object In Member(Of IEnumerable)(f, "m_oElementBList")
                                                                  offered.Add(Member(Of Element)(row, "Element").Name)
                                                                  ' Only the row whose element is named "Generic 150"
                                                                  ' is marked as selected.
                                                                  If offered.Last() = "Generic 150" Then row.GetType().GetProperty("Selected").SetValue(row, True)
                                                              Next
                                                              f.DialogResult = DialogResult.OK
                                                          End Sub))
            ' The picked type is written back through the update command for the selected columns.
            Assert.Empty(Click(form, "bbiUpdateSelectedColumns"))

            ' wall 23 was of type Lining 90
            Assert.Equal({"Generic 150", "Lining 90"}, offered.OrderBy(Function(n) n))
            ' Type 20 is Generic 150, so wall 23 changed type.
            Assert.Equal(20, Document(form).GetElement(New ElementId(23)).GetTypeId().IntegerValue)
        End Using
    End Sub

    <Fact>
    Public Sub PastingSeveralTypesGivesEachPastedRowTheValuesOfItsOwnType()
        Using form As MainForm = OpenMainForm()
            Click(form, "bbiNewInstanceSchedule", Sub(f)
                                                      If TypeOf f Is TableEditDialog Then
                                                          Dim available As IEnumerable(Of ObjectAttribute) = Member(Of IEnumerable(Of ObjectAttribute))(f, "listAvailableAttributes")
                                                          ' The type's width field is added before the shared
                                                          ' answer adds Mark and Elem Type. Width lands in
                                                          ' column 0 and the type in column 2.
                                                          Invoke(f, "AddSelectedField", available.First(Function(a) a.Name = "Wall Attr Width" AndAlso a.Source = AttributeSource.TypeElement))
                                                      End If
                                                      NewTableAnswer({"Walls"}, {"Mark", "Elem Type"})(f)
                                                  End Sub)
            ' W3 is of type Lining 90 (0.09 m wide) and W4 of Generic 150 (0.15 m); Generic 150 and Lining 90 are pasted from W3 down
            Sheet(form).Selection = Sheet(form)(3, 2)

            Assert.Empty(Click(form, "bbiShowValueList", Sub(f)
                                                              If TypeOf f IsNot SimpleElementDialog Then Return
                                                              ' Special paste writes each selected entry into its
                                                              ' own row from the selection down, rather than
                                                              ' putting all of them into one cell.
                                                              Member(Of DevExpress.XtraEditors.CheckEdit)(f, "CheckEditSpecialPaste").Checked = True
                                                              For Each row As Object In Member(Of IEnumerable)(f, "m_oElementBList")
                                                                  row.GetType().GetProperty("Selected").SetValue(row, True)
                                                              Next
                                                              f.DialogResult = DialogResult.OK
                                                          End Sub))

            ' The two selected types fill rows 3 and 4 in list order.
            Assert.Equal({"Generic 150", "Lining 90"}, {Sheet(form)(3, 2).Value.ToString(), Sheet(form)(4, 2).Value.ToString()})
            ' Each row's width column shows the width of its own pasted type.
            Assert.Equal({"0.15 m", "0.09 m"}, {Sheet(form)(3, 0).Value.ToString(), Sheet(form)(4, 0).Value.ToString()})
        End Using
    End Sub

    <Fact>
    Public Sub PickingAnElementWritesItIntoTheSelectedCells()
        Using form As MainForm = OpenMainForm()
            Click(form, "bbiNewInstanceSchedule", NewTableAnswer({"Walls"}, {"Mark", "Phase Created"}))
            ' Row 1, column 1 is the Phase Created cell of wall 22.
            Sheet(form).Selection = Sheet(form)(1, 1)
            Dim searchEnded As Boolean

            Assert.Empty(Click(form, "bbiShowValueList", Sub(f)
                                                              If TypeOf f IsNot SimpleElementDialog Then Return
                                                              ' a letter no row starts with, typed while no row has the focus, ends the search after one pass
                                                              Dim view As DevExpress.XtraGrid.Views.Grid.GridView = Member(Of DevExpress.XtraGrid.Views.Grid.GridView)(f, "GridView1")
                                                              ' With no current cell, no row has the focus while
                                                              ' the search runs.
                                                              view.GridControl.CurrentCell = Nothing
                                                              ' The key handler runs on a separate thread, so the
                                                              ' test can give up on it instead of hanging if the
                                                              ' search never ends.
                                                              Dim search As New Threading.Thread(Sub() f.GetType().GetMethod("GridView1_KeyUp", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {view, New KeyEventArgs(Keys.Q)}))
                                                              search.Start()
                                                              ' Join waits at most 5000 ms. Its result records
                                                              ' whether the search finished in that time.
                                                              searchEnded = search.Join(5000)
                                                              If Not searchEnded Then search.Abort()
                                                              For Each row As Object In Member(Of IEnumerable)(f, "m_oElementBList")
                                                                  ' Only the row for the phase "New Construction" is
                                                                  ' selected.
                                                                  If Member(Of Element)(row, "Element").Name = "New Construction" Then row.GetType().GetProperty("Selected").SetValue(row, True)
                                                              Next
                                                              f.DialogResult = DialogResult.OK
                                                          End Sub))

            Assert.True(searchEnded)
            ' the cell takes the picked phase; the model keeps its own until the values are written back
            Assert.Equal("New Construction", Sheet(form)(1, 1).Value.ToString())
            ' Wall 22 still has phase 2 because picking only changed the cell.
            Assert.Equal(2, Document(form).GetElement(New ElementId(22)).CreatedPhaseId.IntegerValue)
        End Using
    End Sub

End Class
