' Abstract base for table data sources. XmlInclude lets XmlSerializer write and read the three
' listed subclasses through a Datasource reference. Subclasses supply the rows, the key lookup,
' adding and removing, and the raw column list. The base builds the final column list once and
' caches it.
Imports System.Xml.Serialization

Namespace Wellalor.RevitAddin.Tables.Data
    <XmlInclude(GetType(WorksetCollection))> _
    <XmlInclude(GetType(ElementCollection))> _
    <XmlInclude(GetType(CategoryCollection))> _
    Public MustInherit Class Datasource
        ' Properties
        Private _availableAttributes As List(Of ObjectAttribute)
        Public MustOverride Function AddNew(datalist As List(Of ObjectAttributeData)) As Object
        Public MustOverride Function GetData() As List(Of Object)
        Public MustOverride Function GetKeyAttribute() As ObjectAttribute
        Public MustOverride Function GetObjectByKey(key As String) As Object
        Public MustOverride Overloads Function Remove(obj As Object) As Boolean
        ' Methods
        Protected MustOverride Function LookupAvailableAttributes() As List(Of ObjectAttribute)
        Public Sub New()
        End Sub

        ''' <summary>
        ''' On the first call the subclass list is merged with ExtraAvailableAttributes and
        ''' de-duplicated. Later calls return that same cached list, so extras added afterwards are
        ''' ignored.
        ''' </summary>
        Public Function GetAvailableAttributes() As List(Of ObjectAttribute)
            If Me._availableAttributes Is Nothing Then
                Me._availableAttributes = LookupAvailableAttributes()
                If Me.ExtraAvailableAttributes IsNot Nothing Then
                    Me._availableAttributes.AddRange(Me.ExtraAvailableAttributes)
                End If
                ' Distinct relies on ObjectAttribute's own equality to drop repeats.
                Me._availableAttributes = Me._availableAttributes.Distinct().ToList()
            End If
            Return Me._availableAttributes
        End Function

        ' Properties
        Public Property Name As String

        Public Property AllowNew As Boolean

        Public Property AllowRemove As Boolean

        ''' <summary>
        ''' Subclasses apply these filters in GetData.
        ''' </summary>
        Public Property AttributeFilters As New List(Of AttributeFilter)

        Public Property ExtraAvailableAttributes As New List(Of ObjectAttribute)

    End Class
End Namespace
