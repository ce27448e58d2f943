' Turns a stored description of which Revit elements to take into a list of elements. The
' description holds categories, classes, an element-type flag, a model-only flag, a scope and an
' optional phase with a phase filter. GetElements first rebuilds the class list from its stored
' names, then joins the conditions into one ElementFilter through And_Filtrer. It collects from
' the active view, the registry's selected ids, or the project through ElementsPassing, which can
' add linked documents. Only then does it narrow the result to model elements and apply the phase.
Imports Autodesk.Revit.DB

Namespace Wellalor.RevitAddin.Tables.Data
    Public Class ElementFilterData

        ''' <summary>
        ''' A single text-note or dimension category with IsElementType set is matched by type class
        ''' rather than by category in GetElements.
        ''' </summary>
        Public Property Categories As List(Of BuiltInCategory)

        Public Property Scope As FilterScope

        ''' <summary>
        ''' Assembly-qualified type names, the serialized form of Classes; GetElements resolves them
        ''' with Type.GetType.
        ''' </summary>
        Public Property ClassNames As List(Of String)

        ''' <summary>
        ''' Not serialized, so after reading it stays empty until GetElements rebuilds it from
        ''' ClassNames.
        ''' </summary>
        <Xml.Serialization.XmlIgnore>
        Public Property Classes As List(Of Type)

        ''' <summary>
        ''' Read only for the Project scope; linked documents are searched one level deep.
        ''' </summary>
        Public Property IncludeLinkedElement As Boolean

        ''' <summary>
        ''' Applied only while Classes is empty: True keeps element types, False keeps instances.
        ''' </summary>
        Public Property IsElementType As Boolean

        ''' <summary>
        ''' Used twice: once as an owner-view filter before collecting, then as a category check
        ''' after.
        ''' </summary>
        Public Property OnlyModelElement As Boolean
        ''' <summary>
        ''' Takes effect only if both this phase and the phase filter named by PhasFilterName are
        ''' found by name.
        ''' </summary>
        Public Property PhaseName As String

        Public Property PhasFilterName As String

        Public Sub New(category As BuiltInCategory, iselementtype As Boolean)
            MyBase.New()
            Me.Categories = New List(Of BuiltInCategory)
            Me.Scope = FilterScope.Project
            Me.ClassNames = New List(Of String)
            Me.Classes = New List(Of Type)
            Me.IncludeLinkedElement = False
            Me.IsElementType = False
            Me.OnlyModelElement = False
            Me.PhaseName = Nothing
            Me.PhasFilterName = Nothing
            Me.ViewUniqueID = Nothing
            ' IsElementType was reset to False just above, and the argument now replaces it.
            Me.Categories.Add(category)
            Me.IsElementType = iselementtype
        End Sub

        Public Sub New(categories As List(Of BuiltInCategory), iselementtype As Boolean)
            MyBase.New()
            Me.Categories = New List(Of BuiltInCategory)
            Me.Scope = FilterScope.Project
            Me.ClassNames = New List(Of String)
            Me.Classes = New List(Of Type)
            Me.IncludeLinkedElement = False
            Me.IsElementType = False
            Me.OnlyModelElement = False
            Me.PhaseName = Nothing
            Me.PhasFilterName = Nothing
            Me.ViewUniqueID = Nothing
            ' The items are copied into a new list, so later changes to the caller's list do not
            ' reach this filter.
            Me.Categories.AddRange(categories)
            Me.IsElementType = iselementtype
        End Sub

        ''' <summary> An empty filter, as the serializer creates it when the workbook's data is read. </summary>
        Public Sub New()
            Me.New(New List(Of BuiltInCategory), False)
        End Sub

        ''' <summary>
        ''' With no categories, this filter keeps every model instance, or every type, in the given
        ''' scope.
        ''' </summary>
        Public Sub New(onlyModelElement As Boolean, iselementtype As Boolean, scope As FilterScope)
            Me.New(New List(Of BuiltInCategory), iselementtype)
            Me.OnlyModelElement = onlyModelElement
            Me.Scope = scope
        End Sub

        ''' <summary> The elements a schedule lists: its category, in its view when it has one. </summary>
        Public Sub New(vs As ViewSchedule)
            ' The schedule's category id is cast back to a BuiltInCategory; storing the view's
            ' UniqueId makes the Project scope collect only inside that view.
            Me.New(CType(vs.Definition.CategoryId.IntegerValue, BuiltInCategory), False)
            Me.IncludeLinkedElement = vs.Definition.IncludeLinkedFiles
            Me.ViewUniqueID = vs.UniqueId
        End Sub

        Public Sub New(type As Type)
            MyBase.New()
            Me.Categories = New List(Of BuiltInCategory)
            Me.Scope = FilterScope.Project
            Me.ClassNames = New List(Of String)
            Me.Classes = New List(Of Type)
            Me.IncludeLinkedElement = False
            Me.IsElementType = False
            Me.OnlyModelElement = False
            Me.PhaseName = Nothing
            Me.PhasFilterName = Nothing
            Me.ViewUniqueID = Nothing
            ' The name is kept with the type so the class survives serialization, which drops
            ' Classes.
            Me.Classes.Add(type)
            Me.ClassNames.Add(type.AssemblyQualifiedName)

        End Sub

        Public Function GetElements(uidoc As Autodesk.Revit.UI.UIDocument) As ICollection(Of Element)
            ' A count check stands in for a rebuild flag: after reading two names, Classes holds
            ' 0, so both are resolved. Contains keeps a type from being added twice, and any
            ' resolution failure is rethrown as invalid data naming the bad string.
            If Me.ClassNames.Count > Me.Classes.Count Then
                For Each strClass As String In Me.ClassNames
                    Try
                        Dim classtype As Type = Type.GetType(strClass, True)
                        If Not Me.Classes.Contains(classtype) Then Me.Classes.Add(classtype)
                    Catch ex As Exception
                        Throw New Exceptions.InvalidDataException(String.Format(My.Resources.ExceptionSerializedDataNotValid, strClass))
                    End Try
                Next
            End If

            Dim filter As ElementFilter = Nothing
            ' Text-note and dimension types are selected by their type class instead of the
            ' category filter.
            If Me.Categories.Count = 1 AndAlso Me.Categories.First = BuiltInCategory.OST_TextNotes AndAlso
                Me.Classes.Count = 0 AndAlso Me.IsElementType Then
                filter = New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.TextNoteType))
            ElseIf Me.Categories.Count = 1 AndAlso Me.Categories.First = BuiltInCategory.OST_Dimensions AndAlso
                Me.Classes.Count = 0 AndAlso Me.IsElementType Then
                filter = New Autodesk.Revit.DB.ElementClassFilter(GetType(Autodesk.Revit.DB.DimensionType))
            Else
                ' With neither categories nor classes, filter stays Nothing here, and the next
                ' calls supply its first part.
                If Me.Categories.Count > 0 Then
                    filter = New Autodesk.Revit.DB.ElementMulticategoryFilter(Me.Categories)
                End If
                If Me.Classes.Count > 0 Then
                    And_Filtrer(filter, New Autodesk.Revit.DB.ElementMulticlassFilter(Me.Classes))
                End If
            End If

            If Me.OnlyModelElement Then
                ' Keeps only elements with no owner view, which drops view-specific elements such
                ' as annotations.
                And_Filtrer(filter, New Autodesk.Revit.DB.ElementOwnerViewFilter(Autodesk.Revit.DB.ElementId.InvalidElementId))
            End If

            ' The Revit filter's argument inverts it: IsElementType False passes True, which
            ' excludes types and keeps instances. Because of this step or a class filter, filter
            ' is never Nothing when the collectors run.
            If Me.Classes.Count = 0 Then
                And_Filtrer(filter, New Autodesk.Revit.DB.ElementIsElementTypeFilter(Not Me.IsElementType))
            End If

            Dim elements As ICollection(Of Element) = Nothing
            Select Case Me.Scope
                Case FilterScope.CurrentView
                    If uidoc.ActiveView Is Nothing Then
                        Throw New InvalidOperationException(My.Resources.ExceptionNoActiveView)
                    End If
                    Using cl As New Autodesk.Revit.DB.FilteredElementCollector(uidoc.Document, uidoc.ActiveView.Id)
                        elements = cl.WherePasses(filter).ToElements()
                    End Using

                Case FilterScope.Selection
                    ' An empty selection gives an empty list at once, without building a
                    ' collector.
                    If Utils.MyRegistry.SelectedElmenetIds.Count = 0 Then
                        Return New List(Of Element)
                    End If
                    Using cl As New Autodesk.Revit.DB.FilteredElementCollector(uidoc.Document, Utils.MyRegistry.SelectedElmenetIds)
                        elements = cl.WherePasses(filter).ToElements()
                    End Using

                Case FilterScope.Project
                    elements = ElementsPassing(uidoc.Document, filter, Me.ViewUniqueID, Me.IncludeLinkedElement)

                Case Else
                    Throw New NotImplementedException
            End Select

            If Me.OnlyModelElement Then
                ' Elements without a category are dropped, and so is every non-model category
                ' except rooms.
                elements = elements.Where(Function(e) e.Category IsNot Nothing AndAlso (e.Category.Id.IntegerValue = BuiltInCategory.OST_Rooms OrElse e.Category.CategoryType = CategoryType.Model)).ToList
            End If


            ' Whether phases apply is judged from the first element alone.
            If Not String.IsNullOrEmpty(Me.PhaseName) AndAlso elements.Count > 0 AndAlso elements.First.HasPhases Then
                Dim phase As Autodesk.Revit.DB.Phase = uidoc.Document.Phases.Cast(Of Autodesk.Revit.DB.Phase)().FirstOrDefault(Function(it) it.Name = Me.PhaseName)
                ' The phase filter is looked up by name in the registry's PhaseFilters, not in the
                ' document.
                Dim pf As Autodesk.Revit.DB.PhaseFilter = Utils.MyRegistry.PhaseFilters.FirstOrDefault(Function(it) it.Name = Me.PhasFilterName)
                If phase IsNot Nothing AndAlso pf IsNot Nothing Then
                    Dim st As New List(Of Autodesk.Revit.DB.ElementOnPhaseStatus)
                    ' Only the statuses that this phase filter shows are kept for the status
                    ' filter below.
                    For Each status As Autodesk.Revit.DB.ElementOnPhaseStatus In New List(Of Autodesk.Revit.DB.ElementOnPhaseStatus) From {Autodesk.Revit.DB.ElementOnPhaseStatus.New,
                                                                                      Autodesk.Revit.DB.ElementOnPhaseStatus.Existing,
                                                                                      Autodesk.Revit.DB.ElementOnPhaseStatus.Demolished,
                                                                                       Autodesk.Revit.DB.ElementOnPhaseStatus.Temporary}
                        If pf.GetPhaseStatusPresentation(status) <> Autodesk.Revit.DB.PhaseStatusPresentation.DontShow Then
                            st.Add(status)
                        End If
                    Next
                    ' The current result is re-collected by id in each owning document so the
                    ' phase-status filter can run on it.
                    Dim phased As New List(Of Element)
                    ' Elements from linked files belong to other documents, so the phase is found
                    ' by name in each one; a document without that phase keeps its elements
                    ' unfiltered.
                    For Each grp As IGrouping(Of Document, Element) In elements.GroupBy(Function(l) l.Document)
                        Dim docphase As Autodesk.Revit.DB.Phase = grp.Key.Phases.Cast(Of Autodesk.Revit.DB.Phase)().FirstOrDefault(Function(it) it.Name = Me.PhaseName)
                        If docphase Is Nothing Then
                            phased.AddRange(grp)
                            Continue For
                        End If
                        Using clcl As New Autodesk.Revit.DB.FilteredElementCollector(grp.Key, grp.Select(Function(l) l.Id).ToList)
                            phased.AddRange(clcl.WherePasses(New Autodesk.Revit.DB.ElementPhaseStatusFilter(docphase.Id, st)).ToElements())
                        End Using
                    Next
                    elements = phased
                End If
            End If
            Return elements
        End Function

        ''' <summary>
        ''' Combines conditions: the first call sets filter through ByRef, and each later call wraps
        ''' it in a LogicalAndFilter with the new condition.
        ''' </summary>
        Private Sub And_Filtrer(ByRef filter As ElementFilter, filtre As Autodesk.Revit.DB.ElementFilter)

            If filter Is Nothing Then
                filter = filtre
            Else
                filter = New Autodesk.Revit.DB.LogicalAndFilter(filter, filtre)
            End If
        End Sub

        Private Function ElementsPassing(doc As Document, filter As ElementFilter, viewuid As String, includeLinkeElement As Boolean) As ICollection(Of Element)
            Dim elements As New List(Of Element)
            ' An id that is empty or not found in doc makes the collector search the whole
            ' document.
            Dim usedView As Element = If(String.IsNullOrEmpty(viewuid), Nothing, doc.GetElement(viewuid))
            If usedView IsNot Nothing Then
                Using cl As New Autodesk.Revit.DB.FilteredElementCollector(doc, usedView.Id)
                    elements.AddRange(cl.WherePasses(filter).ToElements())
                End Using
            Else
                Using cl As New Autodesk.Revit.DB.FilteredElementCollector(doc)
                    elements.AddRange(cl.WherePasses(filter).ToElements())
                End Using
            End If
            If includeLinkeElement Then
                For Each link As RevitLinkInstance In doc.GetElements(Of RevitLinkInstance)()
                    Dim linkdoc As Document = link.GetLinkDocument
                    If linkdoc IsNot Nothing Then
                        ' The recursive call passes no view and False, so links inside linked
                        ' documents are not searched.
                        elements.AddRange(ElementsPassing(link.GetLinkDocument, filter, Nothing, False))
                    End If
                Next
            End If
            Return elements
        End Function
        ''' <summary>
        ''' The UniqueId of a view that limits the Project scope; Nothing searches the whole
        ''' document.
        ''' </summary>
        Public Property ViewUniqueID As String

    End Class

End Namespace
