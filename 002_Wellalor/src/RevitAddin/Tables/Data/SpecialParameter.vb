' Computes and writes table attribute values that are not stored Revit parameters but are derived
' from elements, sheets, worksets, categories, documents and the active view's graphic overrides.
' Assigning SpecialType runs UpdateContent, which sets the attribute's name and edit flags; Create
' then adds feature filter tags. InternGetValue and InternSetValue dispatch on SpecialType to
' private helpers, and GetAttributeType reports the .NET type each kind yields, so the three must
' stay in step. Many helpers read the active document or view from Utils.MyRegistry, so results
' depend on what is active at call time. Graphic reads and writes go through
' GetOverrideGraphicSettings.
Imports Autodesk.Revit.DB

Namespace Wellalor.RevitAddin.Tables.Data

    ''' <summary>
    ''' Object attribute, that has its value computed from 
    ''' a specific calculation. Not a storage parameter.
    ''' </summary>
    Public Class SpecialParameter
        Inherits ObjectAttribute

        ''' <summary> The types computed from an element type (its instances, its preview image). </summary>
        Private ReadOnly _allowedSheetParameters As New List(Of SpecialParameterType) From {SpecialParameterType.CountOfInstance, SpecialParameterType.PreviewImage}

        ''' <summary>
        ''' Backing field for SpecialType; helpers such as InternGetLineWeight and
        ''' InternSetLineWeight read it directly, so assigning it without the property skips
        ''' UpdateContent.
        ''' </summary>
        Private _specialType As SpecialParameterType
        ''' <summary>
        ''' Identifies a special computation source, used by this instance.
        ''' </summary>
        Public Property SpecialType As SpecialParameterType
            Get
                Return Me._specialType
            End Get
            Set(value As SpecialParameterType)
                ' The field must be assigned before UpdateContent runs, because UpdateContent
                ' derives Name and the Readonly/AllowNull/AllowList flags from it.
                Me._specialType = value
                Me.UpdateContent()
            End Set
        End Property

        ''' <summary>
        ''' Creates a new SpecialParameter.
        ''' </summary>
        ''' <param name="type">Specifies the type of calculation used.</param>
        Public Shared Function Create(type As SpecialParameterType, Optional source As AttributeSource = AttributeSource.Element) As SpecialParameter
            ' The With initializer goes through the SpecialType setter, so name and edit flags are
            ' already set when Source is assigned.
            Dim instance As New SpecialParameter() With {.SpecialType = type, .Source = source}
            instance.IsFeature = True
            ' FilterTag starts as IsFeature alone; the two Select blocks below only OR extra flags
            ' onto it. Example: Geometry_Max_Height ends as IsFeature Or IsGeometry. Only the
            ' three height kinds get IsGeometry; volume, surface area and centroid kinds keep
            ' IsFeature alone.
            instance.FilterTag = AttributeFilterTag.IsFeature
            ' For any type of SpecialParameter, identify the FilterTag.
            Select Case type
                Case SpecialParameterType.Geometry_Center_Height _
                    , SpecialParameterType.Geometry_Max_Height _
                    , SpecialParameterType.Geometry_Min_Height
                    instance.FilterTag = instance.FilterTag Or AttributeFilterTag.IsGeometry
            End Select

            Select Case type
                Case SpecialParameterType.Graphic_CutFillColor _
                    , SpecialParameterType.Graphic_ProjectionFillColor _
                    , SpecialParameterType.Graphic_Transparency _
                    , SpecialParameterType.Graphic_Visibility
                    ' The four Graphic_ kinds are marked IsGraphicSettings; they are also the
                    ' kinds read and written through view overrides.
                    instance.FilterTag = instance.FilterTag Or AttributeFilterTag.IsGraphicSettings
            End Select

            Return instance
        End Function

        ''' <summary>
        ''' Instances are created through the static factory method, and by ObjectAttribute.Clone.
        ''' </summary>
        Friend Sub New()
            ' Creates an instance with the default SpecialType value; Create assigns the real kind
            ' afterwards through the property.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Each branch returns Nothing when obj is not the Revit type that kind expects. Kinds not
        ''' listed throw, while InternSetValue returns False for kinds it does not handle. Several
        ''' kinds delegate to helpers that switch on SpecialType again.
        ''' </summary>
        Protected Overrides Function InternGetValue(obj As Object) As Object
            Select Case Me.SpecialType
                Case SpecialParameterType.Sheet_PlacedViews
                    Dim sheet As ViewSheet = TryCast(obj, ViewSheet)
                    If sheet Is Nothing Then
                        Return Nothing
                    End If
                    Return Me.InternGetPlacedViews(sheet)
                Case SpecialParameterType.Sheet_CountOfViews
                    Dim sheet As ViewSheet = TryCast(obj, ViewSheet)
                    If sheet Is Nothing Then
                        Return Nothing
                    End If
                    ' Count of views placed on the sheet, taken from the same set
                    ' InternGetPlacedViews iterates.
                    Return sheet.GetAllPlacedViews().Count
                Case SpecialParameterType.Workset_CountOfElements
                    Dim wset As Workset = TryCast(obj, Workset)
                    If wset Is Nothing Then
                        Return Nothing
                    End If
                    ' Counts elements passing an ElementWorksetFilter for this workset, collected
                    ' from the active UI document's document rather than from the workset itself.
                    Return New FilteredElementCollector(Utils.MyRegistry.ActiveUIDocument.Document).WherePasses(New ElementWorksetFilter(wset.Id)).GetElementCount()
                Case SpecialParameterType.Workset_Active
                    Dim wset As Workset = TryCast(obj, Workset)
                    If wset IsNot Nothing Then
                        ' True only when this workset's id equals the active workset id of the
                        ' active document.
                        Return Utils.MyRegistry.ActiveUIDocument.Document.GetWorksetTable().GetActiveWorksetId().Equals(wset.Id)
                    End If
                    Return Nothing
                Case SpecialParameterType.CountOfInstance
                    Dim elem As Autodesk.Revit.DB.Element = TryCast(obj, Autodesk.Revit.DB.Element)
                    If elem Is Nothing Then
                        Return Nothing
                    End If
                    ' Scans every non-type element of elem's document and counts those whose type
                    ' id equals elem.Id, so the count is the number of instances of elem when elem
                    ' is a type.
                    Return New FilteredElementCollector(elem.Document).WhereElementIsNotElementType().Where(Function(i) i.GetTypeId() = elem.Id).Count()
                Case SpecialParameterType.Count
                    ' A constant 1 per object; summing this column over rows gives the row count.
                    Return 1
                Case SpecialParameterType.PreviewImage
                    Dim elemType As ElementType = TryCast(obj, ElementType)
                    If elemType Is Nothing Then
                        Return Nothing
                    End If
                    ' The preview size comes from the add-in's global settings, so the same type
                    ' yields images of different size when that setting changes.
                    Return elemType.GetPreviewImage(My.Settings.GlobalSettings.PreviewImageSize)
                Case SpecialParameterType.Room_IsPlaced
                    Dim rm As Autodesk.Revit.DB.Architecture.Room = TryCast(obj, Autodesk.Revit.DB.Architecture.Room)
                    If rm Is Nothing Then
                        Return Nothing
                    End If
                    ' A room counts as placed only when its area is positive; a room with zero
                    ' area reports False.
                    Return rm.Area > 0
                Case SpecialParameterType.View_PlacedOnSheet
                    Dim placedView As View = TryCast(obj, View)
                    If placedView Is Nothing Then
                        Return Nothing
                    End If
                    ' True when the built-in parameter read through that numeric id holds a
                    ' non-empty string. GetSelectionList applies the same test negated, so its
                    ' candidates are the views this kind reports False for.
                    Return Not String.IsNullOrEmpty(placedView.Parameter(CType(-1005206, BuiltInParameter)).AsString())
                Case SpecialParameterType.Graphic_CutFillColor
                    Return Me.InternGetCutForegroundColor(obj)
                Case SpecialParameterType.Graphic_ProjectionFillColor
                    Return Me.InternGetSurfaceForegroundColor(obj)
                Case SpecialParameterType.Graphic_Transparency
                    Return Me.InternGetSurfaceTransparency(obj)
                Case SpecialParameterType.Graphic_Visibility
                    Return Me.InternGetVisibility(obj)
                Case SpecialParameterType.Geometry_Max_Height _
                    , SpecialParameterType.Geometry_Min_Height _
                    , SpecialParameterType.Geometry_Center_Height
                    ' Max, min and center height share one helper, which reads SpecialType to
                    ' choose the value.
                    Return Me.InternGetFeatureHeight(obj)
                Case SpecialParameterType.Geometry_Volumne _
                    , SpecialParameterType.Geometry_SurfaceArea _
                    , SpecialParameterType.Geometry_Centroid _
                    , SpecialParameterType.Geometry_Centroid_X _
                    , SpecialParameterType.Geometry_Centroid_Y _
                    , SpecialParameterType.Geometry_Centroid_Z
                    ' Volume, surface area and the centroid kinds share one helper that gathers
                    ' solids once and then picks the value by SpecialType.
                    Return Me.InternGetFeaturePoint(obj)
                Case SpecialParameterType.Category_LineWeight_Cut _
                    , SpecialParameterType.Category_LineWeight_Projection
                    Return Me.InternGetLineWeight(obj)
                Case SpecialParameterType.Door_Swing_Direction
                    Return Me.InternGetSwingDirection(obj)
                Case SpecialParameterType.Document_Central_Path
                    Dim doc As Document = TryCast(obj, Document)
                    ' Returns Nothing both for non-Document input and when
                    ' GetWorksharingCentralModelPath gives no path.
                    If doc Is Nothing OrElse doc.GetWorksharingCentralModelPath() Is Nothing Then
                        Return Nothing
                    End If
                    Return doc.GetWorksharingCentralModelPath().CentralServerPath
                Case Else
                    ' Reached by any kind without a branch above, such as a newly added enum
                    ' value; the message embeds the enum name.
                    Throw New NotImplementedException(String.Format(My.Resources.StringResources.UnsupportedSpecialType, Me.SpecialType.ToString()))
            End Select
        End Function

        ''' <summary>
        ''' Builds the display form of a sheet's placed views: each view's ToDisplayString joined
        ''' with SeperatorInObjectList. Example: views shown as A and B give A, separator, B; a
        ''' sheet without views gives an empty string. PerformSheetOperation parses this same format
        ''' back.
        ''' </summary>
        Private Function InternGetPlacedViews(sheet As ViewSheet) As String
            Dim lst As List(Of String) = New List(Of String)()

            For Each viewId As ElementId In sheet.GetAllPlacedViews()
                Dim viewElem As Autodesk.Revit.DB.Element = sheet.Document.GetElement(viewId)
                lst.Add(Utils.Helpers.ToDisplayString(viewElem))
            Next

            Return String.Join(Utils.Constants.SeperatorInObjectList, lst)
        End Function

        Private Function InternGetVisibility(obj As Object) As Boolean
            ' False is returned, not Nothing, when there is no active view or obj is not an
            ' element; otherwise the result is the inverse of IsHidden in the active view.
            Dim activeView As View = Utils.MyRegistry.ActiveUIDocument.ActiveView

            If activeView Is Nothing Then Return False
            Dim elem As Autodesk.Revit.DB.Element = TryCast(obj, Autodesk.Revit.DB.Element)
            If elem Is Nothing Then Return False

            Return Not elem.IsHidden(activeView)
        End Function

        Private Function InternGetSurfaceTransparency(obj As Object) As Integer
            ' Passing True may attach an empty override to the element in the active view as a
            ' side effect of reading; 0 is returned when no override can be obtained.
            Dim ogs As OverrideGraphicSettings = Me.GetOverrideGraphicSettings(obj, True)

            If ogs Is Nothing Then Return 0
            Return ogs.Transparency
        End Function

        ''' <summary>
        ''' Returns the default Drawing.Color value when no override exists, the color is missing or
        ''' it is invalid; otherwise the RGB of the surface foreground pattern color with alpha
        ''' forced to 255.
        ''' </summary>
        Private Function InternGetSurfaceForegroundColor(obj As Object) As Drawing.Color
            Dim ogs As OverrideGraphicSettings = Me.GetOverrideGraphicSettings(obj, True)
            Dim retValue As Drawing.Color
            Dim color1 As Autodesk.Revit.DB.Color

            If (ogs Is Nothing) Then Return retValue
            color1 = ogs.SurfaceForegroundPatternColor

            If color1 Is Nothing Then Return retValue

            If color1.IsValid Then
                retValue = Drawing.Color.FromArgb(255, color1.Red, color1.Green, color1.Blue)
            End If

            Return retValue
        End Function

        ''' <summary>
        ''' Same steps as InternGetSurfaceForegroundColor but for the cut foreground pattern color.
        ''' </summary>
        Private Function InternGetCutForegroundColor(obj As Object) As Drawing.Color
            Dim ogs As OverrideGraphicSettings = Me.GetOverrideGraphicSettings(obj, True)
            Dim color1 As Autodesk.Revit.DB.Color
            Dim retValue As Drawing.Color

            If (ogs Is Nothing) Then Return retValue
            color1 = ogs.CutForegroundPatternColor

            If color1 Is Nothing Then Return retValue

            If color1.IsValid Then
                retValue = Drawing.Color.FromArgb(255, color1.Red, color1.Green, color1.Blue)
            End If

            Return retValue
        End Function

        ''' <summary>
        ''' Returns the category's line weight for cut or projection depending on SpecialType;
        ''' Nothing when obj is not a Category or the kind is neither line weight kind.
        ''' </summary>
        Private Function InternGetLineWeight(obj As Object) As Object

            Dim cat As Category = TryCast(obj, Category)
            If (cat Is Nothing) Then Return Nothing

            If (Me._specialType = SpecialParameterType.Category_LineWeight_Cut) Then
                Return cat.GetLineWeight(GraphicsStyleType.Cut)
            ElseIf Me._specialType = SpecialParameterType.Category_LineWeight_Projection Then
                Return cat.GetLineWeight(GraphicsStyleType.Projection)
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Applies to any FamilyInstance, though InternGetAllObjectTypes limits the kind to doors
        ''' and windows in VisibleForElement.
        ''' </summary>
        Private Function InternGetSwingDirection(obj As Object) As Object
            Dim swing As Boolean, hand As Boolean
            Dim fam As FamilyInstance = TryCast(obj, FamilyInstance)

            If fam Is Nothing Then Return Nothing

            swing = fam.FacingFlipped
            hand = fam.HandFlipped

            ' Right-handed when exactly one of the two flip flags is set. Example: FacingFlipped
            ' True and HandFlipped False gives Right-handed; both True or both False gives
            ' Left-handed.
            Return If(swing Xor hand, "Right-handed", "Left-handed")
        End Function

        ''' <summary>
        ''' Heights come from the element's model bounding box (Nothing passed as view). Returns
        ''' Nothing when obj is not an element or no box is available.
        ''' </summary>
        Private Function InternGetFeatureHeight(obj As Object) As Object
            Dim elem As Autodesk.Revit.DB.Element = TryCast(obj, Autodesk.Revit.DB.Element)
            If elem Is Nothing Then Return Nothing
            Dim boundRect As BoundingBoxXYZ
            Dim displayUnits As DisplayUnitType = elem.Document.GetUnits().GetFormatOptions(UnitType.UT_Length).DisplayUnits

            boundRect = elem.BoundingBox(Nothing)
            ' if it is a room, try ClosedShell method.
            Dim rm = TryCast(elem, Autodesk.Revit.DB.Architecture.Room)
            If Not rm Is Nothing Then
                Dim solids As List(Of Solid) = FilterForValidatedSolids(rm.ClosedShell)
                If solids.Count > 0 Then
                    ' For rooms, the box of the first solid FilterForValidatedSolids keeps from
                    ' ClosedShell replaces the element box; with no such solid the element box is
                    ' kept.
                    boundRect = solids.First().GetBoundingBox()
                End If
            End If

            If boundRect Is Nothing Then Return Nothing

            Select Case Me.SpecialType
                Case SpecialParameterType.Geometry_Max_Height
                    Return ToDoubleRounded(boundRect.Max.Z, displayUnits)
                Case SpecialParameterType.Geometry_Min_Height
                    Return ToDoubleRounded(boundRect.Min.Z, displayUnits)
                Case SpecialParameterType.Geometry_Center_Height
                    ' Midpoint of the box in Z. Example: Min.Z 0 and Max.Z 10 give 5 before
                    ' rounding.
                    Return ToDoubleRounded((boundRect.Min.Z + boundRect.Max.Z) / 2, displayUnits)
            End Select

            ' Reached only if this helper is called for a kind other than the three heights.
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns Nothing when obj is not an element or GetSolidsFromElement yields no solids, so
        ''' every caller below receives a non-empty list.
        ''' </summary>
        Private Function InternGetFeaturePoint(obj As Object) As Object
            Dim elem As Autodesk.Revit.DB.Element = TryCast(obj, Autodesk.Revit.DB.Element)
            Dim solidList As List(Of Solid)
            Dim centroid As XYZ
            If elem Is Nothing Then Return Nothing
            solidList = GetSolidsFromElement(elem)
            If solidList.Count > 0 Then
                Select Case Me.SpecialType
                    Case SpecialParameterType.Geometry_Volumne
                        Return Me.GetFeatureVolume(elem.Document, solidList)
                    Case SpecialParameterType.Geometry_SurfaceArea
                        Return Me.GetFeatureSurfaceArea(elem.Document, solidList)
                    Case SpecialParameterType.Geometry_Centroid, SpecialParameterType.Geometry_Centroid_X, SpecialParameterType.Geometry_Centroid_Y, SpecialParameterType.Geometry_Centroid_Z
                        centroid = Me.GetFeatureCentroid(elem.Document, solidList)
                        Select Case Me.SpecialType
                            Case SpecialParameterType.Geometry_Centroid
                                ' The combined centroid is formatted as text, which is why
                                ' GetAttributeType reports String for Geometry_Centroid but Double
                                ' for the single axes.
                                Return $"{centroid.X}, {centroid.Y}, {centroid.Z}"
                            Case SpecialParameterType.Geometry_Centroid_X
                                Return centroid.X
                            Case SpecialParameterType.Geometry_Centroid_Y
                                Return centroid.Y
                            Case SpecialParameterType.Geometry_Centroid_Z
                                Return centroid.Z
                        End Select
                End Select
            End If

            Return Nothing
        End Function

        Private Function GetFeatureVolume(aDoc As Document, aSolidList As List(Of Solid)) As Double
            Dim displayUnits As DisplayUnitType
            displayUnits = aDoc.GetUnits().GetFormatOptions(UnitType.UT_Volume).DisplayUnits

            ' Total volume over all solids, rounded with the document's volume display units.
            Return ToDoubleRounded(aSolidList.Sum(Function(it) it.Volume), displayUnits)
        End Function

        Private Function GetFeatureSurfaceArea(aDoc As Document, aSolidList As List(Of Solid)) As Double
            Dim displayUnits As DisplayUnitType
            displayUnits = aDoc.GetUnits().GetFormatOptions(UnitType.UT_Area).DisplayUnits

            ' Total surface area over all solids, rounded with the document's area display units.
            Return ToDoubleRounded(aSolidList.Sum(Function(it) it.SurfaceArea), displayUnits)
        End Function

        ''' <summary>
        ''' Volume-weighted average of the solids' centroids, each axis rounded with the length
        ''' display units. Example: centroid (0,0,0) with volume 2 and centroid (3,0,0) with volume
        ''' 1 give (3,0,0) / 3 = (1,0,0).
        ''' </summary>
        Private Function GetFeatureCentroid(aDoc As Document, aSolidList As List(Of Solid)) As XYZ
            Dim sum As XYZ, volumeSum As Double, displayUnits As DisplayUnitType
            Dim average As XYZ
            ' The query is deferred, so ComputeCentroid and Volume are evaluated once for the Sum
            ' below and again for ToList.
            Dim centroidList = From it In aSolidList
                               Select New Tuple(Of XYZ, Double)(it.ComputeCentroid(), it.Volume)
            displayUnits = aDoc.GetUnits().GetFormatOptions(UnitType.UT_Length).DisplayUnits
            volumeSum = centroidList.Sum(Function(it) it.Item2)

            sum = XYZ.Zero
            centroidList.ToList().ForEach(
                Sub(it)
                    sum += it.Item1 * it.Item2
                End Sub)
            average = sum / volumeSum
            Return New XYZ(ToDoubleRounded(average.X, displayUnits), ToDoubleRounded(average.Y, displayUnits), ToDoubleRounded(average.Z, displayUnits))
        End Function

        ''' <summary>
        ''' Makes the sheet's placed views match a separator-joined list of view display names.
        ''' Named views not yet on the sheet get new viewports; placed views whose name is absent
        ''' lose their viewports; names matching no non-template view are skipped. Returns False
        ''' only when obj is not a ViewSheet.
        ''' </summary>
        Private Function PerformSheetOperation(obj As Object, value As Object) As Boolean
            Dim sheet As ViewSheet = TryCast(obj, ViewSheet)
            Dim arrTypes As String()
            Dim sheetValue As String

            If sheet Is Nothing Then Return False
            sheetValue = CStr(value)
            ' Nothing or an empty value becomes an empty list, which removes every viewport from
            ' the sheet.
            If String.IsNullOrEmpty(sheetValue) Then
                sheetValue = String.Empty
            End If

            Try
                ' RemoveEmptyEntries drops empty pieces, e.g. from a trailing separator; each
                ' piece is trimmed before matching.
                arrTypes = sheetValue.Split(New List(Of String)() From {Utils.Constants.SeperatorInObjectList}.ToArray(), StringSplitOptions.RemoveEmptyEntries)
                ' This set becomes the list of views to delete: every named view already on the
                ' sheet is removed from it below, and whatever remains is deleted.
                Dim allPlacedViewsSheet = sheet.GetAllPlacedViews()
                Dim allDocViews = sheet.Document.GetElements(Of View)().Where(Function(v) Not v.IsTemplate)

                Dim listNewViewIds = New List(Of ElementId)()
                Dim outline As BoundingBoxUV = sheet.Outline

                For Each viewName As String In arrTypes
                    ' The first non-template view whose display string equals the trimmed name
                    ' wins, so views sharing a display string resolve to the same one.
                    Dim matchedView As View = allDocViews.FirstOrDefault(Function(it) Utils.Helpers.ToDisplayString(it) = viewName.Trim())
                    If Not matchedView Is Nothing Then
                        If allPlacedViewsSheet.Contains(matchedView.Id) Then
                            allPlacedViewsSheet.Remove(matchedView.Id)
                        Else
                            listNewViewIds.Add(matchedView.Id)
                        End If
                    End If
                Next

                If listNewViewIds.Count > 0 Then
                    For Each viewid In listNewViewIds
                        ' New viewports are spaced evenly along the outline diagonal at fraction
                        ' (i + 1) / (n + 1); VB's / yields a Double. Example: two new views on an
                        ' outline from (0,0) to (3,3) are placed at (1,1) and (2,2).
                        Dim position As UV = outline.Min.Add((outline.Max - outline.Min).Multiply((listNewViewIds.IndexOf(viewid) + 1) / (listNewViewIds.Count + 1)))
                        Viewport.Create(sheet.Document, sheet.Id, viewid, New XYZ(position.U, position.V, 0.0))
                    Next
                End If

                ' Deletion runs after creation and iterates the sheet's viewports, deleting those
                ' whose view is still in the leftover set.
                For Each viewportId As ElementId In sheet.GetAllViewports()
                    Dim vport As Viewport = DirectCast(sheet.Document.GetElement(viewportId), Viewport)
                    If allPlacedViewsSheet.Contains(vport.ViewId) Then
                        sheet.DeleteViewport(vport)
                    End If
                Next
            Catch ex As Exception
                ' Any failure, including a Revit API exception, is rethrown as
                ' InvalidDataException with the ExcelDataCorrupt message and the original message
                ' text.
                Throw New Exceptions.InvalidDataException(String.Format(My.Resources.StringResources.ExcelDataCorrupt, ex.Message))
            End Try

            Return True
        End Function

        ''' <summary>
        ''' Sets the display name and edit flags from the current kind. Only the kinds listed here
        ''' become writable, and each of them has a branch in InternSetValue. Flags a branch does
        ''' not assign keep the values they already had.
        ''' </summary>
        Private Sub UpdateContent()
            Me.Name = Utils.LabelHelper.GetLabelFor(Me._specialType)

            Select Case Me._specialType
                Case SpecialParameterType.Sheet_PlacedViews
                    Me.AllowList = True
                    Me.AllowNull = True
                    Me.Readonly = False
                Case SpecialParameterType.Graphic_CutFillColor,
                SpecialParameterType.Graphic_ProjectionFillColor,
                SpecialParameterType.Graphic_Transparency,
                SpecialParameterType.Graphic_Visibility
                    Me.AllowNull = True
                    Me.Readonly = False
                Case SpecialParameterType.Workset_Active
                    Me.Readonly = False
                Case SpecialParameterType.Category_LineWeight_Cut,
                SpecialParameterType.Category_LineWeight_Projection
                    Me.AllowNull = False
                    Me.Readonly = False
                Case Else
                    Me.Readonly = True
            End Select
        End Sub

        ''' <summary>
        ''' Categories a kind is limited to in VisibleForElement; an empty list means the kind is
        ''' not tied to specific categories.
        ''' </summary>
        Private Function InternGetAllObjectTypes() As List(Of BuiltInCategory)
            Dim lstCat As List(Of BuiltInCategory) = New List(Of BuiltInCategory)()

            Select Case Me.SpecialType
                Case SpecialParameterType.Sheet_PlacedViews, SpecialParameterType.Sheet_CountOfViews
                    lstCat.Add(BuiltInCategory.OST_Sheets)
                Case SpecialParameterType.Room_IsPlaced
                    lstCat.Add(BuiltInCategory.OST_Rooms)
                Case SpecialParameterType.View_PlacedOnSheet
                    lstCat.Add(BuiltInCategory.OST_Views)
                Case SpecialParameterType.Door_Swing_Direction
                    lstCat.Add(BuiltInCategory.OST_Doors)
                    lstCat.Add(BuiltInCategory.OST_Windows)
            End Select

            Return lstCat
        End Function

        ''' <summary>
        ''' Decided by the enum name: names starting with Category_ or Special_ map to Model
        ''' categories, any other name to Invalid.
        ''' </summary>
        Private Function InternGetAllCategoryType() As CategoryType
            Dim parStr As String = Me.SpecialType.ToString(), result As Boolean
            result = parStr.StartsWith("Category_")
            result = result Or parStr.StartsWith("Special_")
            Return If(result, CategoryType.Model, CategoryType.Invalid)
        End Function

        ''' <summary>
        ''' The value is parsed from its string form: "True" makes this workset active, "False" is
        ''' accepted and changes nothing, and anything unparseable returns False.
        ''' </summary>
        Private Function SetActiveWorkset(obj As Object, value As Object) As Boolean
            Dim isActive As Boolean, wset As Workset

            wset = TryCast(obj, Workset)
            If wset Is Nothing Then Return False

            If Not Boolean.TryParse(CStr(value), isActive) Then
                Return False
            End If

            If isActive Then
                Utils.MyRegistry.ActiveUIDocument.Document.GetWorksetTable().SetActiveWorksetId(wset.Id)
            End If

            Return True
        End Function

        ''' <summary>
        ''' Hides or unhides this one element in the active view. A value that is not a Boolean,
        ''' including Nothing, returns True without changing anything.
        ''' </summary>
        Private Function UpdateVisibility(obj As Object, value As Object) As Boolean
            Dim visibility As Boolean
            Dim activeView As View = Utils.MyRegistry.ActiveUIDocument.ActiveView
            Dim elemIds As List(Of ElementId)

            If activeView Is Nothing Then Return False
            Dim elem As Autodesk.Revit.DB.Element = TryCast(obj, Autodesk.Revit.DB.Element)
            If elem Is Nothing Then Return False

            If value Is Nothing OrElse Not TypeOf value Is Boolean Then Return True

            elemIds = New List(Of ElementId)()
            elemIds.Add(elem.Id)
            visibility = Convert.ToBoolean(value)
            If visibility Then
                activeView.UnhideElements(elemIds)
            Else
                activeView.HideElements(elemIds)
            End If

            Return True
        End Function

        ''' <summary>
        ''' Accepts numeric values from 0 to 100 inclusive; Convert.ToInt32 rounds fractions to the
        ''' nearest even integer, so 50.5 becomes 50. Anything else, or no available override,
        ''' returns False.
        ''' </summary>
        Private Function UpdateTransparency(obj As Object, value As Object) As Boolean
            Dim transparency As Integer
            Dim ogs As OverrideGraphicSettings = Me.GetOverrideGraphicSettings(obj, True)

            If ogs Is Nothing OrElse value Is Nothing OrElse (Not IsNumeric(value)) Then Return False
            transparency = Convert.ToInt32(value)
            If 0 <= transparency AndAlso transparency <= 100 Then
                Dim newOGS = ogs.SetSurfaceTransparency(transparency)
                Me.SetElementOverrideGraphicSetting(obj, newOGS)
                Return True
            End If

            Return False
        End Function

        ''' <summary>
        ''' Returns Nothing for non-elements, view-specific elements (OwnerViewId set), when there
        ''' is no active view, or when the active view does not allow graphic overrides. Callers of
        ''' the set helpers rely on a non-Nothing result meaning an element and an active view
        ''' exist.
        ''' </summary>
        Private Function GetOverrideGraphicSettings(obj As Object, createIfMissing As Boolean) As OverrideGraphicSettings
            Dim activeView As View, elem As Autodesk.Revit.DB.Element, ogs As OverrideGraphicSettings

            elem = TryCast(obj, Autodesk.Revit.DB.Element)
            If elem Is Nothing Then Return Nothing
            If elem.OwnerViewId <> ElementId.InvalidElementId Then Return Nothing

            activeView = Utils.MyRegistry.ActiveUIDocument.ActiveView
            If activeView Is Nothing Then Return Nothing

            If Not activeView.AreGraphicsOverridesAllowed() Then Return Nothing
            ogs = activeView.GetElementOverrides(elem.Id)

            ' When no override comes back and createIfMissing is set, an empty
            ' OverrideGraphicSettings is applied to the element before being returned.
            If ogs Is Nothing And createIfMissing Then
                ogs = New OverrideGraphicSettings()
                activeView.SetElementOverrides(elem.Id, ogs)
            End If

            Return ogs
        End Function

        ''' <summary>
        ''' Writes the override to the active view. Its callers invoke it only after
        ''' GetOverrideGraphicSettings returned a value, which has already checked that obj is an
        ''' element and an active view exists.
        ''' </summary>
        Private Sub SetElementOverrideGraphicSetting(obj As Object, ogs As OverrideGraphicSettings)
            Dim elem As Autodesk.Revit.DB.Element = CType(obj, Autodesk.Revit.DB.Element)
            Dim activeView As View = Utils.MyRegistry.ActiveUIDocument.ActiveView

            activeView.SetElementOverrides(elem.Id, ogs)
        End Sub

        ''' <summary>
        ''' Dispatches writes by kind; kinds without a branch, which UpdateContent marks read-only,
        ''' return False.
        ''' </summary>
        Protected Overrides Function InternSetValue(obj As Object, value As Object) As Boolean
            Dim expType As SpecialParameterType = Me.SpecialType
            Select Case expType
                Case SpecialParameterType.Workset_Active
                    Return Me.SetActiveWorkset(obj, value)
                Case SpecialParameterType.Sheet_PlacedViews
                    Return Me.PerformSheetOperation(obj, value)
                Case SpecialParameterType.Graphic_CutFillColor
                    Return Me.InternSetForegroundCutColor(obj, value)
                Case SpecialParameterType.Graphic_ProjectionFillColor
                    Return Me.InternSetForegroundSurfaceColor(obj, value)
                Case SpecialParameterType.Graphic_Transparency
                    Return Me.UpdateTransparency(obj, value)
                Case SpecialParameterType.Graphic_Visibility
                    Return Me.UpdateVisibility(obj, value)
                Case SpecialParameterType.Category_LineWeight_Projection,
                SpecialParameterType.Category_LineWeight_Cut
                    Return Me.InternSetLineWeight(obj, value)
                Case Else
                    Return False
            End Select
        End Function

        ''' <summary>
        ''' Besides the surface foreground color, the first fill pattern whose pattern is a solid
        ''' fill is assigned as the surface foreground pattern; without such a pattern only the
        ''' color changes. The alpha of the Drawing.Color is dropped.
        ''' </summary>
        Private Function InternSetForegroundSurfaceColor(obj As Object, value As Object) As Boolean
            Dim retValue As Boolean
            Dim ogs As OverrideGraphicSettings = Me.GetOverrideGraphicSettings(obj, True)

            If ogs Is Nothing Then Return False
            ' retValue is still False here, so a missing value or one that is not a Drawing.Color
            ' reports failure without writing.
            If value Is Nothing OrElse Not TypeOf value Is Drawing.Color Then Return retValue

            Dim drawingColor As Drawing.Color = CType(value, Drawing.Color)
            ogs = ogs.SetSurfaceForegroundPatternColor(New Autodesk.Revit.DB.Color(drawingColor.R, drawingColor.G, drawingColor.B))

            ' setting pattern
            Dim elem As Autodesk.Revit.DB.Element = CType(obj, Autodesk.Revit.DB.Element)
            Dim fillElem As FillPatternElement = elem.Document.GetElements(Of FillPatternElement)() _
                .FirstOrDefault(Function(it) it.GetFillPattern().IsSolidFill)
            If Not fillElem Is Nothing Then
                ogs = ogs.SetSurfaceForegroundPatternId(fillElem.Id)
            End If

            Me.SetElementOverrideGraphicSetting(obj, ogs)
            retValue = True
            Return retValue
        End Function

        ''' <summary>
        ''' Unlike the surface setter, only the cut foreground color is set; the cut pattern is left
        ''' unchanged. Returns False for a missing or non-Color value.
        ''' </summary>
        Private Function InternSetForegroundCutColor(obj As Object, value As Object) As Boolean
            Dim retValue As Boolean
            Dim ogs As OverrideGraphicSettings = Me.GetOverrideGraphicSettings(obj, True)

            If ogs Is Nothing Then Return False

            If value IsNot Nothing AndAlso TypeOf value Is Drawing.Color Then
                Dim drawingColor As Drawing.Color = CType(value, Drawing.Color)
                Dim newOgs As OverrideGraphicSettings = ogs.SetCutForegroundPatternColor(New Autodesk.Revit.DB.Color(drawingColor.R, drawingColor.G, drawingColor.B))
                Me.SetElementOverrideGraphicSetting(obj, newOgs)
                retValue = True
            End If

            Return retValue
        End Function

        ''' <summary>
        ''' Requires a Category and a numeric value that converts to a positive integer;
        ''' Convert.ToInt32 rounds, so 2.5 becomes 2. Zero and negative weights return False without
        ''' a change.
        ''' </summary>
        Private Function InternSetLineWeight(obj As Object, value As Object) As Boolean
            Dim cat As Category
            Dim lineWeight As Integer
            cat = TryCast(obj, Category)
            If cat Is Nothing Then Return False
            If value Is Nothing Then Return False
            If Not IsNumeric(value) Then Return False
            lineWeight = Convert.ToInt32(value)
            If lineWeight <= 0 Then Return False

            If Me._specialType = SpecialParameterType.Category_LineWeight_Cut Then
                cat.SetLineWeight(lineWeight, GraphicsStyleType.Cut)
            ElseIf Me._specialType = SpecialParameterType.Category_LineWeight_Projection Then
                cat.SetLineWeight(lineWeight, GraphicsStyleType.Projection)
            Else
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' Equal only when the base comparison succeeds and both instances have the same
        ''' SpecialType.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            Dim val As Boolean
            val = MyBase.Equals(obj)
            If (Not val) OrElse (Not Me.SpecialType = CType(obj, SpecialParameter).SpecialType) Then
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' The .NET type each kind's value has; it must match what InternGetValue returns, e.g.
        ''' Count returns the integer 1 and Geometry_Centroid returns text. Kinds without a branch
        ''' throw.
        ''' </summary>
        Public Overrides Function GetAttributeType() As Type

            Select Case Me.SpecialType
                Case SpecialParameterType.Category_LineWeight_Cut,
                     SpecialParameterType.Category_LineWeight_Projection,
                     SpecialParameterType.Graphic_Transparency,
                     SpecialParameterType.Sheet_CountOfViews,
                     SpecialParameterType.Workset_CountOfElements
                    Return GetType(System.Int32)
                Case SpecialParameterType.Geometry_Center_Height,
                     SpecialParameterType.Geometry_Max_Height,
                     SpecialParameterType.Geometry_Min_Height,
                     SpecialParameterType.Geometry_Volumne,
                     SpecialParameterType.Geometry_SurfaceArea,
                     SpecialParameterType.Geometry_Centroid_X,
                     SpecialParameterType.Geometry_Centroid_Y,
                     SpecialParameterType.Geometry_Centroid_Z
                    Return GetType(System.Double)
                Case SpecialParameterType.Graphic_CutFillColor,
                     SpecialParameterType.Graphic_ProjectionFillColor
                    Return GetType(System.Drawing.Color)
                Case SpecialParameterType.Graphic_Visibility,
                     SpecialParameterType.Room_IsPlaced,
                     SpecialParameterType.View_PlacedOnSheet,
                     SpecialParameterType.Workset_Active
                    Return GetType(System.Boolean)
                Case SpecialParameterType.PreviewImage
                    Return GetType(System.Drawing.Image)
                Case SpecialParameterType.Sheet_PlacedViews,
                     SpecialParameterType.Geometry_Centroid,
                     SpecialParameterType.Door_Swing_Direction,
                     SpecialParameterType.Document_Central_Path
                    Return GetType(System.String)
                Case SpecialParameterType.Count,
                     SpecialParameterType.CountOfInstance
                    Return GetType(System.Int32)
                Case Else
                    Throw New NotImplementedException(String.Format(My.Resources.StringResources.UnknownType, Me.SpecialType.ToString()))
            End Select
        End Function

#Region "Methods dealing with Elements."

        ''' <summary>
        ''' For Sheet_PlacedViews, the candidates are the non-template views for which
        ''' View_PlacedOnSheet would report False; every other kind returns Nothing.
        ''' </summary>
        Public Overloads Function GetSelectionList(revitdoc As Autodesk.Revit.DB.Document) As List(Of Autodesk.Revit.DB.Element)
            Select Case Me.SpecialType
                Case SpecialParameterType.Sheet_PlacedViews
                    Return revitdoc.GetElements(Of View)().Where(Function(v) Not v.IsTemplate) _
                            .Cast(Of Autodesk.Revit.DB.Element)() _
                            .Where(Function(it) String.IsNullOrEmpty(it.Parameter(CType(-1005206, BuiltInParameter)).AsString())).ToList()
                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' Decides whether this kind applies to an element, checked in order: Count always does;
        ''' names starting with Count_ or Get_ never do; element types accept only the kinds in
        ''' _allowedSheetParameters; filter elements only Special_ names. Example:
        ''' Door_Swing_Direction on a window matches OST_Windows and is True; on a wall it fails
        ''' both the category list and the Invalid category type and is False.
        ''' </summary>
        Public Function VisibleForElement(elem As Autodesk.Revit.DB.Element) As Boolean
            Dim elemCategory As Category, allBuiltInCategory As List(Of BuiltInCategory), catType As CategoryType

            If Me.SpecialType = SpecialParameterType.Count Then
                Return True
            End If

            If Me.SpecialType.ToString().StartsWith("Count_") Then
                Return False
            End If

            If Me.SpecialType.ToString().StartsWith("Get_") Then
                Return False
            End If

            If TypeOf elem Is ElementType Then
                Return Me._allowedSheetParameters.Contains(Me.SpecialType)
            ElseIf TypeOf elem Is FilterElement Then
                Return Me.SpecialType.ToString().StartsWith("Special_")
            End If

            elemCategory = elem.Category
            allBuiltInCategory = Me.InternGetAllObjectTypes()
            catType = Me.InternGetAllCategoryType()

            ' The kinds that apply to element types are excluded from all other elements.
            If Me._allowedSheetParameters.Contains(Me.SpecialType) Then
                Return False
            End If

            ' A kind tied to neither a category list nor a category type applies to every element.
            If (allBuiltInCategory.Count = 0) And catType = CategoryType.Invalid Then
                Return True
            End If

            ' Otherwise the element's category must be in the list or have the kind's category
            ' type; elements without a category are excluded.
            If elemCategory Is Nothing OrElse Not (allBuiltInCategory.Contains(CType(elemCategory.Id.IntegerValue, BuiltInCategory)) Or (elemCategory.CategoryType = catType)) Then
                Return False
            End If

            Return True
        End Function

#End Region
    End Class

End Namespace
