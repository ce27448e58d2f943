' Holds the settings of one Revit add-in entry and compares entries by their add-in id. The
' AddInId setter keeps ClientIdString in step with the Guid. Both constructors first set loading
' into an existing session as allowed and signing as unsigned, then blank the text fields. The
' comparer counts two items as equal when their AddInId values match, so a set or dictionary using
' it keeps one entry per id.
Namespace Autodesk.RevitAddIns
    Partial Public Class RevitAddInItem
        Private _addInId As Guid

        Property Assembly As String
        Property AddInId As Guid
            Get
                Return _addInId
            End Get
            Set
                _addInId = Value
                ' A Guid.Empty id gives an empty ClientIdString rather than the Guid's text.
                If Not _addInId.Equals(Guid.Empty) Then
                    ClientIdString = _addInId.ToString()
                Else
                    ClientIdString = String.Empty
                End If
            End Set
        End Property
        Property FullClassName As String
        Property VendorId As String
        Property VendorDescription As String
        Property SuppressedWarning As WarningType
        Property ProductImage As String
        Property ProductDescription As String
        Property AllowLoadingIntoExistingSession As Boolean
        Property ProductVersion As String

        Friend Property LoadCancelledByUser As Boolean
        Friend Property SigningStatus As CodeSigningStatus
        Friend Property ClientIdString As String
        Friend Property IsInternalAddIn As Boolean
        Friend Property AbsoluteAssemblyPath As String
        ''' <summary>
        ''' Returns Nothing at this level; being Overridable, a derived type can supply a real name.
        ''' </summary>
        Friend Overridable ReadOnly Property AddInName() As String
            Get
                Return Nothing
            End Get
        End Property

        Friend Property ErrorTypeString As String
        Friend Property AssemblyVersion As String

        Protected Sub New()
            'Set the default value for allow loading into existing session
            AllowLoadingIntoExistingSession = True
            SigningStatus = CodeSigningStatus.Unsigned
            ' Because this runs through the AddInId setter, ClientIdString starts as String.Empty.
            InitializeItem(Me)
        End Sub

        'parameterized constructor
        Protected Sub New(ByVal assembly As String, ByVal addInId As Guid, ByVal fullClassName As String, ByVal vendorId As String)
            'Set the default value for allow loading into existing session
            Me.AllowLoadingIntoExistingSession = True

            'we set default value for property SigningStatus
            Me.SigningStatus = CodeSigningStatus.Unsigned

            ' This must come before the argument assignments below, or it would overwrite them
            ' with blanks.
            InitializeItem(Me)

            Me.Assembly = assembly
            ' Writes the field directly, skipping the setter, so ClientIdString is set separately
            ' below.
            _addInId = addInId

            Me.FullClassName = fullClassName
            ' Unlike the setter, this always stores the Guid's text, even when addInId is
            ' Guid.Empty.
            Me.ClientIdString = addInId.ToString()
            Me.VendorId = vendorId
        End Sub

        ''' <summary>
        ''' Gives the item empty text fields and no id, ready to be read from a manifest or filled in.
        ''' </summary>
        Private Shared Sub InitializeItem(ByVal item As RevitAddInItem)
            item.Assembly = String.Empty
            item.AddInId = Guid.Empty
            item.FullClassName = String.Empty
            item.VendorId = String.Empty
            item.VendorDescription = String.Empty
        End Sub
    End Class

    Friend Class RevitAddInItemComparer
        Implements IEqualityComparer(Of RevitAddInItem)

        Public Overridable Overloads Function Equals(ByVal x As RevitAddInItem, ByVal y As RevitAddInItem) As Boolean Implements IEqualityComparer(Of RevitAddInItem).Equals

            ' The same reference, including two Nothing values, counts as equal.
            If (x Is y) Then
                Return True
            End If

            If x Is Nothing OrElse y Is Nothing Then
                Return False
            End If

            ' Only the id is compared; the path, class name and vendor may differ.
            Return x.AddInId = y.AddInId
        End Function

        Public Overridable Overloads Function GetHashCode(ByVal addIn As RevitAddInItem) As Integer Implements IEqualityComparer(Of RevitAddInItem).GetHashCode
            If addIn Is Nothing Then
                ' Nothing hashes to 0, matching Equals, where two Nothing values are equal.
                Return 0
            Else
                Return addIn.AddInId.GetHashCode()
            End If
        End Function
    End Class
End Namespace
