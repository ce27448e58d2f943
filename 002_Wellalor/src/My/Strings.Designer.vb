' Strongly typed access to the Strings strings of the add-in (the resx beside this file holds them).
Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Strings

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("My.Resources.Strings", GetType(Strings).Assembly)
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

        Friend ReadOnly Property ClassProperty_InvalidArguments() As String
            Get
                Return ResourceManager.GetString("ClassProperty_InvalidArguments", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ClassProperty_NOTransformer() As String
            Get
                Return ResourceManager.GetString("ClassProperty_NOTransformer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ClassProperty_PropertyType() As String
            Get
                Return ResourceManager.GetString("ClassProperty_PropertyType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ClassProperty_PropertyXNotFound() As String
            Get
                Return ResourceManager.GetString("ClassProperty_PropertyXNotFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ClassProperty_SubCategory() As String
            Get
                Return ResourceManager.GetString("ClassProperty_SubCategory", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
