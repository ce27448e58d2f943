' Binds one spreadsheet cell, the range of DefinedName, to a single attribute of either the active
' Revit document or one element, which is kept as its unique id. LoadData reads the attribute into
' the range, and WriteData copies the top-left cell back inside a transaction. The overloads
' taking row, column and visibility filters first check whether the bound cell is included, and
' only then delegate. GetAvailableAttributes builds the list of attributes that can be bound. The
' public constructor must set the target through SetAttribute before any value is read or written.
Imports Autodesk.Revit.DB
Imports Wellalor.RevitAddin.Tables.Exceptions
Imports Wellalor.RevitAddin.Tables.Utils

Namespace Wellalor.RevitAddin.Tables.Data
    Public Class SingleField
        Inherits ConnectedObject

#Region "Properties"
        ''' <summary>
        ''' Set only for element targets, and resolved against the passed document on every read and
        ''' write through GetElement.
        ''' </summary>
        Public Property ElementUniqueID As String
        ''' <summary>
        ''' True when the target is the Document itself; GetValue and SetValue use it to choose
        ''' which object to hand to BoundAttribute.
        ''' </summary>
        Public Property IsDocumentInfo As Boolean
        Public Property BoundAttribute As ObjectAttribute

#End Region

#Region "Constructors"
        ''' <summary>
        ''' Leaves the target and attribute unset, so IsDocumentInfo, ElementUniqueID and
        ''' BoundAttribute must be assigned before GetValue or SetValue are used.
        ''' </summary>
        Friend Sub New()
            MyBase.New(String.Empty)
        End Sub

        ''' <summary> A field showing the attribute of the target, a Document or an Element. </summary>
        Public Sub New(target As Object, attribute As ObjectAttribute)
            MyBase.New(String.Empty)
            SetAttribute(target, attribute)
        End Sub
#End Region

#Region "Methods"
        ''' <summary>
        ''' The value comes from the document itself or from the element looked up by
        ''' ElementUniqueID in the given document.
        ''' </summary>
        Public Function [GetValue](doc As Document) As Object

            If IsDocumentInfo Then
                Return BoundAttribute.GetValue(doc)
            Else
                Return BoundAttribute.GetValue(doc.GetElement(ElementUniqueID))
            End If

        End Function

        Public Sub [SetValue](doc As Document, value As Object)

            If IsDocumentInfo Then
                BoundAttribute.SetValue(doc, value)
            Else
                BoundAttribute.SetValue(doc.GetElement(ElementUniqueID), value)
            End If

        End Sub

        ''' <summary>
        ''' Always returns 1, then stamps LastUpdateDate after the range has been filled.
        ''' </summary>
        Public Overrides Function LoadData() As Integer
            Dim result As Integer = 1

            DefinedName.Range.SetValue(GetValue(MyRegistry.ActiveUIDocument.Document))
            LastUpdateDate = Date.Now

            Return result
        End Function

        ''' <summary>
        ''' Only cell (0,0) of the range is read, and its value is taken before the transaction
        ''' starts. If Start does not report Started, nothing is written, yet the method still
        ''' returns 1.
        ''' </summary>
        Public Overrides Function WriteData() As Integer
            Dim result As Integer = 1

            Dim doc = MyRegistry.ActiveUIDocument.Document

            Using tr As New Transaction(doc, String.Format(My.Resources.tran_Write_Data, My.Application.Info.ProductName))

                Dim value = DefinedName.Range(0, 0).Value.ToObject()

                If tr.Start() = TransactionStatus.Started Then
                    SetValue(doc, value)
                    tr.Commit()
                End If

            End Using

            Return result
        End Function

        ''' <summary>
        ''' A Document target leaves ElementUniqueID untouched, while an Element target records its
        ''' UniqueId instead of the element object.
        ''' </summary>
        Private Sub SetAttribute(target As Object, attribute As ObjectAttribute)

            If target Is Nothing Then
                Throw New ArgumentNullException("The argument is null.")
            End If

            If (Not TypeOf (target) Is Document) AndAlso (Not TypeOf (target) Is Element) Then
                Throw New InvalidArgumentException("The argument is not supported.")
            End If

            If TypeOf (target) Is Document Then
                IsDocumentInfo = True
            Else
                IsDocumentInfo = False
                ElementUniqueID = (CType(target, Element)).UniqueId
            End If

            BoundAttribute = attribute

        End Sub

        ''' <summary>
        ''' Project-info parameters come first, made distinct and marked HideSource, then the
        ''' document features sorted by name and marked IsFeature. The features therefore follow the
        ''' parameters whatever their names. With no ProjectInformation, only the features are
        ''' returned.
        ''' </summary>
        Public Shared Function GetAvailableAttributes() As List(Of ObjectAttribute)

            ' This method must return the collection of all binding-available attributes 
            ' for the single value
            Dim result As New List(Of ObjectAttribute)
            Dim doc = MyRegistry.ActiveUIDocument.Document

            ' It returns the collection of ProjectInfo parameters only yet
            If Not doc.ProjectInformation Is Nothing Then
                result.AddRange(ElementCollection.GetAvailableAttributes(doc.ProjectInformation, AttributeSource.ProjectInfo, False))
                result = result.Distinct().ToList()
                result.ForEach(Sub(it) it.HideSource = True)
            End If

            ' ... then it supplements the result with document properties
            Dim list As New List(Of ObjectAttribute)

            ' Five Document class properties, each chosen by the numeric identifier passed to
            ' ClassProperty.Create.
            list.Add(ClassProperty.Create(GetType(Document), 2012, Nothing, False, AttributeSource.[Element], Nothing))
            list.Add(ClassProperty.Create(GetType(Document), 2036, Nothing, False, AttributeSource.[Element], Nothing))
            list.Add(ClassProperty.Create(GetType(Document), 2050, Nothing, False, AttributeSource.[Element], Nothing))
            list.Add(ClassProperty.Create(GetType(Document), 2070, Nothing, False, AttributeSource.[Element], Nothing))
            list.Add(ClassProperty.Create(GetType(Document), 2090, Nothing, False, AttributeSource.[Element], Nothing))

            list.Add(SpecialParameter.Create(SpecialParameterType.Document_Central_Path, AttributeSource.Element))

            list = list.OrderBy(Function(it) it.Name).ToList()
            list.ForEach(Sub(it) it.IsFeature = True)
            result.AddRange(list)

            Return result
        End Function

        Public Overrides Sub RefreshData(onlyvisible As Boolean, Optional updaterows As IList(Of Integer) = Nothing, Optional updatecolumns As IList(Of Integer) = Nothing)

            ' When the filters exclude the bound cell, the range is left unchanged and LoadData is
            ' not called.
            Dim modified = SupplementOptionalParameters(onlyvisible, updaterows, updatecolumns)
            If modified Then Return

            LoadData()
        End Sub

        Public Overrides Function WriteData(onlyVisible As Boolean, Optional writerows As IList(Of Integer) = Nothing, Optional writecolumns As IList(Of Integer) = Nothing) As Integer
            Dim modified = SupplementOptionalParameters(onlyVisible, writerows, writecolumns)
            ' Returns 0 for a skipped field and 1 from WriteData otherwise, so callers can tell
            ' the two apart.
            If modified Then Return 0

            Return WriteData()
        End Function

        ''' <summary>
        ''' True means skip. A Nothing list places no limit on that axis; for example, rows {3,5}
        ''' with the cell at row 4 gives True. With onlyVisible set, both the row and the column
        ''' must be visible, so a hidden column alone also skips the field.
        ''' </summary>
        Private Function SupplementOptionalParameters(onlyVisible As Boolean, rows As IList(Of Integer), columns As IList(Of Integer)) As Boolean

            Dim cell As DevExpress.Spreadsheet.Cell = DefinedName.Range(0, 0)
            If (Not rows Is Nothing) AndAlso (Not rows.Contains(cell.RowIndex)) Then
                Return True
            End If

            If (Not columns Is Nothing) AndAlso (Not columns.Contains(cell.ColumnIndex)) Then
                Return True
            End If

            If onlyVisible AndAlso Not (Worksheet.Rows.Item(cell.RowIndex).Visible And Worksheet.Columns.Item(cell.ColumnIndex).Visible) Then
                Return True
            End If

            Return False
        End Function


#End Region

    End Class

End Namespace
