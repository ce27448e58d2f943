Namespace Autodesk.RevitAddIns
    ''' <summary>
    ''' An installed Revit product, as found by RevitProductUtility.
    ''' </summary>
    Public Class RevitProduct
        ''' <summary>
        ''' The four values set by the constructor identify the product; the properties after
        ''' Version are filled afterwards through the Friend setters below. All of them are
        ''' read-only to callers outside the assembly.
        ''' </summary>
        Public ReadOnly Property ProductCode As Guid
        Public ReadOnly Property Product As ProductType
        Public ReadOnly Property Architecture As AddInArchitecture
        Public ReadOnly Property Version As RevitVersion
        ''' <summary>
        ''' Until its setter runs, each property from here down keeps its type's default: Nothing
        ''' for the strings, 0 for SubVersion and the default enum value for Language.
        ''' </summary>
        Public ReadOnly Property Name As String
        Public ReadOnly Property InstallLocation As String
        Public ReadOnly Property Language As LanguageType
        Public ReadOnly Property AllUsersAddInFolder As String
        Public ReadOnly Property CurrentUserAddInFolder As String
        Public ReadOnly Property ReleaseSubVersion As String
        Public ReadOnly Property SubVersion As UInteger

        ''' <summary>
        ''' Friend, so only code in this assembly can create a product. It takes just the
        ''' identifying values; the other details are attached one at a time afterwards.
        ''' </summary>
        Friend Sub New(ByVal productCode As Guid, ByVal product As ProductType, ByVal architecture As AddInArchitecture, ByVal version As RevitVersion)
            _ProductCode = productCode
            _Product = product
            _Architecture = architecture
            _Version = version
        End Sub

        ''' <summary>
        ''' Each setter writes the read-only property's backing field directly, here _Name. Later
        ''' calls overwrite earlier values.
        ''' </summary>
        Friend Sub SetName(ByVal name As String)
            _Name = name
        End Sub

        Friend Sub SetInstallLocation(ByVal location As String)
            _InstallLocation = location
        End Sub

        Friend Sub SetLanguage(ByVal language As LanguageType)
            _Language = language
        End Sub

        Friend Sub SetAllUsersAddInFolder(ByVal folder As String)
            _AllUsersAddInFolder = folder
        End Sub

        Friend Sub SetCurrentUserAddInFolder(ByVal folder As String)
            _CurrentUserAddInFolder = folder
        End Sub

        ''' <summary>
        ''' ReleaseSubVersion (text) and SubVersion (number) are stored independently, and setting
        ''' one leaves the other unchanged.
        ''' </summary>
        Friend Sub SetReleaseSubVersion(ByVal subVersion As String)
            _ReleaseSubVersion = subVersion
        End Sub

        Friend Sub SetSubVersion(ByVal subVersion As UInteger)
            _SubVersion = subVersion
        End Sub
    End Class
End Namespace
