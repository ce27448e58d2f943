' Resolves which Revit object an attribute reads from or writes to, then hands the actual get or
' set to a concrete subclass. GetValue and SetValue both call GetObjectFromSource, which
' optionally passes the input through the Parent attribute first. It then walks from the element
' to the object named by Source, such as its type, host, level, room, title block, project
' information or analytical model. InternGetValue and InternSetValue then act on that object.
' Clone, Equals and GetHashCode give value semantics keyed on the concrete type, Source and Name,
' while Host and LastErrorText are runtime state kept out of XML.
Imports System.Reflection
Imports System.Xml.Serialization
Imports Autodesk.Revit.DB
Imports Wellalor.RevitAddin.Tables.Exceptions

Namespace Wellalor.RevitAddin.Tables.Data
    ''' <summary>
    ''' The XmlInclude list lets XmlSerializer write and read any of these six concrete subclasses
    ''' through an ObjectAttribute-typed member.
    ''' </summary>
    <XmlInclude(GetType(ClassProperty))>
    <XmlInclude(GetType(SpecialParameter))>
    <XmlInclude(GetType(ProjectParameter))>
    <XmlInclude(GetType(InternParameter))>
    <XmlInclude(GetType(SharedParameter))>
    <XmlInclude(GetType(CalculationAttribute))>
    Public MustInherit Class ObjectAttribute
        Implements ICloneable

        ''' <summary>
        ''' Source is not assigned here and keeps its enum default; UseDisplayUnit is the only flag
        ''' that starts True.
        ''' </summary>
        Protected Sub New()
            AllowNull = False
            AllowList = False
            [Readonly] = False
            IsRequired = False
            FilterTag = AttributeFilterTag.None
            IsFeature = False
            UseDisplayUnit = True
            Parent = Nothing
            HideSource = False
        End Sub

        Private _name As String

        ''' <summary>
        ''' Setting Name also overwrites Text through its backing field, so a distinct caption must
        ''' be assigned after Name, as Clone does.
        ''' </summary>
        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
                _Text = value
            End Set
        End Property

        Public Property Text As String
        Public Property Source As AttributeSource
        Public Property AllowNull As Boolean
        Public Property AllowList As Boolean
        Public Property [Readonly] As Boolean
        Public Property IsRequired As Boolean
        Public Property FilterTag As AttributeFilterTag
        Public Property IsFeature As Boolean
        Public Property UseDisplayUnit As Boolean
        ''' <summary>
        ''' When set, GetObjectFromSource first replaces the input object with Parent.GetValue of
        ''' it, so attributes can chain, each reading from the previous one's value.
        ''' </summary>
        Public Property Parent As ObjectAttribute
        Public Property HideSource As Boolean

        ''' <summary>
        ''' Only consulted for room sources, where a TableColumn host supplies the phase name
        ''' through its table's ElementCollection filter data.
        ''' </summary>
        <XmlIgnore>
        Public Property Host As ConnectedObject

        <XmlIgnore>
        Public Property LastErrorText As String

        Public Property CalcFunction As String

        ''' <summary>
        ''' With Source Element or HideSource set, only Text is shown; otherwise the label for
        ''' Source is placed directly before Text, with no separator added here.
        ''' </summary>
        Public ReadOnly Property DisplayText As String
            Get
                If Source = AttributeSource.Element Or HideSource Then
                    Return Text
                End If
                Return String.Format("{0}{1}", Utils.LabelHelper.GetLabelFor(Source), Text)
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing when the source object cannot be found, for example an element without a
        ''' host or level; exceptions from GetObjectFromSource are not caught.
        ''' </summary>
        Public Function GetValue(obj As Object) As Object
            Dim aobj = GetObjectFromSource(obj)
            If aobj Is Nothing Then
                Return Nothing
            End If

            Dim value = InternGetValue(aobj)
            Return value
        End Function

        Public Function SetValue(obj As Object, value As Object) As Boolean
            ' The double negation reduces to: expert mode is on, or Source is Element or
            ' ProjectInfo. Outside expert mode, writes through any other source return False
            ' without touching the model.
            If Not (Not My.Settings.GlobalSettings.IsExpertMode And Not (Source = AttributeSource.Element Or Source = AttributeSource.ProjectInfo)) Then
                Dim aobj = GetObjectFromSource(obj)
                If aobj IsNot Nothing Then
                    Return InternSetValue(aobj, value)
                End If
            End If

            Return False
        End Function

        Public ReadOnly Property [Self] As ObjectAttribute
            Get
                Return Me
            End Get
        End Property

        ''' <summary>
        ''' Base attributes offer no fixed choices; Nothing means no selection list.
        ''' </summary>
        Public Overridable Function GetSelectionList() As List(Of Object)
            Return Nothing
        End Function

        Public MustOverride Function GetAttributeType() As Type
        Protected MustOverride Function InternSetValue(obj As Object, value As Object) As Boolean
        Protected MustOverride Function InternGetValue(obj As Object) As Object

        ''' <summary>
        ''' Throws ArgumentNullException for a null input, InvalidArgumentException when the object
        ''' is neither a Document handled here nor an Element, and NotSupportedException for a
        ''' Source with no branch below.
        ''' </summary>
        Public Function GetObjectFromSource(obj As Object) As Object
            ' Cleared on every call so LastErrorText only reflects the most recent resolution.
            LastErrorText = String.Empty

            If obj Is Nothing Then
                Throw New ArgumentNullException(NameOf(obj))
            End If

            If Parent IsNot Nothing Then
                obj = Parent.GetValue(obj)
            End If

            ' Element-sourced attributes return the object unchanged, so they also work on objects
            ' that are not Revit elements.
            If Source = AttributeSource.Element Then
                Return obj
            End If

            ' A Document resolves only for ProjectInfo; any other source on a Document falls
            ' through to the Element cast and throws.
            If TypeOf obj Is Document Then
                If Source = AttributeSource.ProjectInfo Then
                    Return DirectCast(obj, Document).ProjectInformation
                End If
            End If

            Dim element As Element = TryCast(obj, Element)

            If element Is Nothing Then
                Throw New InvalidArgumentException(String.Format(Messages.MessageManager.CannotBindAttributeOfTypeToObject, Source.ToString(), obj.ToString()))
            End If

            Dim typeElement As Element
            Select Case Me.Source
                ' The phase-specific room lookup runs only when the element is a FamilyInstance,
                ' Host is a TableColumn, and the table's datasource is an ElementCollection with
                ' FilterData. A phase in the active UI document must also match
                ' FilterData.PhaseName. In every other case the code falls back to a reflected
                ' property named after the Source value.
                Case AttributeSource.Room, AttributeSource.FromRoom, AttributeSource.ToRoom
                    If TypeOf element Is FamilyInstance Then
                        Dim fr As FamilyInstance = CType(element, FamilyInstance)
                        If Host IsNot Nothing Then
                            If TypeOf Me.Host Is TableColumn Then
                                Dim elements = TryCast(DirectCast(Me.Host, TableColumn).Table.Datasource, ElementCollection)
                                If elements IsNot Nothing AndAlso elements.FilterData IsNot Nothing Then
                                    ' The phase comes from the active UI document, not from
                                    ' element.Document.
                                    Dim activePhase = Utils.MyRegistry.ActiveUIDocument.Document.Phases.Cast(Of Phase).FirstOrDefault(Function(it) it.Name = elements.FilterData.PhaseName)
                                    If activePhase IsNot Nothing Then
                                        Try
                                            Select Case Me.Source
                                                Case AttributeSource.Room : Return fr.Room(activePhase)
                                                Case AttributeSource.FromRoom : Return fr.FromRoom(activePhase)
                                                Case AttributeSource.ToRoom : Return fr.ToRoom(activePhase)
                                            End Select
                                        Catch ex As Exception
                                            ' A failing Revit room query is not rethrown; its
                                            ' message is kept for the caller and Nothing is
                                            ' returned.
                                            LastErrorText = ex.Message
                                            Return Nothing
                                        End Try
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' For example, Source FromRoom reads a public FromRoom property; element types
                    ' without it give Nothing.
                    Return GetMember(Of Element)(element, Source.ToString())
                Case AttributeSource.TypeElement
                    Return element.Document.GetElement(element.GetTypeId())
                Case AttributeSource.HostElement
                    ' The host is read by reflection, so any element class exposing a Host
                    ' property works and others yield Nothing.
                    Return GetMember(Of Element)(element, "Host")
                Case AttributeSource.HostType
                    ' HostType goes one step further than HostElement, returning the element type
                    ' of the host.
                    typeElement = GetMember(Of Element)(element, "Host")
                    If typeElement Is Nothing Then
                        Return Nothing
                    End If

                    Return typeElement.Document.GetElement(typeElement.GetTypeId())
                Case AttributeSource.BaseLevel
                    Return element.Document.GetElement(element.LevelId)
                Case AttributeSource.BaseLevelType
                    ' BaseLevelType returns the level's own type element, or Nothing when LevelId
                    ' finds no element.
                    Dim level = element.Document.GetElement(element.LevelId)
                    If level IsNot Nothing Then
                        Return element.Document.GetElement(level.GetTypeId())
                    End If

                    Return Nothing
                Case AttributeSource.ProjectInfo
                    Return element.Document.ProjectInformation
                Case AttributeSource.TitleBlock
                    Return TryCast(element, ViewSheet).GetTitleBlock()
                Case AttributeSource.TitleBlockType
                    Dim bloc As Element = TryCast(element, ViewSheet).GetTitleBlock()
                    ' A sheet without a title block yields Nothing instead of a type lookup.
                    Return If(bloc IsNot Nothing, element.Document.GetElement(bloc.GetTypeId()), Nothing)
                Case AttributeSource.Analytical
                    Return element.GetAnalyticalModel()
            End Select

            Throw New NotSupportedException(DisplayText)
        End Function

        ''' <summary>
        ''' Looks up a public property by name with an empty index-parameter list, so indexed
        ''' properties of the same name are not matched.
        ''' </summary>
        Private Function GetMember(Of T)(a As Object, member As String) As T
            Dim prop = a.GetType().GetProperty(member, New List(Of Type)().ToArray())
            If prop IsNot Nothing Then
                Return CType(prop.GetValue(a), T)
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Builds a new instance of the concrete type, copying its type-specific fields first, then
        ''' ParameterType for ElementParameter descendants, then the shared settings. The checks run
        ''' in order, so a subclass of a listed type is cloned as the listed type. Parent is shared,
        ''' not cloned, and Host and LastErrorText are not copied.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim res As ObjectAttribute = Nothing
            If TypeOf Me Is ClassProperty Then
                Dim prop = New ClassProperty() With {
                    .FullTypeName = CType(Me, ClassProperty).FullTypeName,
                    .PropertyType = CType(Me, ClassProperty).PropertyType
                }
                res = prop
            ElseIf TypeOf Me Is InternParameter Then
                Dim ip = New InternParameter() With {
                        .BuiltinParameter = CType(Me, Data.InternParameter).BuiltinParameter
                    }
                res = ip
            ElseIf TypeOf Me Is SharedParameter Then
                Dim sp = New SharedParameter() With {
                        .Guid = CType(Me, SharedParameter).Guid
                }
                res = sp
            ElseIf TypeOf Me Is ProjectParameter Then
                ' ProjectParameter has no type-specific field copied here beyond what the shared
                ' block below sets.
                Dim pp As New ProjectParameter
                res = pp
            ElseIf TypeOf Me Is SpecialParameter Then
                Dim sp1 As New SpecialParameter() With {
                       .SpecialType = CType(Me, SpecialParameter).SpecialType
                }
                res = sp1
            ElseIf TypeOf Me Is CalculationAttribute Then
                Dim ca = New CalculationAttribute() With {
                    .ReturnType = CType(Me, CalculationAttribute).ReturnType
                }
                res = ca
            Else
                Throw New NotImplementedException(String.Format(Messages.MessageManager.AttributeClassNotImplemented, [GetType]().Name))
            End If

            If TypeOf res Is ElementParameter Then
                DirectCast(res, ElementParameter).ParameterType = CType(Me, ElementParameter).ParameterType
            End If

            ' Name goes before Text because the Name setter overwrites Text.
            res.Name = Me.Name
            res.Text = Me.Text
            res.Source = Me.Source
            res.IsRequired = Me.IsRequired
            res.Readonly = Me.Readonly
            res.AllowList = Me.AllowList
            res.AllowNull = Me.AllowNull
            res.FilterTag = Me.FilterTag
            res.IsFeature = Me.IsFeature
            res.UseDisplayUnit = Me.UseDisplayUnit
            res.Parent = Me.Parent
            res.HideSource = Me.HideSource
            res.CalcFunction = Me.CalcFunction
            Return res
        End Function

        Public Overrides Function ToString() As String
            ' Produces "Element.", the source label, ".", Name, and the read-only marker only when
            ' Readonly is set.
            Return String.Format("Element.{0}.{1}{2}", Utils.LabelHelper.GetLabelFor(Source), Name, If([Readonly], Messages.MessageManager.ReadonlyMarker, String.Empty))
        End Function

        ''' <summary>
        ''' Equality ignores Text, flags and Parent: two attributes match when they have the same
        ''' concrete type, Source and Name.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            If ReferenceEquals(Me, obj) Then
                Return True
            End If

            If obj Is Nothing Then
                Return False
            End If

            If Not obj.GetType().IsEquivalentTo(Me.GetType()) Then
                Return False
            End If

            Dim other As ObjectAttribute = DirectCast(obj, ObjectAttribute)
            ' The non-short-circuit And compares both fields every time, which is harmless here.
            Return Me.Source = other.Source And Name = other.Name
        End Function

        Public Overrides Function GetHashCode() As Integer
            Dim hash As Integer = Me.Name.GetHashCode()
            Dim hash1 = Me.GetType().FullName.GetHashCode()
            ' Combines the three hashes with bitwise Or; equal objects share type, Name and Source
            ' and so always hash alike.
            Return hash Or hash1 Or CInt(Source)
        End Function
    End Class
End Namespace
