' Strongly typed access to the ResourceHelper strings of the add-in (the resx beside this file holds them).
Namespace Wellalor.RevitAddin.Tables

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module ResourceHelper

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Wellalor.RevitAddin.Tables.Resources.ResourceHelper", GetType(ResourceHelper).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary> The string of the given resource key. </summary>
        Friend Function GetResourceString(key As String) As String
            Return ResourceManager.GetString(key)
        End Function
    End Module
End Namespace
