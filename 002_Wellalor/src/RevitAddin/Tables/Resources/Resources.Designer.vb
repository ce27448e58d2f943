' Strongly typed access to the Resources strings of the add-in (the resx beside this file holds them).
Namespace Wellalor.RevitAddin.Tables

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Wellalor.RevitAddin.Tables.Resources.Resources", GetType(Resources).Assembly)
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

        Friend ReadOnly Property E_DatasourceNotBound() As String
            Get
                Return ResourceManager.GetString("E_DatasourceNotBound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property E_DatasourceRequired() As String
            Get
                Return ResourceManager.GetString("E_DatasourceRequired", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property E_KeyColumnNotFound() As String
            Get
                Return ResourceManager.GetString("E_KeyColumnNotFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property E_RefreshTableFailed() As String
            Get
                Return ResourceManager.GetString("E_RefreshTableFailed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property E_WriteTableFailed() As String
            Get
                Return ResourceManager.GetString("E_WriteTableFailed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property M_ColumnExists() As String
            Get
                Return ResourceManager.GetString("M_ColumnExists", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property M_RefreshTableProgressMsg() As String
            Get
                Return ResourceManager.GetString("M_RefreshTableProgressMsg", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property M_UpdateDatabaseCommitMsg() As String
            Get
                Return ResourceManager.GetString("M_UpdateDatabaseCommitMsg", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property M_WriteTableProgressMsg() As String
            Get
                Return ResourceManager.GetString("M_WriteTableProgressMsg", resourceCulture)
            End Get
        End Property

        Friend NotInheritable Class MultiColumnTable

            Friend Shared ReadOnly Property ColumnHeader() As String
                Get
                    Return ResourceManager.GetString("MultiColumnTable_ColumnHeader", resourceCulture)
                End Get
            End Property
        End Class
    End Module
End Namespace
