' Strongly typed access to the StringTable strings of the add-in (the resx beside this file holds them).
Namespace Wellalor.RevitAddin.Tables

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module StringTable

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Wellalor.RevitAddin.Tables.Resources.StringTable", GetType(StringTable).Assembly)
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

        Friend ReadOnly Property AttributeErrorMsg() As String
            Get
                Return ResourceManager.GetString("AttributeErrorMsg", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AttributeTypeMismatchErrorMsg() As String
            Get
                Return ResourceManager.GetString("AttributeTypeMismatchErrorMsg", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ComparingIncompatibleTypesErrorMsg() As String
            Get
                Return ResourceManager.GetString("ComparingIncompatibleTypesErrorMsg", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FilterTypeMissingErrorMsg() As String
            Get
                Return ResourceManager.GetString("FilterTypeMissingErrorMsg", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidFilterTypeForNumericValueErrorMsg() As String
            Get
                Return ResourceManager.GetString("InvalidFilterTypeForNumericValueErrorMsg", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
