' Strongly typed access to the StyleNames strings of the add-in (the resx beside this file holds them).
Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module StyleNames

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("My.Resources.StyleNames", GetType(StyleNames).Assembly)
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

        Friend ReadOnly Property FooterRowStyle() As String
            Get
                Return ResourceManager.GetString("FooterRowStyle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeaderRowStyle() As String
            Get
                Return ResourceManager.GetString("HeaderRowStyle", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
