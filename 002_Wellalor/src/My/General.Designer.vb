' Strongly typed access to the General strings of the add-in (the resx beside this file holds them).
Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module General

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("My.Resources.General", GetType(General).Assembly)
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

        Friend ReadOnly Property ButtonClose() As String
            Get
                Return ResourceManager.GetString("ButtonClose", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonDelete() As String
            Get
                Return ResourceManager.GetString("ButtonDelete", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonEdit() As String
            Get
                Return ResourceManager.GetString("ButtonEdit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonExport() As String
            Get
                Return ResourceManager.GetString("ButtonExport", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ButtonImport() As String
            Get
                Return ResourceManager.GetString("ButtonImport", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Categories() As String
            Get
                Return ResourceManager.GetString("Categories", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConfirmDeleteCategory() As String
            Get
                Return ResourceManager.GetString("ConfirmDeleteCategory", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConfirmDeleteShortcuts() As String
            Get
                Return ResourceManager.GetString("ConfirmDeleteShortcuts", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeleteCategoryCaption() As String
            Get
                Return ResourceManager.GetString("DeleteCategoryCaption", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeleteShortcutsCaption() As String
            Get
                Return ResourceManager.GetString("DeleteShortcutsCaption", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorCaption() As String
            Get
                Return ResourceManager.GetString("ErrorCaption", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ExportError() As String
            Get
                Return ResourceManager.GetString("ExportError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HelpHint() As String
            Get
                Return ResourceManager.GetString("HelpHint", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ImportError() As String
            Get
                Return ResourceManager.GetString("ImportError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property KeyboardShortcuts() As String
            Get
                Return ResourceManager.GetString("KeyboardShortcuts", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelCategories() As String
            Get
                Return ResourceManager.GetString("LabelCategories", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelShortcuts() As String
            Get
                Return ResourceManager.GetString("LabelShortcuts", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LabelSuffix() As String
            Get
                Return ResourceManager.GetString("LabelSuffix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShortcutSetFileFilter() As String
            Get
                Return ResourceManager.GetString("ShortcutSetFileFilter", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
