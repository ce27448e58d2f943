' Strongly typed access to the DialogLanguage strings of the add-in (the resx beside this file holds them).
Namespace Wellalor.RevitAddin.Tables.Localization

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module DialogLanguage

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Wellalor.RevitAddin.Tables.Resources.DialogLanguage", GetType(DialogLanguage).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property DownloadingStatusText() As String
            Get
                Return ResourceManager.GetString("DownloadingStatusText", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
