Imports Autodesk.Revit.DB
Imports DB = Autodesk.Revit.DB
Imports Wellalor.RevitAddin.Tables.Data
Imports Wellalor.RevitAddin.Tables.Utils

Imports PWDOC = Wellalor.RevitAddin.Tables.DocumentItem
Imports PWDOCTYPE = Wellalor.RevitAddin.Tables.DocumentType

Namespace Wellalor.RevitAddin.Tables
    Module Extensions

#Region "String"
        ''' <summary>
        ''' Takes each element's Name in list order and joins them with the shared list separator
        ''' constant, so the result can be split back by that same separator.
        ''' </summary>
        Function JoinElementsWithSeparator(elements As List(Of Element)) As String
            Return String.Join(Utils.Constants.SeperatorInObjectList, elements.Select(Function(e) e.Name))
        End Function
#End Region

#Region "Viewport"
        ''' <summary>
        ''' Returns Nothing for a null sheet without querying. Otherwise it scans every non-type
        ''' element of one built-in category across the whole document and returns the first whose
        ''' chosen parameter has text equal to the sheet number. If no element matches, it returns
        ''' Nothing.
        ''' </summary>
        Function GetViewportOnSheet(ByVal vs As ViewSheet) As Element
            If vs Is Nothing Then
                Return Nothing
            End If
            For Each e As Element In New FilteredElementCollector(vs.Document).OfCategory(CType(-2000280, BuiltInCategory)).WhereElementIsNotElementType()
                ' Elements that lack this parameter give Nothing here and are skipped rather than
                ' compared.
                Dim v As Parameter = e.Parameter(CType(-1007401, BuiltInParameter))

                If v IsNot Nothing AndAlso v.AsString = vs.SheetNumber Then
                    Return e
                End If

            Next
            Return Nothing
        End Function
#End Region

#Region "Util"

        ''' <summary>
        ''' The ElementId class property always comes first, so every element has at least one
        ''' attribute. The checks then add attributes by element kind. Element types get one
        ''' internal text parameter, levels get a length parameter plus one parameter read from the
        ''' element itself, and views get ViewTypeId. Any other element keeps only ElementId.
        ''' </summary>
        Function GetObjectAttributes(element As Element) As List(Of ObjectAttribute)
            Dim attributes As New List(Of ObjectAttribute)
            attributes.Add(ClassProperty.Create(GetType(DB.Element), "ElementId", Nothing, False, AttributeSource.Element, Nothing))
            If TypeOf element Is ElementType Then
                attributes.Add(InternParameter.Create(CType(-1002002, BuiltInParameter), DB.ParameterType.Text, AttributeSource.Element, False))
            ElseIf TypeOf element Is Level Then
                attributes.Add(InternParameter.Create(CType(-1007102, BuiltInParameter), DB.ParameterType.Length, AttributeSource.Element, False))
                ' Unlike the line above, this wraps the actual Parameter instance of this level
                ' rather than a built-in parameter id.
                attributes.Add(ElementParameter.CreateParameter(element.Parameter(CType(-1007111, BuiltInParameter)), AttributeSource.Element))
            ElseIf TypeOf element Is View Then
                attributes.Add(ClassProperty.Create(GetType(View), "ViewTypeId", Nothing, False, AttributeSource.Element, Nothing))
            End If
            Return attributes
        End Function

        ''' <summary> The document's elements of the given class. </summary>
        <System.Runtime.CompilerServices.Extension>
        Function GetElements(doc As Document, elementClass As Type) As List(Of Element)
            ' ToElements runs the collector and ToList copies the results, so the caller gets a
            ' list it can change.
            Return New FilteredElementCollector(doc).OfClass(elementClass).ToElements().ToList()
        End Function

        ''' <summary>
        ''' This generic overload filters by T and casts each result, so the caller gets typed
        ''' elements without casting them again.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Function GetElements(Of T As Element)(doc As Document) As List(Of T)
            Return New FilteredElementCollector(doc).OfClass(GetType(T)).Cast(Of T)().ToList()
        End Function

        ''' <summary> The document's instances (instances True) or types of the category. </summary>
        <System.Runtime.CompilerServices.Extension>
        Function GetElementsOfCategory(doc As Document, category As BuiltInCategory, instances As Boolean) As List(Of Element)
            ' The instances flag decides between non-type elements and element types of the
            ' category. The list is built in a single pass.
            Dim collector As FilteredElementCollector = New FilteredElementCollector(doc).OfCategory(category)
            Return If(instances, collector.WhereElementIsNotElementType(), collector.WhereElementIsElementType()).ToElements().ToList()
        End Function

        ''' <summary> The title block placed on the sheet, or Nothing. </summary>
        <System.Runtime.CompilerServices.Extension>
        Function GetTitleBlock(sheet As ViewSheet) As Element
            ' Scoping the collector to the sheet's id limits it to elements owned by that sheet
            ' view. FirstElement returns Nothing when no title block is placed.
            Return New FilteredElementCollector(sheet.Document, sheet.Id).OfCategory(BuiltInCategory.OST_TitleBlocks).FirstElement()
        End Function

        ''' <summary> The text an element is shown and picked by in a cell. </summary>
        <System.Runtime.CompilerServices.Extension>
        Function ElementLabel(element As Element) As String
            Return element.Name
        End Function

        ''' <summary>
        ''' Builds the same ElementId attribute that GetObjectAttributes puts first, for callers
        ''' that need only the id column.
        ''' </summary>
        Function GetElementIdAttribute() As ObjectAttribute
            Return ClassProperty.Create(GetType(DB.Element), "ElementId", Nothing, False, AttributeSource.Element, Nothing)

        End Function

        ''' <summary>
        ''' Example: an accuracy of 0.01 gives -Log10 = 2, so the converted value is rounded to 2
        ''' decimals. An accuracy of 1 gives 0 digits. The format options come from the active UI
        ''' document, not from the document the value belongs to, and the first unit type mapped
        ''' from the display unit is used.
        ''' </summary>
        Function ToDoubleRounded(value As Double, unitType As DB.DisplayUnitType) As Double
            ' Convert internal unit value to a double and
            ' round it according to the format precision.
            Dim accuracy As Double = MyRegistry.ActiveUIDocument.Document.GetUnits().GetFormatOptions(MyRegistry.MapDutToUt(unitType).First).Accuracy
            ' Determine the number of
            ' digits to round to:
            Dim digits As Integer = -Math.Log10(accuracy)
            ' Return the result rounded:
            Return Math.Round(UnitUtils.ConvertFromInternalUnits(value, unitType), digits)
        End Function
#End Region

#Region "ElementType"
        ''' <summary>
        ''' No category filter is applied here. It returns either every non-type element or every
        ''' element type, scoped to what the view shows when activeView is given. The collector is
        ''' disposed only after ToList has copied its results.
        ''' </summary>
        Function GetAllElementTypesByCategoryNcc(
                doc As Document,
                includeElements As Boolean,
               Optional activeView As View = Nothing
                ) As List(Of Element)
            Dim allElements As New List(Of Element)
            Dim elements As FilteredElementCollector
            If activeView IsNot Nothing Then
                elements = New FilteredElementCollector(doc, activeView.Id)
            Else
                elements = New FilteredElementCollector(doc)
            End If

            If includeElements Then
                allElements = elements.WhereElementIsNotElementType.ToElements.ToList
            Else
                allElements = elements.WhereElementIsElementType.ToElements.ToList
            End If

            elements.Dispose()

            Return allElements

        End Function
