' Finds the Revit products installed on this machine and builds a RevitProduct for each one.
' GetAllInstalledRevitProducts first rebuilds the shared RevitInstallTable. It then calls
' MsiEnumClients with "Revit" to get product codes from Windows Installer and passes each code to
' getRevitProductFromAppName. A code that fits the expected digit layout is decoded from its
' digits and completed with Windows Installer product info. Any other code is looked up in the
' table and completed from its Uninstall registry key, first through the managed registry API and
' then through native calls. The convert functions translate between numeric codes and the
' LanguageType, RevitVersion and ProductType enums.
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Globalization




Namespace Autodesk.RevitAddIns
    ''' <summary>
    ''' Every member is Shared, so callers use the class directly; RevitInstallTable is the only
    ''' state that carries over between calls, and each public scan rebuilds it.
    ''' </summary>
    Public NotInheritable Class RevitProductUtility


        Private Declare Auto Function RegOpenKeyEx Lib "advapi32.dll" (
            ByVal hKey As UIntPtr,
            ByVal lpSubKey As String,
            ByVal ulOptions As Integer,
            ByVal samDesired As Integer,
            <System.Runtime.InteropServices.Out>
        ByRef phkResult As UIntPtr
        ) As Integer


        ''' <summary>
        ''' Overload for string values: the value is written into the StringBuilder, and lpcbData
        ''' goes in as the buffer size and comes back as the size actually written.
        ''' </summary>
        Private Declare Auto Function RegQueryValueEx Lib "advapi32.dll" (
         ByVal hKey As UIntPtr,
         ByVal lpValueName As String,
         ByVal lpReserved As Integer,
         <System.Runtime.InteropServices.Out>
        ByRef lpType As UInteger,
         ByVal lpData As StringBuilder,
         <System.Runtime.InteropServices.Out>
        ByRef lpcbData As UInteger
        ) As Integer


        ''' <summary>
        ''' Overload for a numeric value: the parameter named lpcbData sits in the data position and
        ''' receives the value itself, while lpcbSecondaryData is the size argument, so callers pass
        ''' 4 in it for a 32-bit value.
        ''' </summary>
        Private Declare Auto Function RegQueryValueEx Lib "advapi32.dll" (
         ByVal hKey As UIntPtr,
         ByVal lpValueName As String,
         ByVal lpReserved As Integer,
             <System.Runtime.InteropServices.Out>
        ByRef lpType As UInteger,
         <System.Runtime.InteropServices.Out>
        ByRef lpcbData As UInteger,
         <System.Runtime.InteropServices.Out>
        ByRef lpcbSecondaryData As UInteger
                                          ) As Integer


        Private Declare Function RegCloseKey Lib "advapi32.dll" (
            ByVal hKey As UIntPtr
        ) As Integer

        Private Declare Unicode Function MsiEnumClients Lib "msi.dll" (
            ByVal szProductCode As String,
            ByVal iProductIndex As UInteger,
            ByVal lpProductBuf As String
        ) As UInteger

        Private Declare Unicode Function MsiGetComponentPath Lib "msi.dll" (
            ByVal szProduct As String,
            ByVal szComponent As String,
            ByVal lpPathBuf As String,
            <System.Runtime.InteropServices.Out>
            ByRef pcchPathBuf As UInteger
        ) As Integer


        Private Declare Unicode Function MsiGetProductInfo Lib "msi.dll" (
            ByVal szProductCode As String,
            ByVal szPropertyCode As String,
            ByVal lpPathBuf As String,
            <System.Runtime.InteropServices.Out>
            ByRef pcchPathBuf As Int32
        ) As Integer


        ''' <summary>
        ''' Standard Win32 access masks; KEY_READ is added to one WOW64 flag so that RegOpenKeyEx
        ''' opens either the 32-bit or the 64-bit registry view explicitly.
        ''' </summary>
        Private Const KEY_READ As Integer = &H20019
        Private Const KEY_WOW64_64KEY As Integer = &H100
        Private Const KEY_WOW64_32KEY As Integer = &H200

        'This table is necessary to get the install location for a given product id.
        Private Shared RevitInstallTable As Hashtable
        ''' <summary>
        ''' Root handle that the native RegOpenKeyEx fallback opens the Uninstall subkey under.
        ''' </summary>
        Private Shared hKey As UIntPtr = New UIntPtr(2147483650UI)

