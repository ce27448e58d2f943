' Strongly typed access to the Localizer strings of the add-in (the resx beside this file holds them).
Namespace Wellalor.RevitAddin.Tables

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Localizer

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Wellalor.RevitAddin.Tables.Resources.Localizer", GetType(Localizer).Assembly)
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

        Friend ReadOnly Property CancelButonText() As String
            Get
                Return ResourceManager.GetString("CancelButonText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ElementDialogSelected() As String
            Get
                Return ResourceManager.GetString("ElementDialogSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ElementMultSelectTitle() As String
            Get
                Return ResourceManager.GetString("ElementMultSelectTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ElementSelectTitle() As String
            Get
                Return ResourceManager.GetString("ElementSelectTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ElementSelectionInstructions() As String
            Get
                Return ResourceManager.GetString("ElementSelectionInstructions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileDialogSaveFilter() As String
            Get
                Return ResourceManager.GetString("FileDialogSaveFilter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HamatPlaceHolderTooltip() As String
            Get
                Return ResourceManager.GetString("HamatPlaceHolderTooltip", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NextStepText() As String
            Get
                Return ResourceManager.GetString("NextStepText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SetUpdateWizardText() As String
            Get
                Return ResourceManager.GetString("SetUpdateWizardText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TableDefaultTooltip() As String
            Get
                Return ResourceManager.GetString("TableDefaultTooltip", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TableTooltipText() As String
            Get
                Return ResourceManager.GetString("TableTooltipText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectAllImage() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SelectAllImage", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SelectNoneImage() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SelectNoneImage", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property InvertSelectionImage() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("InvertSelectionImage", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
