Option Strict On
Imports System.Reflection
Namespace Autodesk.RevitAddIns
    ''' <summary>
    ''' Class for Revit AddIn manifest file utility.
    ''' </summary>
    Public NotInheritable Class AddInManifestUtility
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Get Revit addin manifest file.
        ''' </summary>
        ''' <param name="fileName">The manifest file name</param>
        ''' <returns>Instance of RevitAddInManifest</returns>
        Public Shared Function GetRevitAddInManifest(ByVal fileName As String) As RevitAddInManifest
            ' Both steps can throw: a null, empty or non-.addin name fails here, and errors from
            ' Load reach the caller instead of being collected.
            Dim manifest As RevitAddInManifest = createRevitAddInManifest(fileName)
            manifest.Load()
            Return manifest
        End Function
        ''' <summary>
        ''' Get a collection of Revit addin manifest file from a given folder.
        ''' </summary>
        ''' <param name="folderPath">Folder path</param>
        ''' <param name="invalidFormatManifestDictionary">If errors happen when get the manifest files, the error info will be collected with invalidFormatManifestDictionary.
        ''' Key is the file name, and value is the error message</param>
        ''' <returns>A list of RevitAddInManifest</returns>
        ''' <remarks>Only the manifest files in the current folder will be returned. Manifest files in sub-folder will not be returned.</remarks>
        Public Shared Function GetRevitAddInManifests(ByVal folderPath As String, ByVal invalidFormatManifestDictionary As Dictionary(Of String, String)) As List(Of RevitAddInManifest)
            Dim revitAddInManifests As New List(Of RevitAddInManifest)
            ' A missing folder gives an empty list, not an exception.
            Dim directory As New IO.DirectoryInfo(folderPath)
            If Not directory.Exists Then
                Return revitAddInManifests
            End If

            ' Only the top level of the folder is searched. A manifest that fails to load is
            ' recorded in the dictionary and skipped.
            For Each file As IO.FileInfo In directory.GetFiles(RevitAddInConstants.ADDINFILE)
                getAddInManifest(revitAddInManifests, file.FullName, False, invalidFormatManifestDictionary)
            Next
            Return revitAddInManifests
        End Function
        ''' <summary>
        ''' Get a collection of Revit addin manifest file from Revit products installed on this computer.
        ''' </summary>
        ''' <param name="revitVersion">Revit version.</param>
        ''' <param name="osString">OS type: x64/x86.</param>
        ''' <param name="invalidFormatManifestDictionary">If errors happen when get the manifest files, the error info will be collected with invalidFormatManifestDictionary.
        ''' Key is the file name, and value is the error message</param>
        ''' <returns>A list of RevitAddInManifest</returns>
        Public Shared Function GetRevitAddInBundleManifests(ByVal revitVersion As String, ByVal osString As String, ByVal invalidFormatManifestDictionary As Dictionary(Of String, String)) As List(Of RevitAddInManifest)
            Dim revitAddInManifests As New List(Of RevitAddInManifest)
            Dim [module] As System.Reflection.Assembly = Nothing
            Dim autoDeskProgramRegProductDataObj As Object = Nothing
            Dim getPathsMethod As MethodInfo = Nothing
            ' Holds the single argument for GetRevitProductFilePaths, which is the registry object
            ' built below.
            Dim calcParameters(0) As Object
            Dim returnedBundleManifests As Object
            Dim manifestEnumerable As IEnumerable
            Try
                'get the bundle manifest files from Product() class.
                [module] = System.Reflection.Assembly.Load("AutodeskProgramRegistry")

                If [module] Is Nothing Then
                    Return Nothing
                End If
                'create an object to receive the returning value.
                autoDeskProgramRegProductDataObj = [module].CreateInstance("AutodeskProgramRegistry.AutoDeskProgramRegBase")
                If autoDeskProgramRegProductDataObj Is Nothing Then
                    Return Nothing
                End If
                'We have to provide the parameters arrors according to the Method AutoDeskProgramRegBase.GetRevitProductFilePaths().
                Dim autoDeskProgramRegProductDataType As System.Type = [module].[GetType]("AutodeskProgramRegistry.AutoDeskProgramRegBase")
                getPathsMethod = autoDeskProgramRegProductDataType.GetMethod("GetRevitProductFilePaths")
                If getPathsMethod Is Nothing Then
                    Return Nothing
                End If


                'define the parameters of the constructor method
                Dim revitAutoDeskProgramRegType As System.Type = [module].[GetType]("AutodeskProgramRegistry.AutoDeskProgramReg")
                Dim revitAutoDeskProgramRegConstructors As System.Reflection.ConstructorInfo() = revitAutoDeskProgramRegType.GetConstructors()

                ' The argument order must match the first constructor returned: the ProductVersion
                ' constant, then the OS type, then the Revit version.
                Dim parameters As Object() = New [Object](2) {}
                parameters(0) = RevitAddInConstants.PRODUCTVERSION
                parameters(1) = osString
                parameters(2) = revitVersion
                calcParameters(0) = revitAutoDeskProgramRegConstructors(0).Invoke(parameters)
            Catch
                Return Nothing
            End Try
            ' This call and the loop below are outside the Try, so their exceptions reach the
            ' caller.
            returnedBundleManifests = getPathsMethod.Invoke(autoDeskProgramRegProductDataObj, calcParameters)

            'returnedBundleManifests method return is an Object type which cannot be enumerated by ForEach. 
            'below is a workaround
            manifestEnumerable = DirectCast(returnedBundleManifests, IEnumerable)
            ' Items are read by reflection because their type is not referenced here. Each item
            ' must expose a FilePath property, and its ToString is used as the path.
            For Each manifest As Object In manifestEnumerable
                'only in this way, the compiler will not warning that AutodeskProgramRegistry.revitproductdata cannot be found
                Dim manifestType As Type = manifest.GetType()
                Dim manifestProperty As PropertyInfo = manifestType.GetProperty("FilePath")
                Dim manifestPath As Object = manifestProperty.GetValue(manifest, Nothing)
                getAddInManifest(revitAddInManifests, manifestPath.ToString(), False, invalidFormatManifestDictionary)
            Next
            Return revitAddInManifests
        End Function
        ''' <summary>
        ''' Create RevitAddInManifest for different purpose file.
        ''' </summary>
        ''' <param name="fileName">manifest file name</param>
        ''' <returns>RevitAddInManifest</returns>
        Friend Shared Function createRevitAddInManifest(ByVal fileName As String) As RevitAddInManifest
            ' An empty string is rejected with ArgumentNullException, the same as Nothing.
            If String.IsNullOrEmpty(fileName) Then
                Throw New ArgumentNullException(RevitAddInConstants.FILENAME_NULL_OR_EMPTY)
            ElseIf fileName.ToLower().EndsWith(RevitAddInConstants.ADDIN) Then
                Dim file As New IO.FileInfo(fileName)
                Return New RevitAddInManifest(file.FullName)
            Else
                Throw New ArgumentException(RevitAddInConstants.FILENAME_INCORRECT_WARNING & fileName)
            End If
        End Function
        ''' <summary>
        ''' Get a collection of Revit Internal addin manifest file.
        ''' </summary>
        ''' <param name="folderPath">Folder path</param>
        ''' <param name="invalidFormatManifestDictionary">If errors happen when get the manifest files, the error info will be collected with invalidFormatManifestDictionary.
        ''' Key is the file name, and value is the error message</param>
        ''' <returns>A list of RevitAddInManifest</returns>
        Friend Shared Function GetRevitInternalAddInManifests(ByVal folderPath As String, ByVal invalidFormatManifestDictionary As Dictionary(Of String, String)) As List(Of RevitAddInManifest)
            Dim revitAddInManifests As New List(Of RevitAddInManifest)
            If Not IO.Directory.Exists(folderPath) Then
                Return revitAddInManifests
            End If

            ' Only direct subfolders are searched. .addin files in folderPath itself or at deeper
            ' levels are ignored, and every manifest found is marked internal.
            Dim directorys() As String = IO.Directory.GetDirectories(folderPath)
            For Each directory As String In directorys
                For Each file As String In IO.Directory.GetFiles(directory, RevitAddInConstants.ADDINFILE)
                    getAddInManifest(revitAddInManifests, file, True, invalidFormatManifestDictionary)
                Next

            Next
            Return revitAddInManifests
        End Function

        ''' <summary>
        ''' Adds the loaded manifest to the list. On any exception it records the path and message
        ''' if a dictionary is given; with Nothing the failure is dropped.
        ''' </summary>
        Private Shared Sub getAddInManifest(ByVal revitAddInManifests As List(Of RevitAddInManifest), ByVal fullName As String, ByVal isInternal As Boolean, ByVal invalidFormatManifestDictionary As Dictionary(Of String, String))
            Try
                Dim manifest As New RevitAddInManifest(fullName)
                manifest.IsInternalAddIn = isInternal
                manifest.Load()
                revitAddInManifests.Add(manifest)
            Catch ex As Exception
                If Not IsNothing(invalidFormatManifestDictionary) Then
                    ' Add throws if this path is already a key, and that exception leaves the
                    ' Catch.
                    invalidFormatManifestDictionary.Add(fullName, ex.Message)
                End If
            End Try

        End Sub
    End Class
End Namespace