#Region "Public Methods"

        '
        ' Summary:
        '     Get a list of all the installed Revit products
        '
        ' Returns:
        '     List of RevitProduct objects
        Public Shared Function GetAllInstalledRevitProducts() As List(Of RevitProduct)

            ' Products are added as they are found, so if a later step throws, the catch below
            ' still returns the ones already collected.
            Dim res As List(Of RevitProduct) = New List(Of RevitProduct)

            ' Runs outside the Try, so the table is rebuilt even when the enumeration below fails;
            ' getInstalledRevitProductByID reads the table without a null check and depends on
            ' this call.
            initializeTable()

            Try


                Dim list = GetProductIDs()

                For Each id As String In list

                    ' Returns Nothing for a code that neither matches the digit layout nor appears
                    ' in the table, and such codes are dropped.
                    Dim rp = getRevitProductFromAppName(id)

                    If (rp IsNot Nothing) Then
                        res.Add(rp)
                    End If
                Next

            Catch ex As Exception
                'do nothing - just return list
            End Try

            Return res
        End Function


        ''' <summary>
        ''' Maps the decimal language codes stored in registry and product-code data to
        ''' LanguageType; for example 1033 gives English_USA, and any code not listed gives Unknown.
        ''' </summary>
        Friend Shared Function convertLanguageCodeToType(ByVal code As Integer) As LanguageType


            Select Case code
                Case 2057
                    Return LanguageType.English_GB
                Case 2052
                    Return LanguageType.Chinese_Simplified

                Case 1028
                    Return LanguageType.Chinese_Traditional

                Case 1029
                    Return LanguageType.Czech
                Case 1031
                    Return LanguageType.German

                Case 1033
                    Return LanguageType.English_USA
                Case 1034
                    Return LanguageType.Spanish
                Case 1036
                    Return LanguageType.French
                Case 1038
                    Return LanguageType.Hungarian
                Case 1040
                    Return LanguageType.Italian
                Case 1041
                    Return LanguageType.Japanese
                Case 1042
                    Return LanguageType.Korean
                Case 1045
                    Return LanguageType.Polish
                Case 1046
                    Return LanguageType.Brazilian_Portuguese
                Case 1049
                    Return LanguageType.Russian


                Case Else
                    Return LanguageType.Unknown

            End Select


        End Function


        ''' <summary>
        ''' Reverse of convertLanguageCodeToType, returning the code as a string; Unknown and any
        ''' unlisted value fall back to "1033".
        ''' </summary>
        Friend Shared Function convertLanguageTypeToCode(ByVal languageType As LanguageType) As String
            Select Case languageType

                Case LanguageType.Chinese_Simplified
                    Return "2052"
                Case LanguageType.Chinese_Traditional
                    Return "1028"
                Case LanguageType.Czech
                    Return "1029"
                Case LanguageType.German
                    Return "1031"
                Case LanguageType.English_USA
                    Return "1033"
                Case LanguageType.Spanish
                    Return "1034"
                Case LanguageType.French
                    Return "1036"
                Case LanguageType.Hungarian
                    Return "1038"
                Case LanguageType.Italian
                    Return "1040"
                Case LanguageType.Japanese
                    Return "1041"
                Case LanguageType.Korean
                    Return "1042"
                Case LanguageType.Polish
                    Return "1045"
                Case LanguageType.Brazilian_Portuguese
                    Return "1046"
                Case LanguageType.Russian
                    Return "1049"
                Case LanguageType.English_GB
                    Return "2057"
                Case Else
                    Return "1033"
            End Select


        End Function


        ''' <summary>
        ''' Takes the two-digit version from the product code; for example 13 gives Revit2013. The
        ''' regex also accepts 10, which lands in Case Else as Unknown.
        ''' </summary>
        Friend Shared Function converVersionCodeToVersion(ByVal code As Integer) As RevitVersion
            Select Case code
                Case 11
                    Return RevitVersion.Revit2011
                Case 12
                    Return RevitVersion.Revit2012
                Case 13
                    Return RevitVersion.Revit2013
                Case 14
                    Return RevitVersion.Revit2014
                Case 15
                    Return RevitVersion.Revit2015
                Case 16
                    Return RevitVersion.Revit2016
                Case 17
                    Return RevitVersion.Revit2017
                Case 18
                    Return RevitVersion.Revit2018
                Case 19
                    Return RevitVersion.Revit2019
                Case Else
                    Return RevitVersion.Unknown
            End Select


        End Function

        ''' <summary>
        ''' Discipline values come from two hex digits of the product code; 4 and every value above
        ''' 5 give Unknown.
        ''' </summary>
        Friend Shared Function convertDisciplineCodeToProductType(ByVal code As Integer) As ProductType

            Select Case code
                Case 1
                    Return ProductType.Architecture
                Case 2
                    Return ProductType.Structure
                Case 3
                    Return ProductType.MEP
                Case 5
                    Return ProductType.Revit

                Case Else
                    Return ProductType.Unknown
            End Select

        End Function


        ''' <summary>
        ''' Returns string codes on a scale separate from the discipline codes above, so its output
        ''' cannot be fed back into convertDisciplineCodeToProductType; unmapped types share "100"
        ''' with Architecture.
        ''' </summary>
        Friend Shared Function convertProductTypetoCode(ByVal product As ProductType) As String


            Select Case product
                Case ProductType.Architecture
                    Return "100"
                Case ProductType.Structure
                    Return "101"
                Case ProductType.MEP
                    Return "102"
                Case ProductType.Revit
                    Return "103"
                Case Else
                    Return "100"
            End Select


        End Function


#End Region


#Region "Private Methods"
        ''' <summary>
        ''' Reuses the shared Hashtable when it exists, and Clear is needed because Add throws on a
        ''' duplicate key if the same GUIDs are added a second time.
        ''' </summary>
        Private Shared Sub initializeTable()
            If RevitInstallTable IsNot Nothing Then
                RevitInstallTable.Clear()
            Else
                RevitInstallTable = New Hashtable()
            End If

            '32-bit products
            RevitInstallTable.Add("{00000000-0000-0000-0000-000000000001}", New RevitProduct(
                              New System.Guid("{00000000-0000-0000-0000-000000000001}"),
                              ProductType.Architecture, AddInArchitecture.OS32bit, RevitVersion.Revit2011
                              ))

            ' Each key is the braced GUID string exactly as the enumeration returns it, so lookups
            ' are plain string matches and differences in letter case will not match.
            RevitInstallTable.Add("{D05900D9-A765-4CCD-B919-404585ED6F13}", New RevitProduct(
                              New System.Guid("{D05900D9-A765-4CCD-B919-404585ED6F13}"),
                              ProductType.Structure, AddInArchitecture.OS32bit, RevitVersion.Revit2011
                              ))

            RevitInstallTable.Add("{0395A179-ECF5-4062-9E5F-0C2258C464D8}", New RevitProduct(
                              New System.Guid("{0395A179-ECF5-4062-9E5F-0C2258C464D8}"),
                              ProductType.MEP, AddInArchitecture.OS32bit, RevitVersion.Revit2011
                              ))

            RevitInstallTable.Add("{881457E5-FD65-433F-B3E7-A56B00FD01C6}", New RevitProduct(
                              New System.Guid("{881457E5-FD65-433F-B3E7-A56B00FD01C6}"),
                              ProductType.Revit, AddInArchitecture.OS32bit, RevitVersion.Revit2013
             ))

            '64-bit products
            RevitInstallTable.Add("{00000000-0000-0000-0000-000000000002}", New RevitProduct(
                              New System.Guid("{00000000-0000-0000-0000-000000000002}"),
                              ProductType.Architecture, AddInArchitecture.OS64bit, RevitVersion.Revit2011
                              ))

            RevitInstallTable.Add("{291159DA-2AAE-4FB9-ACB5-DD22E2346795}", New RevitProduct(
                              New System.Guid("{291159DA-2AAE-4FB9-ACB5-DD22E2346795}"),
                              ProductType.Structure, AddInArchitecture.OS64bit, RevitVersion.Revit2011
                              ))

            RevitInstallTable.Add("{EAF2448E-626A-420A-A4B3-98044CE93FAA}", New RevitProduct(
                              New System.Guid("{EAF2448E-626A-420A-A4B3-98044CE93FAA}"),
                              ProductType.MEP, AddInArchitecture.OS64bit, RevitVersion.Revit2011
                              ))

            RevitInstallTable.Add("{4C07E04B-B93B-464D-B70E-93FAE794F471}", New RevitProduct(
                              New System.Guid("{4C07E04B-B93B-464D-B70E-93FAE794F471}"),
                              ProductType.Revit, AddInArchitecture.OS64bit, RevitVersion.Revit2013
             ))

        End Sub

        'First we will use the table initialized above to get this product,
        'Then we will look into the registry to get additional information about the product.
        Private Shared Function getInstalledRevitProductByID(ByVal id As String) As RevitProduct

            ' Whichever registry path succeeds, the returned object is the same instance stored in
            ' the table, and its setters change that table entry until the next initializeTable.
            Dim product As RevitProduct = Nothing

            If Not RevitInstallTable.ContainsKey(id) Then
                Return Nothing
            End If

            product = RevitInstallTable.Item(id)


            ' The null-conditional operator keeps a missing Uninstall key from throwing; key is
            ' then Nothing and control moves on to the native fallback.
            Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Uninstall\")?.OpenSubKey(id)

            If key IsNot Nothing Then
                ' A missing value reads as Nothing: CStr then yields Nothing and CInt yields 0,
                ' which becomes LanguageType.Unknown.
                product.SetInstallLocation(CStr(key.GetValue("InstallLocation")))
                product.SetName(CStr(key.GetValue("DisplayName")))
                product.setLanguage(convertLanguageCodeToType(CInt(key.GetValue("Language"))))

                'set file paths
                product.SetAllUsersAddInFolder(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Autodesk\Revit\Addins\" + product.Version.ToString().Replace("Revit", ""))
                ' The folder name is the enum text with "Revit" removed; for example Revit2013
                ' gives ...\Autodesk\Revit\Addins\2013 under the roaming application data folder.
                product.SetCurrentUserAddInFolder(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\Autodesk\Revit\Addins\" + product.Version.ToString().Replace("Revit", ""))

                'close registry key
                key.Close()

                Return product
            End If

            Const NAME_LENGTH = 1024
            Dim keyHandle As UIntPtr
            Dim subKeyName As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & id
            Dim installLanguage As UInteger
            Dim pathLength As UInteger
            Dim valType As UInteger

            ' Tries the 32-bit registry view first and then the 64-bit view, so a product
            ' registered in either view is found; if neither key opens, the product is not
            ' returned.
            If 0 <> RegOpenKeyEx(hKey, subKeyName, 0, KEY_READ + KEY_WOW64_32KEY, keyHandle) Then
                If 0 <> RegOpenKeyEx(hKey, subKeyName, 0, KEY_READ + KEY_WOW64_64KEY, keyHandle) Then
                    Return Nothing
                End If
            End If

            ' RegQueryValueEx overwrites pathLength with the size it returned, so the size is
            ' reset before each query and the buffer is reused.
            pathLength = NAME_LENGTH
            installLanguage = 0
            Dim buffer As New StringBuilder(NAME_LENGTH)
            RegQueryValueEx(keyHandle, "InstallLocation", 0, valType, buffer, pathLength)
            product.SetInstallLocation(buffer.ToString())

            pathLength = NAME_LENGTH
            RegQueryValueEx(keyHandle, "DisplayName", 0, valType, buffer, pathLength)
            product.SetName(buffer.ToString())

            ' Language is read through the numeric overload; 4 is the size of the 32-bit value
            ' that lands in installLanguage, which starts at 0 and so maps to Unknown if nothing
            ' is written.
            pathLength = 4
            RegQueryValueEx(keyHandle, "Language", 0, valType, installLanguage, pathLength)
            product.setLanguage(convertLanguageCodeToType(CInt(installLanguage)))

            'set file paths
            product.SetAllUsersAddInFolder(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Autodesk\Revit\Addins\" + product.Version.ToString().Replace("Revit", ""))
            product.SetCurrentUserAddInFolder(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\Autodesk\Revit\Addins\" + product.Version.ToString().Replace("Revit", ""))

            'close registry key
            RegCloseKey(keyHandle)

            Return product

        End Function


        Private Shared Function GetProductIDs() As List(Of String)
            Dim res As List(Of String) = New List(Of String)()
            ' A 38-character buffer holds one braced GUID, such as 8+4+4+4+12 hex digits plus 4
            ' dashes and 2 braces.
            Dim sid As String = New String("0"c, 38)
            Dim i As UInteger = 0

            Const SRC_PROD = "Revit"

            ' Index i counts up from 0, and the loop stops at the first call that returns a
            ' nonzero status, which includes the end of the list.
            While (MsiEnumClients(SRC_PROD, i, sid) = 0)
                i += 1UI
                ' Each call writes into the same sid buffer, so its current text is copied before
                ' the next call writes into it again.
                Dim istr As String = String.Copy(sid)

                res.Add(istr)
            End While


            Return res
        End Function


        Private Shared Function getRevitProductFromAppName(ByVal s As String) As RevitProduct

            Dim r As System.Text.RegularExpressions.Regex
            Dim m As Match
            Dim versionCode As Integer
            Dim architecture As AddInArchitecture
            Dim version As RevitVersion

            Dim productDiscipline As Integer

            Dim result As RevitProduct

            Dim DisplayNameLength As Int32
            Dim InstallLocationLength As Int32

            ' A product code {xxxxxxxx-VVSS-DDAA-LLLL-xxxxxxxxxxxx}: version 11 to 19 (decimal), then
            ' in hex subversion ($1), discipline ($2), architecture ($3) and language ($4).
            r = New Regex("^\{[0-9A-F]{8}-(?<version>1\d)([0-9A-F]{2})-([0-9A-F]{2})([0-9A-F]{2})-([0-9A-F]{4})-[0-9A-F]{12}\}")

            m = r.Match(s)

            If Not m.Success Then
                ' A code that does not fit the layout goes to the fixed table, and only the
                ' products listed there can be found this way.
                Return getInstalledRevitProductByID(s)
            End If

            ' For example, a code beginning {xxxxxxxx-1302- has "13" as its version, which gives
            ' versionCode 13 and Revit2013, and "02" as the subversion.
            versionCode = Int32.Parse(m.Result("${version}"))
            architecture = If(m.Result("$3").CompareTo("ARCHITECTURE_32BIT_VALUE") = 0, AddInArchitecture.OS32bit, AddInArchitecture.OS64bit)
            version = converVersionCodeToVersion(versionCode)

            ' The two discipline digits are parsed as hex; for example "02" gives 2 and
            ' ProductType.Structure.
            productDiscipline = Int32.Parse(m.Result("$2"), NumberStyles.AllowHexSpecifier)
            result = New RevitProduct(New System.Guid(s), convertDisciplineCodeToProductType(productDiscipline), architecture, version)

            ' The four language digits are parsed as hex; for example "0409" gives 1033 and
            ' English_USA.
            Dim language As Integer = Int32.Parse(m.Result("$4"), NumberStyles.AllowHexSpecifier)
            result.setLanguage(convertLanguageCodeToType(language))
            result.setReleaseSubVersion("")

            Dim DisplayName As String = New String(" "c, 260)
            Dim InstallLocation As String = New String(" "c, 260)
            DisplayNameLength = 260
            InstallLocationLength = 260

            ' Each buffer starts as 260 spaces with its length set to 260; the call writes the
            ' value and updates the length, and the Substring calls below then cut off the unused
            ' padding.
            MsiGetProductInfo(s, "ProductName", DisplayName, DisplayNameLength)
            MsiGetProductInfo(s, "InstallLocation", InstallLocation, InstallLocationLength)

            DisplayName = DisplayName.Substring(0, DisplayNameLength)
            InstallLocation = InstallLocation.Substring(0, InstallLocationLength)

            result.SetName(DisplayName)
            result.SetInstallLocation(InstallLocation)

            ' The subversion digits parsed as hex; for example "0A" gives 10.
            Dim subversion As UInteger = UInt32.Parse(m.Result("$1"), NumberStyles.AllowHexSpecifier)
            result.setSubversion(subversion)

            ' Add-in folders are built the same way as in getInstalledRevitProductByID, from the
            ' version name with "Revit" removed, under the common and the per-user application
            ' data folders.
            result.SetAllUsersAddInFolder(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Autodesk\Revit\Addins\" + result.Version.ToString().Replace("Revit", ""))
            result.SetCurrentUserAddInFolder(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\Autodesk\Revit\Addins\" + result.Version.ToString().Replace("Revit", ""))


            Return result


        End Function
#End Region

    End Class
End Namespace
