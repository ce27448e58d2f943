' Loads localized resources from manifest streams embedded in the main assembly, with names
' resolved relative to a given type. InternalGetResourceSet first checks the per-culture cache and
' maps the neutral culture to the invariant one. It then opens the stream and stores the new set
' through AddResourceSet, which locks the shared table and keeps whichever set was stored first.
' When no stream is found, the base class lookup runs instead.
Option Compare Text

Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Resources

Namespace ShortCutDevExpressUI
    Public Class SingleAssemblyComponentResourceManager
        Inherits ComponentResourceManager

        ''' <summary>
        ''' Scopes the manifest resource name to this type's namespace in GetManifestResourceStream.
        ''' </summary>
        Private contextTypeInfo As Type
        ''' <summary>
        ''' Read once, on the first lookup, from the main assembly's NeutralResourcesLanguage
        ''' attribute.
        ''' </summary>
        Private neutralResourcesCulture As CultureInfo

        Public Sub New(t As Type)
            MyBase.New(t)
            contextTypeInfo = t
        End Sub

        Protected Overrides Function InternalGetResourceSet(culture As CultureInfo, createIfNotExists As Boolean, tryParents As Boolean) As ResourceSet
            Dim rs As ResourceSet
            Dim objResourceFileName As String
            ' Is it already loaded?
            rs = CType(ResourceSets(culture), ResourceSet)
            If rs IsNot Nothing Then
                Return rs
            End If
            ' Not there, load it
            Dim resourceStream As Stream = Nothing
            objResourceFileName = Nothing
            If neutralResourcesCulture Is Nothing Then
                neutralResourcesCulture = GetNeutralResourcesLanguage(MainAssembly)
            End If
            ' The neutral culture is embedded as the invariant resources
            If neutralResourcesCulture.Equals(culture) Then
                culture = CultureInfo.InvariantCulture
            End If
            objResourceFileName = GetResourceFileName(culture)
            resourceStream = MainAssembly.GetManifestResourceStream(contextTypeInfo, objResourceFileName)
            If resourceStream IsNot Nothing Then
                rs = New ResourceSet(resourceStream)
                ' rs is passed ByRef, so if another caller cached a set for this culture first,
                ' that set is returned and the new one is disposed.
                AddResourceSet(ResourceSets, culture, rs)
            Else
                rs = MyBase.InternalGetResourceSet(culture, createIfNotExists, tryParents)
            End If
            Return rs
        End Function

        Private Shared Sub AddResourceSet(lhtSets As Hashtable, culture As CultureInfo, ByRef rs As ResourceSet)
            ' Locking the shared table keeps concurrent lookups from adding two sets for one
            ' culture.
            SyncLock lhtSets
                ' Keep the first one encountered
                Dim rsOld As ResourceSet = CType(lhtSets(culture), ResourceSet)
                If rsOld IsNot Nothing Then
                    If Not Object.Equals(rsOld, rs) Then
                        rs.Dispose()
                        rs = rsOld
                    End If
                Else
                    lhtSets.Add(culture, rs)
                End If
            End SyncLock
        End Sub
    End Class
End Namespace

Namespace ShortCutDevExpressUI
    Public Module Utilities
        Friend Function UniqueReplace(pString As String, pNewString As String,
                                      pOldString As String) As String
            Dim replaceString As String
            replaceString = Replace(pString, "", pOldString)
            replaceString = Replace(replaceString, "", pNewString)
            Return replaceString
        End Function
    End Module
End Namespace