#End Region

#Region "Elements"
        ''' <summary>
        ''' Keeps view-independent, non-type elements that have a category. Rooms are kept only when
        ''' includeRooms is True, and other elements only when their category reports material
        ''' quantities. Elements without a category are always dropped.
        ''' </summary>
        Function GetAllElementsWithTypeByCategoryNcc(
                doc As Document,
               Optional includeRooms As Boolean = True,
                Optional activeView As View = Nothing
               ) As List(Of Element)
            Dim allElements As New List(Of Element)
            Dim elements As FilteredElementCollector
            If activeView IsNot Nothing Then
                elements = New FilteredElementCollector(doc, activeView.Id)
            Else
                elements = New FilteredElementCollector(doc)
            End If

            Dim el As Element
            For Each el In elements.WhereElementIsViewIndependent().WhereElementIsNotElementType.ToElements()
                If el.Category IsNot Nothing Then
                    ' Rooms are tested before the material check, so includeRooms alone decides
                    ' whether a room is kept.
                    If TypeOf el Is Architecture.Room Then
                        If includeRooms Then allElements.Add(el)
                    ElseIf el.Category.HasMaterialQuantities Then
                        allElements.Add(el)
                    End If
                End If

            Next

            elements.Dispose()

            Return allElements

        End Function
#End Region

#Region "ViewFamilyType"
        ''' <summary>
        ''' Returns True for exactly four ViewFamily values, given by number, and False for every
        ''' other family.
        ''' </summary>
        Function IsViewType(vft As ViewFamilyType) As Boolean
            Select Case vft.ViewFamily
                Case CType(109, DB.ViewFamily)
                    Return True
                Case CType(110, DB.ViewFamily)
                    Return True
                Case CType(111, DB.ViewFamily)
                    Return True
                Case CType(120, DB.ViewFamily)
                    Return True
                Case Else
                    Return False
            End Select

        End Function
#End Region

#Region "Other"
        ''' <summary>
        ''' Candidate targets are the other open documents, excluding the source by title and
        ''' excluding linked documents. If there are none, a message is shown and the method returns
        ''' before any dialog.
        ''' </summary>
        Sub CopySelectedElementsToDocuments(ByVal sheet As DevExpress.Spreadsheet.Worksheet, ByVal doc As Document)
            Dim openDocuments As New List(Of PWDOC)
            Dim selectedDocuments As New List(Of PWDOC)

            For Each opendoc As Document In doc.Application.Documents
                If (opendoc.Title = doc.Title) Then
                    Continue For
                Else
                    If (opendoc.IsLinked) Then
                        Continue For
                    End If
                    openDocuments.Add(New PWDOC(opendoc, PWDOCTYPE.Document))
                End If
            Next

            If openDocuments.Count > 0 Then
                Using docdiag As New DocumentsSelectionDialog(openDocuments)
                    ' If the dialog is cancelled, selectedDocuments stays empty and the next check
                    ' reports that nothing was chosen.
                    If docdiag.ShowDialog() = DialogResult.OK Then
                        selectedDocuments = docdiag.SelectedDocuments
                    End If
                End Using
            Else
                MessageBox.Show(My.Resources.NoOtherOpenDocuments)
                Return
            End If

            If selectedDocuments.Count = 0 Then
                MessageBox.Show(My.Resources.NoDocumentsSelected)
                Return
            End If

            ' The worksheet's table supplies the selected rows as objects, which are cast to
            ' elements to collect their ids in the source document.
            Dim selectedIds As List(Of DB.ElementId) = WorkbookData.WorkbookDataStore.GetTable(sheet).GetSelectedObjects(False, False).Cast(Of Element).Select(Function(e) e.Id).ToList

            If selectedIds.Count = 0 Then
                MessageBox.Show(My.Resources.NoElementsSelected)
                Return
            End If

            Dim sDocMsg As String = My.Resources.ElementsCopied
            Dim failedMsg As String = My.Resources.CopyElementsFailed
            Dim paste As CopyPasteOptions = New CopyPasteOptions()

            ' Each destination gets its own transaction, so a failure in one document does not
            ' stop or undo the copies into the others.
            For Each destDoc As PWDOC In selectedDocuments

                Try

                    Using tx As New DB.Transaction(destDoc.Document,
                        String.Format(My.Resources.CopyElementsTransaction,
                        My.Application.Info.Title,
                        destDoc.Title)
                        )

                        tx.Start()

                        ' With the identity transform, the copies keep the coordinates they have
                        ' in the source document.
                        ElementTransformUtils.CopyElements(
                                doc,
                                selectedIds,
                                destDoc.Document,
                                DB.Transform.Identity,
                                paste
                                )

                        tx.Commit()

                    End Using

                Catch ex As System.Exception
                    ' A failure swaps the single summary message for the failure text. After the
                    ' loop, one message is shown, and it reports failure if any document failed.
                    sDocMsg = failedMsg

                End Try

            Next

            MessageBox.Show(sDocMsg)

        End Sub
