' Wraps a Revit element parameter as a typed, readable and writable table attribute.
' CreateParameter builds the shared, project or built-in subclass for a given Parameter and fixes
' its ParameterType. That type drives GetAttributeType and GetSelectionList. Reads and writes
' enter through InternGetValue and InternSetValue, which hand the element to GetValue and
' SetValue; each of those resolves the Parameter through the subclass's GetParameter. SetValue
' converts text back to element ids by matching element labels against the list GetSelectionList
' offers, so both methods must agree on how related elements are labelled.
Imports Autodesk.Revit.DB
Imports Wellalor.RevitAddin.Tables.Utils.LabelHelper
Imports Wellalor.RevitAddin.Tables.Exceptions

Namespace Wellalor.RevitAddin.Tables.Data
    Public MustInherit Class ElementParameter
        Inherits ObjectAttribute

        Public Const Double_Tolerance As Double = 0.0000001

        ''' <summary>
        ''' Subclasses find this attribute's Parameter on the given element. Returning Nothing makes
        ''' reads yield Nothing and writes return False.
        ''' </summary>
        Public MustOverride Function GetParameter(ByVal element As Element) As Parameter

        ''' <summary>
        ''' Set by CreateParameter and never left as the definition's Invalid type there.
        ''' GetAttributeType and GetSelectionList both branch on it.
        ''' </summary>
        Public Property ParameterType As ParameterType

        ''' <summary>
        ''' Shared parameters are keyed by GUID. Non-shared ones are cast to InternalDefinition, and
        ''' a BuiltInParameter of INVALID marks a project parameter rather than a built-in one.
        ''' </summary>
        Public Shared Function CreateParameter(ByVal parameter As Parameter, Optional ByVal source As AttributeSource = AttributeSource.Element) As ElementParameter

            Dim result As ElementParameter = Nothing
            If parameter.IsShared Then
                result = SharedParameter.Create(parameter.GUID, parameter.Definition, source)
            Else
                Dim internalDef As InternalDefinition = CType(parameter.Definition, InternalDefinition)
                If internalDef.BuiltInParameter = BuiltInParameter.INVALID Then
                    result = ProjectParameter.Create(parameter.Definition, source)
                Else
                    result = InternParameter.Create(internalDef.BuiltInParameter, internalDef.ParameterType, source, False)
                End If
            End If

            ' Shared parameters are never marked read-only here, even when Revit reports them as
            ' read-only.
            result.Readonly = parameter.IsReadOnly And Not parameter.IsShared
            ' When the definition has no type, one is inferred from storage. For example, a
            ' Double-stored parameter becomes Number, so GetAttributeType then reports Double;
            ' ElementId and String storage both fall to Text.
            If parameter.Definition.ParameterType = ParameterType.Invalid Then
                Select Case parameter.StorageType
                    Case StorageType.Double
                        result.ParameterType = ParameterType.Number
                    Case StorageType.Integer
                        result.ParameterType = ParameterType.Integer
                    Case Else
                        result.ParameterType = ParameterType.Text
                End Select

            ElseIf parameter.Definition.ParameterType = CType(105, ParameterType) Then
                result.ParameterType = ParameterType.Number

            Else
                result.ParameterType = parameter.Definition.ParameterType
            End If
            Return result
        End Function

        ''' <summary>
        ''' Invalid, text-like, material, family type and image types map to String, matching the
        ''' labels GetValue returns for them. Integer and NumberOfPoles map to Int32 and YesNo to
        ''' Boolean. Every other type, listed or not, maps to Double.
        ''' </summary>
        Public Overrides Function GetAttributeType() As Type
            Select Case ParameterType
                Case ParameterType.Invalid
                    Return GetType(String)
                Case ParameterType.Text, ParameterType.URL, ParameterType.MultilineText
                    Return GetType(String)
                Case ParameterType.Material, ParameterType.FamilyType, ParameterType.Image
                    Return GetType(String)
                Case ParameterType.Integer, ParameterType.NumberOfPoles
                    Return GetType(Int32)
                Case ParameterType.YesNo
                    Return GetType(Boolean)
                Case ParameterType.Number, ParameterType.Area, ParameterType.Volume, ParameterType.Angle,
                    ParameterType.Force, ParameterType.AreaForce, ParameterType.Moment,
                    ParameterType.FixtureUnit, ParameterType.LoadClassification
                    Return GetType(Double)
                Case Else
                    Return GetType(Double)
            End Select
        End Function

        ''' <summary>
        ''' Only Revit elements are accepted; any other object raises InvalidArgumentException
        ''' naming its runtime type.
        ''' </summary>
        Protected Overrides Function InternGetValue(obj As Object) As Object
            If Not TypeOf obj Is Element Then
                Throw New InvalidArgumentException(String.Format("Invalid element type {0}.", obj.GetType().Name))
            End If
            Dim elem As Element = CType(obj, Element)
            Return GetValue(elem)
        End Function

        Protected Overrides Function InternSetValue(obj As Object, value As Object) As Boolean
            If Not TypeOf obj Is Element Then
                Throw New InvalidArgumentException(String.Format("Invalid element type {0}.", obj.GetType().Name))
            End If
            Dim elem As Element = CType(obj, Element)
            Return SetValue(elem, value)
        End Function

        ''' <summary>
        ''' Appends the parameter type's label to the base text. If looking up the label throws, the
        ''' enum name is used instead, so ToString does not fail on an unlabelled type.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim result As String = MyBase.ToString()
            If Me.ParameterType <> ParameterType.Invalid Then
                Try
                    result = result & ": " & LabelUtils.GetLabelFor(Me.ParameterType)
                Catch ex As Exception
                    result = result & ": " & Me.ParameterType.ToString()
                End Try
            End If
            Return result
        End Function

        ''' <summary>
        ''' Returns the elements a user may pick for this attribute, or Nothing when no fixed list
        ''' applies. SetValue also uses this list to turn a label back into an element id.
        ''' </summary>
        Public Overloads Function GetSelectionList(revitdoc As Document, category As BuiltInCategory) As System.Collections.Generic.List(Of Element)
            If Me.ParameterType = ParameterType.Material Then
                Return revitdoc.GetElements(GetType(Material))
            End If
            If Me.ParameterType = ParameterType.Image Then
                Return revitdoc.GetElements(GetType(ImageType))
            End If
            ' Built-in parameters are matched by raw numeric id. Any id not listed below returns
            ' Nothing.
            If TypeOf Me Is InternParameter Then
                Select Case CType(Me, InternParameter).BuiltinParameter
                    Case CType(-1002050, BuiltInParameter)
                        'Title Block
                        If Source = AttributeSource.TitleBlock Then
                            category = BuiltInCategory.OST_TitleBlocks
                        End If
                        ' With a title block source, the category passed in is replaced first. An
                        ' INVALID category gives no list, and one specific category is served by
                        ' filtered view family types instead of a category query.
                        Select Case category
                            Case BuiltInCategory.INVALID
                                Return Nothing
                            Case CType(-2000279, BuiltInCategory)
                                Return revitdoc.GetElements(Of ViewFamilyType)().Where(Function(it As ViewFamilyType) IsViewType(it)).Cast(Of Element)().ToList()
                            Case Else
                                Return revitdoc.GetElementsOfCategory(category, False)
                        End Select

                    Case CType(-1001107, BuiltInParameter), CType(-1001103, BuiltInParameter), CType(-1005166, BuiltInParameter)
                        Return revitdoc.GetElementsOfCategory(BuiltInCategory.OST_Levels, True)

                    Case CType(-1012113, BuiltInParameter), CType(-1012100, BuiltInParameter), CType(-1012101, BuiltInParameter), CType(-1012102, BuiltInParameter)
                        Return revitdoc.GetElements(GetType(Phase))

                    Case CType(-1005176, BuiltInParameter), CType(-1005199, BuiltInParameter), CType(-1008210, BuiltInParameter)
                        Return revitdoc.GetElements(Of Autodesk.Revit.DB.View)().Where(Function(it As Autodesk.Revit.DB.View) it.IsTemplate).Cast(Of Element)().ToList()

                    Case CType(-1012201, BuiltInParameter), CType(-1012202, BuiltInParameter)
                        Return revitdoc.GetElementsOfCategory(CType(-2006000, BuiltInCategory), True)
                End Select
                Return Nothing
            End If

            ' A project parameter with no type is looked up as the key parameter of a key schedule
            ' with the same name. The elements owned by that schedule's view become the choices.
            If TypeOf Me Is ProjectParameter AndAlso Me.ParameterType = ParameterType.Invalid Then
                Dim keySchedule As ViewSchedule = revitdoc.GetElements(Of ViewSchedule)().FirstOrDefault(Function(it As ViewSchedule) it.Definition.IsKeySchedule AndAlso it.KeyScheduleParameterName = Name)
                If keySchedule IsNot Nothing Then
                    Using fc As New FilteredElementCollector(revitdoc, keySchedule.Id)
                        Return fc.ToElements().ToList()
                    End Using
                End If
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Converts the raw parameter value into the shape GetAttributeType promises: text, label,
        ''' integer, Boolean or Double.
        ''' </summary>
        Private Function GetValue(ByVal a As Element) As Object

            If a Is Nothing Then
                Throw New InvalidArgumentException("Element is Missing")
            End If
            Dim parameter = GetParameter(a)

            If parameter Is Nothing Then
                Return Nothing
            End If

            Select Case parameter.StorageType
                Case StorageType.String
                    Return parameter.AsString()

                Case StorageType.ElementId
                    ' The display text is kept as a fallback for unset or unresolvable references.
                    Dim viewId As String = parameter.AsValueString()

                    'If Not View Id
                    If (parameter.AsElementId() Is Nothing) Or (parameter.AsElementId() = ElementId.InvalidElementId) Then
                        ' The text shown for an empty reference is recorded for this attribute.
                        ' SetValue can then recognise it and clear the reference.
                        SetNullText(Me, viewId)
                        Return viewId
                    ElseIf CType(parameter.Definition, InternalDefinition).BuiltInParameter = CType(-1002100, BuiltInParameter) Then
                        ' For this one built-in parameter, the element's own integer id is
                        ' returned, not the referenced one.
                        Return a.Id.IntegerValue
                    Else
                        Dim relElem = a.Document.GetElement(parameter.AsElementId())
                        If Not relElem Is Nothing Then
                            ' A resolvable reference is shown by its element label, the same label
                            ' GetElelementFromSelect matches against when writing.
                            Return relElem.ElementLabel()
                        End If
                        Return viewId
                    End If

                Case StorageType.Integer
                    Dim result As Int32 = parameter.AsInteger()
                    ' Yes/No values read as True for any nonzero integer.
                    If parameter.Definition.ParameterType = ParameterType.YesNo Then
                        Return result <> 0
                    ElseIf TypeOf Me Is InternParameter AndAlso Wellalor.RevitAddin.Tables.Utils.Constants.ShowValueStringBuiltinParameters.Contains(CType(Me, InternParameter).BuiltinParameter) Then
                        Return parameter.AsValueString()
                    End If
                    Return result

                Case StorageType.Double

                    If UseDisplayUnit Then
                        Return ToDoubleRounded(parameter.AsDouble(), parameter.DisplayUnitType)
                    Else
                        Return parameter.AsDouble()
                    End If
            End Select

            ' Storage types not handled above read as Nothing.
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns whether the element was changed. The incoming value is compared with GetValue's
        ''' output, so it should come in the same form: a label, a Boolean or a display-unit number.
        ''' </summary>
        Private Function SetValue(a As Element, c As Object) As Boolean

            If a Is Nothing Then
                Throw New InvalidArgumentException("Element is Missing")
            End If
            Dim parameter = GetParameter(a)
            If parameter Is Nothing Then
                Return False
            End If
            Dim currentValue As Object = GetValue(a)
            If Utils.Helpers.ValuesEqual(c, currentValue) Then
                Return False
            End If
            If parameter.IsReadOnly And Not parameter.IsShared Then
                Return True
            End If

            ' Values are coerced per storage type. Unparseable text either falls back to Revit's
            ' SetValueString or throws, depending on the branch.
            Select Case parameter.StorageType
                Case StorageType.[String]
                    Dim stringValue As String = CStr(c)
                    Return parameter.[Set](stringValue)

                Case StorageType.ElementId
                    Dim valueText As String = CStr(c)
                    Dim value As ElementId = Nothing
                    ' Empty text, or text equal to the recorded empty-reference text, clears the
                    ' reference to InvalidElementId. Other text is resolved by label; if no label
                    ' matches, value stays Nothing.
                    If String.IsNullOrEmpty(valueText) Then
                        value = ElementId.InvalidElementId
                    Else
                        Dim nullText As String = GetNullTextFor(Me)
                        If String.IsNullOrEmpty(nullText) OrElse valueText <> nullText Then
                            Dim reference As Element = GetElelementFromSelect(a, CStr(c))
                            If reference IsNot Nothing Then
                                value = reference.Id
                            End If
                        Else
                            value = ElementId.InvalidElementId
                        End If
                    End If

                    If value IsNot Nothing Then
                        ' Setting the same id again is reported as no change.
                        If parameter.AsElementId() = value Then
                            Return False
                        End If
                        Return parameter.[Set](value)
                    End If
                    ' When no element label matched, Revit is asked to parse the text itself.
                    ' InvalidArgumentException is thrown only if that also fails.
                    If parameter.SetValueString(CStr(c)) Then
                        Return True
                    End If
                    Throw New InvalidArgumentException("Invalid Value Type.")

                Case StorageType.Integer
                    ' Integers are set directly, and Booleans become 1 or 0 only for Yes/No
                    ' parameters. For example, "12" on an ordinary integer parameter parses to 12
                    ' and is set.
                    If TypeOf c Is Integer Then
                        Return parameter.[Set](CInt(c))
                    End If
                    If TypeOf c Is Boolean And parameter.Definition.ParameterType = ParameterType.YesNo Then
                        If CBool(c) Then
                            Return parameter.[Set](1)
                        End If
                        Return parameter.[Set](0)
                    End If
                    ' Parameters that read as value strings are written back by translating their
                    ' text into an id. If the translation fails, the final SetValueString line is
                    ' tried.
                    If TypeOf Me Is InternParameter AndAlso Wellalor.RevitAddin.Tables.Utils.Constants.ShowValueStringBuiltinParameters.Contains(CType(Me, InternParameter).BuiltinParameter) Then
                        Dim idValue As Integer? = GetIntegerValueFromText(a.Document, CType(Me, InternParameter).BuiltinParameter, CStr(c))
                        If idValue.HasValue Then
                            Return parameter.[Set](idValue.Value)
                        End If
                    Else
                        Dim intValue As Integer
                        If Integer.TryParse(Convert.ToString(c), intValue) Then
                            Return parameter.[Set](intValue)
                        End If
                    End If
                    ' A Nothing value reports no change, without throwing.
                    Return c IsNot Nothing AndAlso parameter.SetValueString(c.ToString())

                Case StorageType.Double
                    Dim d As Double
                    ' Non-Double input is parsed with Double.TryParse under the current culture,
                    ' and text that does not parse throws. With display units on, the number is
                    ' taken as a display value and converted to Revit's internal units before Set.
                    If TypeOf c Is Double Then
                        d = CDbl(c)
                    ElseIf Not Double.TryParse(Convert.ToString(c), d) Then
                        Throw New InvalidArgumentException("Invalid numeric value.")
                    End If
                    If UseDisplayUnit Then
                        d = UnitUtils.ConvertToInternalUnits(d, parameter.DisplayUnitType)
                    End If
                    Return parameter.[Set](d)

                Case Else
                    ' Storage types not handled above, such as None, cannot be written and throw
                    ' InvalidOperationException.
                    Throw New InvalidOperationException(String.Format("No parameter found for Definition name {0}.", parameter.Definition.Name))
            End Select
        End Function

        ''' <summary>
        ''' Only one built-in id is translated: its text is matched exactly against user workset
        ''' names and yields that workset's integer id. Any other id, or an unknown name, gives
        ''' Nothing.
        ''' </summary>
        Private Function GetIntegerValueFromText(revitdoc As Document, parameterId As BuiltInParameter, text As String) As Integer?
            Select Case parameterId
                Case CType(-1002053, BuiltInParameter)
                    Dim worksets As System.Collections.Generic.List(Of Workset) = CollectWorksets(revitdoc, WorksetKind.UserWorkset)
                    Dim workset As Workset = worksets.FirstOrDefault(Function(it As Workset) it.Name = text)
                    If workset IsNot Nothing Then
                        Return workset.Id.IntegerValue
                    End If
            End Select
            Return Nothing
        End Function

        Private Function GetElelementFromSelect(a As Element, ByVal text As String) As Element
            Dim documentVar As Document = a.Document
            ' Elements without a category use -1, which casts to a BuiltInCategory that
            ' GetSelectionList treats like any other value.
            Dim catId As Integer = If(a.Category Is Nothing, -1, a.Category.Id.IntegerValue)
            Dim category1 As BuiltInCategory = CType(catId, BuiltInCategory)
            Dim selectionList As System.Collections.Generic.List(Of Element) = Nothing

            ' For this built-in id, the candidates are the element's valid types from
            ' GetValidTypes rather than the category-based selection list.
            If TypeOf Me Is InternParameter AndAlso CType(Me, InternParameter).BuiltinParameter = CType(-1002050, BuiltInParameter) Then
                selectionList = a.GetValidTypes().Select(Function(id As ElementId) a.Document.GetElement(id)).ToList()
            Else
                selectionList = GetSelectionList(documentVar, category1)
            End If

            If selectionList Is Nothing OrElse selectionList.Count = 0 Then
                Return Nothing
            End If
            ' Returns the first candidate whose label equals the text exactly, or Nothing when
            ' none matches or no list exists.
            Return selectionList.FirstOrDefault(Function(it As Element) it.ElementLabel() = text)
        End Function
    End Class
End Namespace
