' Strongly typed access to the MessageManager strings of the add-in (the resx beside this file holds them).
Namespace Wellalor.RevitAddin.Tables.Messages

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module MessageManager

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Wellalor.RevitAddin.Tables.Resources.MessageManager", GetType(MessageManager).Assembly)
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

        Friend ReadOnly Property AttributeClassNotImplemented() As String
            Get
                Return ResourceManager.GetString("AttributeClassNotImplemented", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CannotBindAttributeOfTypeToObject() As String
            Get
                Return ResourceManager.GetString("CannotBindAttributeOfTypeToObject", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReadonlyMarker() As String
            Get
                Return ResourceManager.GetString("ReadonlyMarker", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
