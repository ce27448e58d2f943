' Strongly typed access to the Messages strings of the add-in (the resx beside this file holds them).
Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Messages

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("My.Resources.Messages", GetType(Messages).Assembly)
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

        Friend ReadOnly Property DoneMatrix() As String
            Get
                Return ResourceManager.GetString("DoneMatrix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MatrixNoGuidTextInternal() As String
            Get
                Return ResourceManager.GetString("MatrixNoGuidTextInternal", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MatrixNoNameTextInternal() As String
            Get
                Return ResourceManager.GetString("MatrixNoNameTextInternal", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MatrixNoSharedparameters() As String
            Get
                Return ResourceManager.GetString("MatrixNoSharedparameters", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