#End Region

#Region "Static"
        ''' <summary>
        ''' Collects the worksets of the given kind.
        ''' </summary>
        ''' <param name="doc">The doc.</param>
        ''' <param name="filteredWorksetKind">The workset kind to filter for.</param>
        ''' <returns>List(Of Workset).</returns>
        Function CollectWorksets(
                               doc As Document,
                               filteredWorksetKind As DB.WorksetKind
                               ) As List(Of Workset)

            ' The Using disposes the collector after ToList has copied the matching worksets, so
            ' the returned list stays usable.
            Dim filter As WorksetKindFilter = New WorksetKindFilter(filteredWorksetKind)

            Using collector As FilteredWorksetCollector = New FilteredWorksetCollector(doc)
                Return collector.WherePasses(filter).ToWorksets.ToList
            End Using

        End Function
#End Region

        ''' <summary>
        ''' Reads geometry with default Options and passes it to FilterForValidatedSolids, which
        ''' also handles elements that have no geometry.
        ''' </summary>
        Function GetSolidsFromElement(elem As Element) As List(Of Solid)
            Dim opts As New Options
            Dim geomElem As GeometryElement = elem.Geometry(opts)
            Return FilterForValidatedSolids(geomElem)
        End Function

        Function FilterForValidatedSolids(geomElem As GeometryElement) As List(Of Solid)
            'Returns all valid solids from a given geometry element, recursively searching GeometryInstances
            Dim solidList As New List(Of Solid)
            ' A null geometry element yields an empty list instead of an error.
            If geomElem IsNot Nothing Then
                For Each geomObj As GeometryObject In geomElem
                    If TypeOf geomObj Is Solid Then
                        Dim solid As Solid = TryCast(geomObj, Solid)

                        ' Solids with no faces or that cannot be tessellated are dropped.
                        If solid.Faces.Size > 0 AndAlso SolidUtils.IsValidForTessellation(solid) Then
                            solidList.Add(solid)
                        End If
                    ElseIf TypeOf geomObj Is GeometryInstance Then
                        Dim geomInst As GeometryInstance = TryCast(geomObj, GeometryInstance)

                        ' Instance geometry is searched by recursion, so solids nested inside
                        ' geometry instances at any depth are collected into the same flat list.
                        solidList.AddRange(FilterForValidatedSolids(geomInst.GetInstanceGeometry()))
                    End If
                Next
            End If

            Return solidList
        End Function

    End Module
End Namespace
