Imports DevExpress.Spreadsheet
Imports Autodesk.Revit.DB
Imports Wellalor.RevitAddin.Tables.Config.Publish
Imports Wellalor.RevitAddin.Tables.Data.Utils

Namespace Wellalor.RevitAddin.Tables.Data

Public Class TableColumn
	Inherits ConnectedObject

#Region "Constructor"

	Public Sub New()
		MyBase.New(String.Empty)
		FormatOptions = New TableColumnFormatOptions()
	End Sub

	''' <summary> A visible column showing the attribute; the key column holds the object's key. </summary>
	Public Sub New(attribute As ObjectAttribute, isKey As Boolean)
		Me.New()
		BoundAttribute = attribute
		Me.IsKey = isKey
		HeaderText = attribute.Name
		Visible = True
	End Sub

	Public Property BoundAttribute As ObjectAttribute

	Public Property IsKey As Boolean

	Public Property CalculationType As CalculationType

	Public Property HeaderText As String

	<Obsolete> Public Property NumberFormat As String

	Public Property Visible As Boolean

	Public Property IsHiddenInSheet As Boolean

	Public Property WidthInPixel As Integer

	Public Property ID As Integer

	Public Property FormatOptions As TableColumnFormatOptions

	<System.Xml.Serialization.XmlIgnore>
	Public Property Table As Table

	''' <summary> The column is shown in the sheet and connected to its header cell there. </summary>
	Public ReadOnly Property IsDataLinked As Boolean
		Get
			Return Visible AndAlso DefinedName IsNot Nothing
		End Get
	End Property

#End Region

