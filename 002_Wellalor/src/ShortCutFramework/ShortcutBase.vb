Namespace ShortCutFramework

''' <summary>
''' Common data for every shortcut kind; each derived class supplies its own text form through
''' DataToString and StringToData.
''' </summary>
Public MustInherit Class ShortcutBase
#Region "Properties"

    ''' <summary>
    ''' Name
    ''' </summary>
    Public Property Name As String

    ''' <summary>
    ''' Description
    ''' </summary>
    Public Property Description As String
    ''' <summary>
    ''' Category
    ''' </summary>
    Public Property Category As String

    ''' <summary>
    ''' Type
    ''' </summary>
    Public Property Type As String
    ''' <summary>
    ''' Last date when the shortcut was used
    ''' </summary>
    Public Property LastDate As DateTime
    ''' <summary>
    ''' How many times it was used
    ''' </summary>
    Public Property Count As Integer

    Public Property IsReadOnly As Boolean

    Public Property SourceName As String
    Public Property SourceLocation As String

#End Region
#Region "Methods"
    ''' <summary>
    ''' Method to set all the values
    ''' </summary>
    Public Sub SetValues(strType As String, strName As String, strDescription As String, strCategory As String, intCount As Integer, LDate As DateTime, bReadOnly As Boolean, sourceName As String, sourceLocation As String)
        ' Overwrites all nine properties in one call without any checks, so null strings and any
        ' count are stored as given.
        Me.Type = strType
        Me.Name = strName
        Me.Description = strDescription
        Me.Category = strCategory
        Me.Count = intCount
        Me.LastDate = LDate
        Me.IsReadOnly = bReadOnly
        Me.SourceName = sourceName
        Me.SourceLocation = sourceLocation
    End Sub


    Public MustOverride Function DataToString() As String
    Public MustOverride Function StringToData(ByVal strValue As String) As Boolean

#End Region
End Class
End Namespace
