' Strongly typed access to the Resources strings of the add-in (the resx beside this file holds them).
Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("My.Resources.Resources", GetType(Resources).Assembly)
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

        Friend ReadOnly Property Tables() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Tables", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TablesSmall() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TablesSmall", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PinOn() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PinOn", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PinOff() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PinOff", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property View16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("View16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Select16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Select16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SelectAll() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SelectAll", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SelectNone() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SelectNone", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property InvertSelection() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("InvertSelection", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CalculationAttributeMissingInput() As String
            Get
                Return ResourceManager.GetString("CalculationAttributeMissingInput", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CategoriesDialog_ChooseCategories() As String
            Get
                Return ResourceManager.GetString("CategoriesDialog_ChooseCategories", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CategoriesDialog_NothingSelected() As String
            Get
                Return ResourceManager.GetString("CategoriesDialog_NothingSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CategoriesDialog_SelectCategories() As String
            Get
                Return ResourceManager.GetString("CategoriesDialog_SelectCategories", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CategoriesDialog_SelectCategory() As String
            Get
                Return ResourceManager.GetString("CategoriesDialog_SelectCategory", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CategoriesDialog_SelectedCount() As String
            Get
                Return ResourceManager.GetString("CategoriesDialog_SelectedCount", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ChartVisibleCategoryMaterial() As String
            Get
                Return ResourceManager.GetString("ChartVisibleCategoryMaterial", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CommandFailed() As String
            Get
                Return ResourceManager.GetString("CommandFailed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConfigureTablesCommandName() As String
            Get
                Return ResourceManager.GetString("ConfigureTablesCommandName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CopyElementsFailed() As String
            Get
                Return ResourceManager.GetString("CopyElementsFailed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CopyElementsTransaction() As String
            Get
                Return ResourceManager.GetString("CopyElementsTransaction", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeleteFieldQuestion() As String
            Get
                Return ResourceManager.GetString("DeleteFieldQuestion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeleteTableQuestion() As String
            Get
                Return ResourceManager.GetString("DeleteTableQuestion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DialogEditCategory_ButtonCancel() As String
            Get
                Return ResourceManager.GetString("DialogEditCategory_ButtonCancel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DialogEditCategory_ButtonOK() As String
            Get
                Return ResourceManager.GetString("DialogEditCategory_ButtonOK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DialogEditCategory_CategoryCommon() As String
            Get
                Return ResourceManager.GetString("DialogEditCategory_CategoryCommon", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DialogEditCategory_DialogCaption_New() As String
            Get
                Return ResourceManager.GetString("DialogEditCategory_DialogCaption_New", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DialogEditCategory_DialogCaption_Rename() As String
            Get
                Return ResourceManager.GetString("DialogEditCategory_DialogCaption_Rename", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DialogEditCategory_Error_IllegalChars() As String
            Get
                Return ResourceManager.GetString("DialogEditCategory_Error_IllegalChars", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DialogEditCategory_Error_NameEmpty() As String
            Get
                Return ResourceManager.GetString("DialogEditCategory_Error_NameEmpty", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DialogEditCategory_Error_NameExisting() As String
            Get
                Return ResourceManager.GetString("DialogEditCategory_Error_NameExisting", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DialogEditCategory_Error_ReservedName() As String
            Get
                Return ResourceManager.GetString("DialogEditCategory_Error_ReservedName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DialogEditCategory_LabelCategory() As String
            Get
                Return ResourceManager.GetString("DialogEditCategory_LabelCategory", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ElementsCopied() As String
            Get
                Return ResourceManager.GetString("ElementsCopied", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorCannotRetrieveIndex() As String
            Get
                Return ResourceManager.GetString("ErrorCannotRetrieveIndex", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorDetails() As String
            Get
                Return ResourceManager.GetString("ErrorDetails", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorOccurred() As String
            Get
                Return ResourceManager.GetString("ErrorOccurred", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EvaluationStatus() As String
            Get
                Return ResourceManager.GetString("EvaluationStatus", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ExceptionNoActiveView() As String
            Get
                Return ResourceManager.GetString("ExceptionNoActiveView", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ExceptionSerializedDataNotValid() As String
            Get
                Return ResourceManager.GetString("ExceptionSerializedDataNotValid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FormatColumnCalculationTypeNotSupported() As String
            Get
                Return ResourceManager.GetString("FormatColumnCalculationTypeNotSupported", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidRangeFormatType() As String
            Get
                Return ResourceManager.GetString("InvalidRangeFormatType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MsgNoCommonColumns() As String
            Get
                Return ResourceManager.GetString("MsgNoCommonColumns", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MsgNoRowsToCompare() As String
            Get
                Return ResourceManager.GetString("MsgNoRowsToCompare", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MsgNoTablesToCompare() As String
            Get
                Return ResourceManager.GetString("MsgNoTablesToCompare", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MsgStyleBuiltIn() As String
            Get
                Return ResourceManager.GetString("MsgStyleBuiltIn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MsgStyleOverwrite() As String
            Get
                Return ResourceManager.GetString("MsgStyleOverwrite", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoDocument() As String
            Get
                Return ResourceManager.GetString("NoDocument", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoDocumentsSelected() As String
            Get
                Return ResourceManager.GetString("NoDocumentsSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoElementsSelected() As String
            Get
                Return ResourceManager.GetString("NoElementsSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoOtherOpenDocuments() As String
            Get
                Return ResourceManager.GetString("NoOtherOpenDocuments", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NullArgument() As String
            Get
                Return ResourceManager.GetString("NullArgument", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OpenViewFormat() As String
            Get
                Return ResourceManager.GetString("OpenViewFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PanelName() As String
            Get
                Return ResourceManager.GetString("PanelName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PrivacyPolicy() As String
            Get
                Return ResourceManager.GetString("PrivacyPolicy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveChangesQuestion() As String
            Get
                Return ResourceManager.GetString("SaveChangesQuestion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectElementsText() As String
            Get
                Return ResourceManager.GetString("SelectElementsText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShortcutTypePlural() As String
            Get
                Return ResourceManager.GetString("ShortcutTypePlural", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShortcutTypeSingular() As String
            Get
                Return ResourceManager.GetString("ShortcutTypeSingular", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property String1() As String
            Get
                Return ResourceManager.GetString("String1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TabName() As String
            Get
                Return ResourceManager.GetString("TabName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TableApplicationException() As String
            Get
                Return ResourceManager.GetString("TableApplicationException", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TableColumnException() As String
            Get
                Return ResourceManager.GetString("TableColumnException", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TableLegendName() As String
            Get
                Return ResourceManager.GetString("TableLegendName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TitleFormat() As String
            Get
                Return ResourceManager.GetString("TitleFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TrialExpiresInDays() As String
            Get
                Return ResourceManager.GetString("TrialExpiresInDays", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UnableToApplyCalculation() As String
            Get
                Return ResourceManager.GetString("UnableToApplyCalculation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Untitled() As String
            Get
                Return ResourceManager.GetString("Untitled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WellalorImageNameFormat() As String
            Get
                Return ResourceManager.GetString("WellalorImageNameFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property frmNewStyleDialog_ActionDenied() As String
            Get
                Return ResourceManager.GetString("frmNewStyleDialog_ActionDenied", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property frmNewStyleDialog_NoOptionSelected() As String
            Get
                Return ResourceManager.GetString("frmNewStyleDialog_NoOptionSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property tran_Write_Data() As String
            Get
                Return ResourceManager.GetString("tran_Write_Data", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
