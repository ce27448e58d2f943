' Holds one sort and group rule for a table: the column it refers to, the sort direction, and
' which group header, footer, count, title and blank line to show. The column is kept twice, as a
' ColumnID that XML serialization writes and as an object reference it skips. HasColumn, IsValid
' and IsSorted therefore stay False until the reference is assigned.
Namespace Wellalor.RevitAddin.Tables.Data
Partial Public Class SortGroupColumn
  Implements System.ICloneable

  Public Property ColumnID As Integer
  Public Const PropertyNameSortOrder As String = "SortOrder"
  Public Property SortOrder As Autodesk.Revit.DB.SortingOrder
  Public Property IsGrouped As Boolean
  Public Const PropertyNameShowHeader As String = "ShowHeader"
  Public Property ShowHeader As Boolean
  Public Const PropertyNameShowFooter As String = "ShowFooter"
  Public Property ShowFooter As Boolean
  Public Const PropertyNameShowFooterCount As String = "ShowFooterCount"
  Public Property ShowFooterCount As Boolean
  Public Const PropertyNameShowFooterTitle As String = "ShowFooterTitle"
  Public Property ShowFooterTitle As Boolean
  Public Const PropertyNameShowBlankLine As String = "ShowBlankLine"
  Public Const propertyNameIsGrouped As String = "IsGrouped"
  Public Property ShowBlankLine As Boolean

  ''' <summary>
  ''' Not written to XML, so after loading only ColumnID is restored and this stays Nothing until it
  ''' is reassigned.
  ''' </summary>
  <System.Xml.Serialization.XmlIgnore()>
  Public Property Column() As TableColumn

  ''' <summary> The rule refers to a column. </summary>
  Public ReadOnly Property HasColumn As Boolean
    Get
      Return Column IsNot Nothing
    End Get
  End Property

  ''' <summary> The rule's column is still shown in the table. </summary>
  Public ReadOnly Property IsValid As Boolean
    Get
      Return Column IsNot Nothing AndAlso Column.Visible
    End Get
  End Property

  ''' <summary> Every rule with a column sorts the rows by it. </summary>
  Public ReadOnly Property IsSorted As Boolean
    Get
      Return HasColumn
    End Get
  End Property

  ''' <summary>
  ''' Used by XML serialization and by Clone; leaves SortOrder at the enum's default value and every
  ''' flag False.
  ''' </summary>
  Public Sub New()
  End Sub

  ''' <summary>
  ''' column must not be Nothing, since its ID is read; only that ID is kept, so IsSorted stays
  ''' False until Column is set.
  ''' </summary>
  Public Sub New(ByVal column As TableColumn)

    MyBase.New()

    Me.SortOrder = Autodesk.Revit.DB.SortingOrder.Descending

    Me.IsGrouped = True
    Me.ShowHeader = False
    Me.ShowFooter = False
    Me.ShowFooterCount = False
    Me.ShowFooterTitle = False

    Me.ShowBlankLine = False

    Me.Column = Nothing

    Me.ColumnID = column.ID
  End Sub

#Region "Clone"

  Public Function Clone() As Object Implements ICloneable.Clone

    Dim clonedSortGroupColumn As New SortGroupColumn()

    ' The copy shares this TableColumn reference rather than a duplicate of it.
    clonedSortGroupColumn.Column = Me.Column
    clonedSortGroupColumn.ColumnID = Me.ColumnID

    clonedSortGroupColumn.IsGrouped = Me.IsGrouped
    clonedSortGroupColumn.ShowBlankLine = Me.ShowBlankLine

    clonedSortGroupColumn.ShowFooter = Me.ShowFooter
    clonedSortGroupColumn.ShowFooterCount = Me.ShowFooterCount
    clonedSortGroupColumn.ShowFooterTitle = Me.ShowFooterTitle

    clonedSortGroupColumn.ShowHeader = Me.ShowHeader
    clonedSortGroupColumn.SortOrder = Me.SortOrder

    Return clonedSortGroupColumn

  End Function

#End Region

End Class
End Namespace
