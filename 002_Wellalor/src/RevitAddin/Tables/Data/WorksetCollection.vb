' Presents the user worksets of the active Revit document as a table data source. GetData collects
' the worksets and keeps those that pass the attribute filters, and GetObjectByKey turns a
' UniqueId key string back into its workset. LookupAvailableAttributes makes a column from each
' public Workset property except the key and Kind, then adds two special workset parameters. Rows
' cannot be created or removed here: AddNew returns Nothing and Remove returns False.
Imports System.Reflection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Wellalor.RevitAddin.Tables.Utils

Namespace Wellalor.RevitAddin.Tables.Data

    Public Class WorksetCollection
        Inherits Datasource


        Public Overrides Function AddNew(datalist As List(Of ObjectAttributeData)) As Object
            Return Nothing
        End Function

        Public Overrides Function GetData() As List(Of Object)
            Dim udoc As UIDocument = MyRegistry.ActiveUIDocument

            Dim rlist As List(Of Object) = New FilteredWorksetCollector(udoc.Document).OfKind(WorksetKind.UserWorkset).Cast(Of Object)().ToList()

            ' The filters combine as AND, so a workset stays only when every AttributeFilter
            ' accepts it. With no filters, all user worksets are returned.
            If AttributeFilters.Count > 0 Then
                rlist = rlist.Where(Function(it) Me.AttributeFilters.All(Function(it2 As AttributeFilter) it2.Filter(it))).ToList()
            End If
            Return rlist
        End Function
        Public Overrides Function GetKeyAttribute() As ObjectAttribute
            Return ClassProperty.Create(GetType(Workset), NameOf(Workset.UniqueId), Nothing, False, AttributeSource.Element, Nothing)
        End Function

        Public Overrides Function GetObjectByKey(ByVal key As String) As Object
            Dim myid As Guid
            ' An empty key, or one that does not parse as a GUID, gives Nothing instead of a
            ' workset lookup.
            If Not String.IsNullOrEmpty(key) And Guid.TryParse(key, myid) Then
                Return MyRegistry.ActiveUIDocument.Document.GetWorksetTable().GetWorkset(myid)
            End If
            Return Nothing
        End Function


        Protected Overrides Function LookupAvailableAttributes() As List(Of ObjectAttribute)
            Dim rlist As List(Of ObjectAttribute) = New List(Of ObjectAttribute)
            Dim pinfo As PropertyInfo
            For Each pinfo In GetType(Workset).GetProperties()
                ' The key property and Kind are left out. Kind would be the same on every row,
                ' because GetData only collects user worksets.
                If pinfo.Name <> GetKeyAttribute.Name And pinfo.Name <> NameOf(Workset.Kind) Then
                    rlist.Add(ClassProperty.Create(GetType(Workset), pinfo.Name, Nothing, False, AttributeSource.Element, Nothing))
                End If
            Next
            rlist.Add(SpecialParameter.Create(SpecialParameterType.Workset_Active, AttributeSource.Element))
            rlist.Add(SpecialParameter.Create(SpecialParameterType.Workset_CountOfElements, AttributeSource.Element))
            Return rlist
        End Function

        Public Overrides Function Remove(ByVal obj As Object) As Boolean
            Return False
        End Function

    End Class

End Namespace
