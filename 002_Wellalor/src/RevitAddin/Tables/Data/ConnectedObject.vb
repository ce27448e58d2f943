Imports System.Text.RegularExpressions
Imports DevExpress.Spreadsheet
Imports Wellalor.RevitAddin.Tables.Exceptions
Imports Wellalor.RevitAddin.Tables.Utils

Namespace Wellalor.RevitAddin.Tables.Data
''' <summary>
''' These includes let the serializer handle Table, TableColumn and SingleField when Clone
''' serializes them as ConnectedObject. Without them, cloning a derived object fails.
''' </summary>
<System.Xml.Serialization.XmlInclude(GetType(Table))>
<System.Xml.Serialization.XmlInclude(GetType(TableColumn))>
<System.Xml.Serialization.XmlInclude(GetType(SingleField))>
Public MustInherit Class ConnectedObject
    Implements ICloneable

    Private _worksheet As Worksheet

#Region "Properties"

    ''' <summary>
    ''' Name of the range in spreadsheet
    ''' </summary>
    Public ReadOnly Property DefinedName As DefinedName

    Public ReadOnly Property Worksheet As Worksheet
        Get
            ' This throws until a defined name is connected.
            If _worksheet Is Nothing Then
                Throw New Exceptions.InvalidOperationException("Worksheet is not connected.")
            End If
            Return _worksheet
        End Get
    End Property

    Public Property Name As String = String.Empty

    ''' <summary>
    ''' Creation date for the schedule data
    ''' </summary>
    Public Property CreateDate As Date

    ''' <summary>
    ''' Last modify date
    ''' </summary>
    Public Property LastUpdateDate As DateTime?

    Public Property [Readonly] As Boolean

#End Region

#Region "Constructor"

    ''' <summary>
    ''' This only sets Name. The object stays unconnected until ConnectWorkbook or
    ''' ConnectDefinedName is called.
    ''' </summary>
    Public Sub New(name As String)
        Me.LastUpdateDate = Nothing
        Me.[Readonly] = False
        Me.Name = name
    End Sub

    Public Sub New(definedname As DefinedName)
        Me.LastUpdateDate = Nothing
        Me.[Readonly] = False
        ConnectDefinedName(definedname)
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Load data in memory to update spreadsheet.
    ''' In case of table, it populates rows in spreadsheet
    ''' In case of single field, it populates value in the cell.
    ''' </summary>
    Public MustOverride Function LoadData() As Integer

    Public MustOverride Sub RefreshData(ByVal onlyvisible As Boolean, Optional ByVal updaterows As IList(Of Integer) = Nothing, Optional ByVal updatecolumns As IList(Of Integer) = Nothing)

    ''' <summary>
    ''' Reads data in memory from spreadsheet
    ''' </summary>
    Public MustOverride Function WriteData() As Integer

    Public MustOverride Function WriteData(ByVal onlyVisible As Boolean, Optional ByVal writerows As IList(Of Integer) = Nothing, Optional ByVal writecolumns As IList(Of Integer) = Nothing) As Integer

    Public Overridable Sub ConnectDefinedName(ByVal worksheet As Worksheet, ByVal range As Range)
        Dim connectedname As DefinedName = DefineName(worksheet, range)
        ConnectDefinedName(connectedname)
    End Sub

    ''' <summary>
    ''' Connect the table to a workbook.
    ''' This is used during program start to locate the table sheets within a spreadsheet
    ''' </summary>   
    Public Overridable Sub ConnectWorkbook(ByVal wb As IWorkbook)
        Dim foundname As DefinedName = Nothing
        For Each ws In wb.Worksheets
            ' The first worksheet holding the name wins, and the search stops there.
            If Not ws.DefinedNames.Contains(Me.Name) Then
                Continue For
            End If
            foundname = ws.DefinedNames.GetDefinedName(Me.Name)
            Exit For
        Next
        ' This throws when the name is missing or has lost its range. ValidateDefinedName and
        ' DisconnectWorkbook depend on this exception.
        If foundname Is Nothing OrElse foundname.Range Is Nothing Then
            Throw New InvalidDefinedNameException(Me.Name)
        End If
        ConnectDefinedName(foundname)
    End Sub

    Public Overridable Sub DisconnectWorkbook(ByVal wb As IWorkbook)
        ' An unconnected object first tries to find its name. If that fails, there is nothing to
        ' remove.
        If _worksheet Is Nothing Then
            Try
                Me.ConnectWorkbook(wb)
            Catch ex As Exception
                'Defined name does not exist. Nothing to disconnect
                Exit Sub
            End Try
        End If

        If Me.DefinedName IsNot Nothing Then

            Try
                'Clear the cells
                If Me.DefinedName.Range IsNot Nothing Then
                    ' The cells are cleared while the name still locates them, before the name is
                    ' removed.
                    Me.DefinedName.Range.Clear()
                End If

                'remove defined name
                Me.Worksheet.DefinedNames.Remove(Me.DefinedName)

            Catch ex As Exception
                'do nothing as defined name does not exist.
            End Try
        End If
    End Sub

    Public Function ValidateDefinedName(ByVal wb As IWorkbook) As Boolean
        Try
            ConnectWorkbook(wb)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub ConnectDefinedName(ByVal definedname As DefinedName)

        If definedname Is Nothing OrElse definedname.Range Is Nothing Then
            Throw New InvalidArgumentException("Defined name is not valid.")
        End If

        ' The worksheet is taken from the name's range, and Name is overwritten to match it.
        _definedName = definedname
        _worksheet = definedname.Range.Worksheet
        Name = _definedName.Name
    End Sub

    ''' <summary>
    ''' Renames the named range on the given worksheet with a new unique name and connects to it again.
    ''' </summary>
    Public Overridable Sub UpdateNameToSheet(ByVal tosheet As Worksheet)
        ' The new name is computed before the rename, so the current name is still counted and
        ' cannot be reused.
        Dim newname As String = GetUniqueName(tosheet.Workbook, Me.GetType())
        ' This looks the name up on tosheet only.
        Dim tableschedule = tosheet.DefinedNames.GetDefinedName(Name)
        tableschedule.Name = newname
        Name = newname
        ' Reconnecting through the workbook points DefinedName at the renamed entry.
        ConnectWorkbook(tosheet.Workbook)
    End Sub

    ''' <summary>
    ''' Function generates a unique name by comparing with existing named ranges in the worksheet.
    ''' The name consists of a basename and a number appended at the end.
    ''' The basename is typically the classname of the object and number is incremented in order to create
    ''' a unique named object in the workbook
    ''' </summary>
    Public Shared Function GetUniqueName(ByVal wb As IWorkbook, ByVal type As Type) As String
        Dim num As Integer = 0
        For Each ws In wb.Worksheets
            For Each existingname As DefinedName In ws.DefinedNames
                Dim namematch As Match = Regex.Match(existingname.Name, String.Format(Constants.UniqueNameNumPattern, type.Name), RegexOptions.IgnoreCase)

                If Not namematch.Success Then
                    Continue For
                End If

                ' This keeps the highest number found among names matching this type's pattern. If
                ' the matches carry 1 and 3, the new name uses 4, and with no match it uses 1.
                ' Gaps are never reused.
                num = Math.Max(num, Integer.Parse(namematch.Groups.Item(1).Value))
            Next
        Next
        Return String.Format(Constants.UniqueNameFormat, type.Name, num + 1)
    End Function

    ''' <summary>
    ''' Creates a defined name reference in the worksheet. A defined name reference connects
    ''' a schedule object with the data on the spreadsheet
    ''' </summary>
    Private Function DefineName(ByVal datasheet As Worksheet, ByVal datarange As Range) As DefinedName
        ' The absolute reference ties the name to fixed cells.
        Dim newname As DefinedName = datasheet.DefinedNames.Add(GetUniqueName(datasheet.Workbook, Me.GetType()), datarange.GetReferenceA1(ReferenceElement.ColumnAbsolute Or ReferenceElement.RowAbsolute))
        newname.Comment = Constants.Name_Comment
        Return newname

    End Function

#End Region

#Region "Overrides"

    Public Overridable Function Clone() As Object Implements ICloneable.Clone
        ' This makes a deep copy through XML. DefinedName and Worksheet are read-only, so they are
        ' not serialized and the clone comes back unconnected.
        Dim serialized = XMLSerializationHelper.SerializeToString(Of ConnectedObject)(Me)
        Return XMLSerializationHelper.DeserializeFromString(Of ConnectedObject)(serialized)
    End Function

#End Region

End Class
End Namespace