#Region "Methods"

	Public Overrides Sub ConnectDefinedName(ByVal worksheet As Worksheet, ByVal range As Range)
		MyBase.ConnectDefinedName(worksheet, range)
		range.SetValue(Me.HeaderText)
	End Sub

	Public Overrides Function LoadData() As Integer
		' A single column holds no data of its own, so these calls always throw
		' NotSupportedException.
		Throw New NotSupportedException
	End Function

	Public Overrides Function WriteData() As Integer
		Throw New NotSupportedException
	End Function

	''' <summary>
	''' Clone table column object
	''' </summary>
	''' <returns>Cloned object</returns>
	Public Shadows Function Clone() As Object
		Dim rv As TableColumn = Nothing
		Dim retValue As TableColumn = New TableColumn
		retValue.BoundAttribute = CType(Me.BoundAttribute.Clone(), ObjectAttribute)
		retValue.CalculationType = Me.CalculationType
		retValue.CreateDate = Me.CreateDate
		retValue.HeaderText = Me.HeaderText
		retValue.ID = Me.ID
		retValue.IsKey = Me.IsKey
		retValue.LastUpdateDate = Me.LastUpdateDate
		retValue.Name = Me.Name
		retValue.NumberFormat = Me.NumberFormat
		retValue.FormatOptions = Me.FormatOptions
		retValue.IsHiddenInSheet = Me.IsHiddenInSheet
		retValue.WidthInPixel = Me.WidthInPixel
		retValue.Readonly = Me.Readonly
		retValue.Table = Me.Table
		retValue.Visible = Me.Visible
		rv = retValue
		' BoundAttribute must not be Nothing here, or this throws. The clone's own copy of the
		' attribute has the clone as its Host.
		rv.BoundAttribute.Host = rv

		' Only visible columns that already have a defined name are connected to the sheet. Other
		' clones stay unconnected.
		If Me.Visible AndAlso Me.DefinedName IsNot Nothing Then
			rv.ConnectDefinedName(Me.DefinedName)
		End If
		Return rv
	End Function

	''' <summary>
	''' Return datasource items for a given column
	''' </summary>
	''' <param name="revitdoc"></param>
	''' <returns></returns>
	Public Function GetSelectionDatasource(ByVal revitdoc As Document) As List(Of Element)
		If Me.Table Is Nothing Then
			Return Nothing
		End If
		If TypeOf (Me.BoundAttribute) Is ElementParameter Then
			' If the datasource is not an ElementCollection, the result is Nothing.
			Dim elemColl As ElementCollection = TryCast(Me.Table.Datasource, ElementCollection)
			If elemColl IsNot Nothing Then
				Dim param As ElementParameter = DirectCast(Me.BoundAttribute, ElementParameter)
				If TypeOf param Is InternParameter AndAlso DirectCast(param, InternParameter).BuiltinParameter = BuiltInParameter.ELEM_TYPE_PARAM Then
					'special case: builtin parameter of the element type.
					'use the valid types of the elements behind the selected objects
					Dim _catIds As List(Of ElementId) = Me.Table.GetSelectedObjects(False, False) _
						.Select(Function(it) Me.BoundAttribute.GetObjectFromSource(it)) _
						.Where(Function(it) it IsNot Nothing AndAlso TypeOf (it) Is Element) _
						.Cast(Of Element)() _
						.Select(Function(it) it.Id) _
						.ToList()
					' If no selected object resolves to an element, this falls through to the
					' parameter's own selection list.
					If _catIds.Count > 0 Then
						Dim categoriesCol As ICollection(Of ElementId) = Element.GetValidTypes(revitdoc, _catIds)
						' An empty set of valid types returns Nothing rather than an empty list.
						If categoriesCol.Count = 0 Then
							Return Nothing
						End If
						Return categoriesCol.Select(Function(it) revitdoc.GetElement(it)).ToList()
					End If
				End If
				Return param.GetSelectionList(revitdoc, elemColl.CreationCategory)
			End If
		ElseIf TypeOf (Me.BoundAttribute) Is SpecialParameter Then
			Dim spParam As SpecialParameter = CType(Me.BoundAttribute, SpecialParameter)
			Return spParam.GetSelectionList(revitdoc)
		ElseIf Me.BoundAttribute.GetAttributeType() = GetType(Material) Then
			Return revitdoc.GetElements(GetType(Material))
		End If
		' Callers must handle Nothing for attributes that offer no pick list, and when the column
		' has no table.
		Return Nothing
	End Function

	''' <summary>
	''' Retrieve the column index of the current column
	''' </summary>
	''' <returns>Column index of the current column</returns>
	Public Function GetColumnIndex() As Integer
		Try
			' Any failure, including a missing defined name, is rethrown as the add-in's
			' InvalidOperationException naming the header text.
			Return Me.DefinedName.Range.LeftColumnIndex
		Catch ex As Exception
			Throw New Global.Wellalor.RevitAddin.Tables.Exceptions.InvalidOperationException(String.Format(My.Resources.ErrorCannotRetrieveIndex, Me.HeaderText), ex)
		End Try
	End Function

	Public Sub ReadFromSheet()
		' Hidden columns have no sheet range, so their stored settings are kept unchanged.
		If _Visible Then
			Dim colIndex As Integer = Me.GetColumnIndex()
			_HeaderText = Me.DefinedName.Range(0, 0).Value.ToString()
			_IsHiddenInSheet = Not Me.Worksheet.Columns(colIndex).Visible
			_WidthInPixel = Me.Worksheet.Columns(colIndex).WidthInPixels
			' The format is read from the first cell below the header, while UpdateSheet writes it
			' to the whole column.
			_NumberFormat = Me.Worksheet(Me.DefinedName.Range.TopRowIndex + 1, Me.DefinedName.Range.LeftColumnIndex).NumberFormat
		End If
	End Sub

	''' <summary>
	''' Sets the data in the sheet
	''' </summary>
	''' <param name="updateHeaderText">True if the header text should be synchronized</param>
	Public Sub UpdateSheet(ByVal updateHeaderText As Boolean)
		' Only visible columns are written back to the sheet.
		If _Visible Then
			If updateHeaderText Then
				Me.DefinedName.Range.SetValue(_HeaderText)
			End If
			Dim col As Column = Me.Worksheet.Columns(Me.GetColumnIndex())
			col.WidthInPixels = _WidthInPixel
			col.NumberFormat = _NumberFormat
			col.Visible = Not _IsHiddenInSheet
		End If
	End Sub

	''' <summary>
	''' Refreshes the column
	''' </summary>
	''' <param name="onlyvisible">Set to only refresh visible column</param>
	''' <param name="updaterows">[Optional] Rows to be updated</param>
	''' <param name="updatecolumns">[Optional] Columns to be updated</param>
	Public Overrides Sub RefreshData(ByVal onlyvisible As Boolean, Optional ByVal updaterows As IList(Of Integer) = Nothing, Optional ByVal updatecolumns As IList(Of Integer) = Nothing)
		Throw New NotSupportedException
	End Sub

	Public Overrides Function WriteData(onlyVisible As Boolean, Optional writerows As IList(Of Integer) = Nothing, Optional writecolumns As IList(Of Integer) = Nothing) As Integer
		Throw New NotSupportedException
	End Function

#End Region
End Class
End Namespace
