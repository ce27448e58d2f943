' A modal dialog that creates a shortcut, edits one, or exports one to a file, working against a
' ShortcutManager. The three shared entry points build the form in mode 0, 1 or 2, show it
' modally, dispose it, and return True only when the form ends with an OK result. The constructor
' first merges the shortcut type's singular and plural names into the default texts. It then
' picks, for each displayed text, the caller's override or that default. Load applies these texts
' and fills the name list and category menu. The OK handler validates the name and either writes
' name, description and category back through the manager or exports the shortcut. Only a
' completed OK path sets the OK result.
Imports ShortCutFramework
Imports DevExpress.XtraBars

Namespace ShortCutDevExpressUI
Public Class DialogEditShortcut
    '定义此文件中窗口内控件用到的字符串
    Public Class DialogEditShortcutStrings
        ''' <summary>
        ''' Caller-supplied overrides for the dialog's texts. Any field left Nothing or empty falls
        ''' back in the constructor to the matching Default_ value, so a caller can override only
        ''' the texts it needs.
        ''' </summary>
        Public DialogCaption_New As String
        Public DialogCaption_Edit As String
        Public DialogCaption_ExportSingleShortcut As String

        Public LabelName As String
        Public LabelCategory As String
        Public LabelDescription As String
        Public ButtonCategory_NoCategory As String

        Public ButtonOK As String
        Public ButtonCancel As String

        'context menu used to select an existing or add new category
        Public ContextMenu_NewCategory As String

        Public Error_NameEmpty As String
        Public Error_NameExisting As String
        Public Error_NameReadOnly As String

        ''' <summary>
        ''' Resolved against Default_Error_ExportSingleShortcutFailed, whose name does not repeat
        ''' the word Error.
        ''' </summary>
        Public Error_ErrorExportSingleShortcutFailed As String
        Public MessageBoxCaption_Overwrite As String
        ''' <summary>
        ''' Used as a String.Format pattern, with the entered shortcut name passed as argument {0}.
        ''' </summary>
        Public MessageBoxText_Overwrite As String
        ''' <summary>
        ''' Used as a String.Format pattern for the save dialog's Filter, with the source extension
        ''' passed as both {0} and {1}.
        ''' </summary>
        Public FileFilterShortcutSources As String
    End Class
    ''' <summary>
    ''' Base texts read by the constructor. ReplaceInstanceNames rewrites most of them in place with
    ''' the shortcut type's names before they are resolved. The export caption, the export failure
    ''' text and the file filter are not rewritten and are used as they stand.
    ''' </summary>
    Public Default_DialogCaption_New As String
    Public Default_DialogCaption_Edit As String
    Public Default_DialogCaption_ExportSingleShortcut As String

    Public Default_LabelName As String
    Public Default_LabelCategory As String
    Public Default_LabelDescription As String
    Public Default_ButtonCategory_NoCategory As String

    Public Default_ButtonOK As String
    Public Default_ButtonCancel As String

    'context menu used to select an existing or add new category
    Public Default_ContextMenu_NewCategory As String

    Public Default_Error_NameEmpty As String
    Public Default_Error_NameExisting As String
    Public Default_Error_NameReadOnly As String

    Public Default_Error_ExportSingleShortcutFailed As String
    Public Default_MessageBoxCaption_Overwrite As String
    Public Default_MessageBoxText_Overwrite As String
    Public Default_FileFilterShortcutSources As String

    ''' <summary>
    ''' Texts actually shown for this instance: the caller's override when non-empty, otherwise the
    ''' default after name merging. They are set once in the constructor and read by LocalizeDialog,
    ''' the category menu and the OK handler.
    ''' </summary>
    Private Default_DialogCaption_New_With_Instance As String
    Private Default_DialogCaption_Edit_With_Instance As String
    Private Default_DialogCaption_ExportSingleShortcut_With_Instance As String

    Private Default_LabelName_With_Instance As String
    Private Default_LabelCategory_With_Instance As String
    Private Default_LabelDescription_With_Instance As String
    Private Default_ButtonCategory_NoCategory_With_Instance As String

    Private Default_ButtonOK_With_Instance As String
    Private Default_ButtonCancel_With_Instance As String

    Private Default_ContextMenu_NewCategory_With_Instance As String

    Private Default_Error_NameEmpty_With_Instance As String
    Private Default_Error_NameExisting_With_Instance As String
    Private Default_Error_NameReadOnly_With_Instance As String

    Private Default_Error_ExportSingleShortcutFailed_With_Instance As String
    Private Default_MessageBoxCaption_Overwrite_With_Instance As String
    Private Default_MessageBoxText_Overwrite_With_Instance As String
    Private Default_FileFilterShortcutSources_With_Instance As String


    ''' <summary>
    ''' The manager supplies existing names, categories, read-only checks and storage. The OK
    ''' handler assigns to this caller-owned object in place in every mode, including export.
    ''' </summary>
    Private m_SCManager As ShortcutManager
    Private m_SC As ShortcutBase
    Private m_DialogMode As Integer '0 = new, 1 = edit, 2 = export single shortcut

    ''' <summary>
    ''' Passed on unchanged to DialogEditCategory.NewCategory when the user adds a category.
    ''' </summary>
    Private m_DialogCategoryStrings As DialogEditCategory.DialogEditCategoryStrings

    ''' <summary>
    ''' These prefill the name and description in every mode except edit, where SC's own values are
    ''' shown instead.
    ''' </summary>
    Private m_strInitialName As String
    Private m_strInitialDesc As String
    Private m_bOverWrite As Boolean

    ''' <summary>
    ''' The order matters: the manager and shortcut must be stored before ReplaceInstanceNames runs,
    ''' because it reads SC.Type and m_SCManager.
    ''' </summary>
    Private Sub New(ByVal scManager As ShortcutManager, ByVal shortcut As ShortcutBase, ByVal mode As Integer,
                    ByVal strInitialName As String, ByVal strInitialDesc As String,
                    ByVal dialogStrings As DialogEditShortcutStrings,
                    ByVal categoryStrings As DialogEditCategory.DialogEditCategoryStrings,
                    ByVal bOverWrite As Boolean)
        InitializeComponent()
        m_SCManager = scManager
        m_SC = shortcut
        m_DialogMode = mode
        m_strInitialName = strInitialName
        m_strInitialDesc = strInitialDesc
        m_DialogCategoryStrings = categoryStrings
        m_bOverWrite = bOverWrite

        ' Must run before the resolution below, because it rewrites the Default_ fields that each
        ' text falls back to.
        ReplaceInstanceNames()
        ' A Nothing dialogStrings becomes a fresh instance whose fields are all Nothing, so every
        ' text below then takes its default.
        Dim s As DialogEditShortcutStrings = If(dialogStrings, New DialogEditShortcutStrings())
        ' IsNullOrEmpty decides the fallback, so "" or Nothing gives the merged default, while any
        ' other value, even a single space, is shown as given.
        Default_DialogCaption_New_With_Instance = If(String.IsNullOrEmpty(s.DialogCaption_New), Default_DialogCaption_New, s.DialogCaption_New)
        Default_DialogCaption_Edit_With_Instance = If(String.IsNullOrEmpty(s.DialogCaption_Edit), Default_DialogCaption_Edit, s.DialogCaption_Edit)
        Default_DialogCaption_ExportSingleShortcut_With_Instance = If(String.IsNullOrEmpty(s.DialogCaption_ExportSingleShortcut), Default_DialogCaption_ExportSingleShortcut, s.DialogCaption_ExportSingleShortcut)
        Default_LabelName_With_Instance = If(String.IsNullOrEmpty(s.LabelName), Default_LabelName, s.LabelName)
        Default_LabelCategory_With_Instance = If(String.IsNullOrEmpty(s.LabelCategory), Default_LabelCategory, s.LabelCategory)
        Default_LabelDescription_With_Instance = If(String.IsNullOrEmpty(s.LabelDescription), Default_LabelDescription, s.LabelDescription)
        Default_ButtonCategory_NoCategory_With_Instance = If(String.IsNullOrEmpty(s.ButtonCategory_NoCategory), Default_ButtonCategory_NoCategory, s.ButtonCategory_NoCategory)
        Default_ButtonOK_With_Instance = If(String.IsNullOrEmpty(s.ButtonOK), Default_ButtonOK, s.ButtonOK)
        Default_ButtonCancel_With_Instance = If(String.IsNullOrEmpty(s.ButtonCancel), Default_ButtonCancel, s.ButtonCancel)
        Default_ContextMenu_NewCategory_With_Instance = If(String.IsNullOrEmpty(s.ContextMenu_NewCategory), Default_ContextMenu_NewCategory, s.ContextMenu_NewCategory)
        Default_Error_NameEmpty_With_Instance = If(String.IsNullOrEmpty(s.Error_NameEmpty), Default_Error_NameEmpty, s.Error_NameEmpty)
        Default_Error_NameExisting_With_Instance = If(String.IsNullOrEmpty(s.Error_NameExisting), Default_Error_NameExisting, s.Error_NameExisting)
        Default_Error_NameReadOnly_With_Instance = If(String.IsNullOrEmpty(s.Error_NameReadOnly), Default_Error_NameReadOnly, s.Error_NameReadOnly)
        Default_Error_ExportSingleShortcutFailed_With_Instance = If(String.IsNullOrEmpty(s.Error_ErrorExportSingleShortcutFailed), Default_Error_ExportSingleShortcutFailed, s.Error_ErrorExportSingleShortcutFailed)
        Default_MessageBoxCaption_Overwrite_With_Instance = If(String.IsNullOrEmpty(s.MessageBoxCaption_Overwrite), Default_MessageBoxCaption_Overwrite, s.MessageBoxCaption_Overwrite)
        Default_MessageBoxText_Overwrite_With_Instance = If(String.IsNullOrEmpty(s.MessageBoxText_Overwrite), Default_MessageBoxText_Overwrite, s.MessageBoxText_Overwrite)
        Default_FileFilterShortcutSources_With_Instance = If(String.IsNullOrEmpty(s.FileFilterShortcutSources), Default_FileFilterShortcutSources, s.FileFilterShortcutSources)
    End Sub

    ''' <summary>
    ''' Private wrappers over the m_ fields. The rest of the class reads through these, while
    ''' ReplaceInstanceNames uses m_SCManager directly.
    ''' </summary>
    Private Property SCManager As ShortcutManager
        Get
            Return m_SCManager
        End Get
        Set(ByVal value As ShortcutManager)
            m_SCManager = value
        End Set
    End Property

    Private Property SC As ShortcutBase
        Get
            Return m_SC
        End Get
        Set(ByVal value As ShortcutBase)
            m_SC = value
        End Set
    End Property

    Private Property DialogMode As Integer
        Get
            Return m_DialogMode
        End Get
        Set(ByVal value As Integer)
            m_DialogMode = value
        End Set
    End Property

    Private Property OverWrite As Boolean
        Get
            Return m_bOverWrite
        End Get
        Set(ByVal value As Boolean)
            m_bOverWrite = value
        End Set
    End Property

    Private Property DialogCategoryStrings As DialogEditCategory.DialogEditCategoryStrings
        Get
            Return m_DialogCategoryStrings
        End Get
        Set(ByVal value As DialogEditCategory.DialogEditCategoryStrings)
            m_DialogCategoryStrings = value
        End Set
    End Property

    ''' <summary>
    ''' Creates a new shortcut
    ''' </summary>
    ''' <param name="SCManager">The ShortcutManager to use. When canceled,
    ''' it will contain the same as before being passed to this function
    ''' </param>
    ''' <param name="SC">The Shortcut to be filled in by the dialog.</param>
    ''' <param name="owner">The window owning the dialog.</param>
    ''' <returns>True when OK in DialogEditShortcut has been clicked, otherwise False.
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function NewShortcut(ByRef SCManager As ShortcutManager, _
                                ByVal SC As ShortcutBase, _
                                Optional ByVal strInitialName As String = "", _
                                Optional ByVal strInitialDesc As String = "", _
                                Optional ByVal owner As System.Windows.Forms.IWin32Window = Nothing, _
                                Optional ByVal bOverWrite As Boolean = False, _
                                Optional ByVal DialogStrings As DialogEditShortcutStrings = Nothing, _
                                Optional ByVal DialogCategoryStrings As DialogEditCategory.DialogEditCategoryStrings = Nothing) As Boolean

        ' Mode 0 is creation. Using disposes the form on every return path, including the early
        ' False returns.
        Using DialogNew As New DialogEditShortcut(SCManager, SC, 0, strInitialName, strInitialDesc, DialogStrings, DialogCategoryStrings, bOverWrite)

            If owner Is Nothing Then
                ' ShowDialog blocks until the form closes. Only OK_Button_Click sets OK, so Cancel
                ' or the title-bar close button both lead to False.
                If DialogNew.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                    Return False
                End If
            Else
                If DialogNew.ShowDialog(owner) <> Windows.Forms.DialogResult.OK Then
                    Return False
                End If
            End If

            Return True
        End Using
    End Function

    ''' <summary>
    ''' Edits the given shortcut.
    ''' </summary>
    ''' <param name="SCManager">The ShortcutManager to use. When canceled,
    ''' it will contain the same as before being passed to this function
    ''' </param>
    ''' <param name="SC">The Shortcut to be edited.</param>
    ''' <param name="owner">The window owning the dialog.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function EditShortcut(ByRef SCManager As ShortcutManager, _
                                        ByVal SC As ShortcutBase, _
                                        Optional ByVal owner As System.Windows.Forms.IWin32Window = Nothing, _
                                        Optional ByVal DialogStrings As DialogEditShortcutStrings = Nothing, _
                                        Optional ByVal DialogCategoryStrings As DialogEditCategory.DialogEditCategoryStrings = Nothing) As Boolean

        ' Mode 1 passes empty initial texts because Load fills the fields from SC itself in this
        ' mode.
        Using DialogEdit As New DialogEditShortcut(SCManager, SC, 1, "", "", DialogStrings, DialogCategoryStrings, False)

            If owner Is Nothing Then
                If DialogEdit.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                    Return False
                End If
            Else
                If DialogEdit.ShowDialog(owner) <> Windows.Forms.DialogResult.OK Then
                    Return False
                End If
            End If

            Return True
        End Using

    End Function
    ''' <summary>
    ''' Exports a single shortcut.
    ''' </summary>
    ''' <param name="SCManager">The ShortcutManager to use. When canceled,
    ''' it will contain the same as before being passed to this function
    ''' </param>
    ''' <param name="SC">The Shortcut to be exported.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ExportSingleShortcut(ByRef SCManager As ShortcutManager, _
                                        ByVal SC As ShortcutBase, _
                                        Optional ByVal owner As System.Windows.Forms.IWin32Window = Nothing, _
                                        Optional ByVal DialogStrings As DialogEditShortcutStrings = Nothing, _
                                        Optional ByVal DialogCategoryStrings As DialogEditCategory.DialogEditCategoryStrings = Nothing) As Boolean

        ' Mode 2 is export. The Try/Finally below disposes the form on every path, just as Using
        ' does in the other two entry points.
        Dim DialogExport As New DialogEditShortcut(SCManager, SC, 2, "", "", DialogStrings, DialogCategoryStrings, False)
        Try
            If owner Is Nothing Then
                If DialogExport.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                    Return False
                End If
            Else
                If DialogExport.ShowDialog(owner) <> Windows.Forms.DialogResult.OK Then
                    Return False
                End If
            End If

            ' True is also returned when the user dismissed the save-file dialog, because the OK
            ' handler sets OK after the save block either way.
            Return True

        Finally
            If DialogExport IsNot Nothing Then
                DialogExport.Dispose()
            End If
        End Try

    End Function


    ''' <summary>
    ''' Looks up SC.Type in the manager's singular and plural name maps. Only when both lookups
    ''' succeed is each listed default passed with both names to Utilities.UniqueReplace and the
    ''' result stored back. Otherwise every default stays unchanged.
    ''' </summary>
    Private Sub ReplaceInstanceNames()

        Dim strInstanceName As String
        Dim strInstanceNamePlural As String

        strInstanceName = String.Empty
        strInstanceNamePlural = String.Empty

        'Get the name of our instance.
        If m_SCManager.TypeNamesSingular.TryGetValue(SC.Type, strInstanceName) = True Then
            'Get the name of our instance in plural form.
            If m_SCManager.TypeNamesPlural.TryGetValue(SC.Type, strInstanceNamePlural) = True Then
                'Combine the default strings with the instance name.
                Default_DialogCaption_New = Utilities.UniqueReplace(Default_DialogCaption_New, strInstanceName, strInstanceNamePlural)
                Default_DialogCaption_Edit = Utilities.UniqueReplace(Default_DialogCaption_Edit, strInstanceName, strInstanceNamePlural)
                Default_LabelName = Utilities.UniqueReplace(Default_LabelName, strInstanceName, strInstanceNamePlural)
                Default_LabelCategory = Utilities.UniqueReplace(Default_LabelCategory, strInstanceName, strInstanceNamePlural)
                Default_LabelDescription = Utilities.UniqueReplace(Default_LabelDescription, strInstanceName, strInstanceNamePlural)
                Default_ButtonCategory_NoCategory = Utilities.UniqueReplace(Default_ButtonCategory_NoCategory, strInstanceName, strInstanceNamePlural)
                Default_ButtonOK = Utilities.UniqueReplace(Default_ButtonOK, strInstanceName, strInstanceNamePlural)
                Default_ButtonCancel = Utilities.UniqueReplace(Default_ButtonCancel, strInstanceName, strInstanceNamePlural)
                Default_ContextMenu_NewCategory = Utilities.UniqueReplace(Default_ContextMenu_NewCategory, strInstanceName, strInstanceNamePlural)
                Default_Error_NameEmpty = Utilities.UniqueReplace(Default_Error_NameEmpty, strInstanceName, strInstanceNamePlural)
                Default_Error_NameExisting = Utilities.UniqueReplace(Default_Error_NameExisting, strInstanceName, strInstanceNamePlural)
                Default_Error_NameReadOnly = Utilities.UniqueReplace(Default_Error_NameReadOnly, strInstanceName, strInstanceNamePlural)
                Default_MessageBoxCaption_Overwrite = Utilities.UniqueReplace(Default_MessageBoxCaption_Overwrite, strInstanceName, strInstanceNamePlural)
                Default_MessageBoxText_Overwrite = Utilities.UniqueReplace(Default_MessageBoxText_Overwrite, strInstanceName, strInstanceNamePlural)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Initializes the Dialog
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DialogEditShortcut_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'GUI initialization
        LocalizeDialog()

        ' The error icon for the name field sits to the left of the combo box. The OK handler sets
        ' errors on it and TextChanged clears them.
        EPEditShortcut.SetIconAlignment(ComboBoxName, ErrorIconAlignment.MiddleLeft)

        ' Owner is set when ShowDialog(owner) was used, so the dialog centers on that window;
        ' otherwise it centers on the screen.
        If Me.Owner Is Nothing Then
            Me.CenterToScreen()
        Else
            Me.CenterToParent()
        End If

        ' Built on each load so the menu lists the manager's categories for this shortcut type,
        ' sized to the category button's width.
        UpdateCategoryMenu()

        ' Only names of shortcuts of the same type are offered, both for completion and for the
        ' existing-shortcut check in TextChanged.
        Dim shortcutNames As List(Of String) = SCManager.GetAllShortcutNames(SC.Type, False)

        ComboBoxName.Properties.AutoComplete = True
        ComboBoxName.Properties.Sorted = True
        ' The Standard edit style lets the user type a new name instead of only picking one from
        ' the list.
        ComboBoxName.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard

        'Populate ComboBoxName with existing shortcuts
        ComboBoxName.Properties.Items.AddRange(shortcutNames)

        'Fill in necessary values
        Select Case DialogMode
            ' The name list must be loaded before this point. Setting Text raises TextChanged,
            ' which copies the category of any existing shortcut with that name into the button.
            ' The check below then replaces it with SC's own category when SC has one.
            Case 1
                ComboBoxName.Text = SC.Name

                Me.TextBoxDescription.Text = SC.Description

                If String.IsNullOrEmpty(SC.Category) = False Then
                    DropDownButtonCategory.Text = SC.Category
                End If
            ' Example: in new mode with an initial name "Notes" that already exists, TextChanged
            ' prefills the category button with the stored "Notes" shortcut's category.
            Case Else
                ComboBoxName.Text = m_strInitialName

                Me.TextBoxDescription.Text = m_strInitialDesc
        End Select

        'set focus to ComboBoxName
        ComboBoxName.Select()

    End Sub

    ''' <summary>
    ''' A DialogMode outside 0 to 2 leaves the caption from the designer. Load overrides the
    ''' category button's no-category text afterwards in edit mode.
    ''' </summary>
    Private Sub LocalizeDialog()

        Select Case DialogMode
            Case 0
                Me.Text = Default_DialogCaption_New_With_Instance
            Case 1
                Me.Text = Default_DialogCaption_Edit_With_Instance
            Case 2
                Me.Text = Default_DialogCaption_ExportSingleShortcut_With_Instance
        End Select

        Me.LabelName.Text = Default_LabelName_With_Instance
        Me.LabelCategory.Text = Default_LabelCategory_With_Instance
        Me.LabelDescription.Text = Default_LabelDescription_With_Instance

        Me.OK_Button.Text = Default_ButtonOK_With_Instance
        Me.Cancel_Button.Text = Default_ButtonCancel_With_Instance

        Me.DropDownButtonCategory.Text = Default_ButtonCategory_NoCategory_With_Instance

        Me.barButtonItemNewCategory.Caption = Default_ContextMenu_NewCategory_With_Instance

    End Sub

    ''' <summary>
    ''' Any edit clears the name error. The lookup uses name, type and runtime class, so only a
    ''' shortcut of the same class changes the category. When nothing matches, the button keeps its
    ''' current text.
    ''' </summary>
    Private Sub ComboBoxName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxName.TextChanged

        Dim strName As String
        Dim existingShortcut As ShortcutBase

        ' The sender here is ComboBoxName, the only control whose TextChanged is handled.
        EPEditShortcut.SetError(CType(sender, System.Windows.Forms.Control), "")

        strName = ComboBoxName.Text

        'When an existing shortcut has been chosen, take over its category
        If ComboBoxName.Properties.Items.Contains(strName) = True Then

            existingShortcut = SCManager.GetShortcut(strName, SC.Type, SC.GetType())

            If existingShortcut IsNot Nothing Then
                Me.DropDownButtonCategory.Text = If(String.IsNullOrEmpty(existingShortcut.Category), _
                                                    Default_ButtonCategory_NoCategory_With_Instance, _
                                                    existingShortcut.Category)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the category dialog owned by this form, for SC's type and with the caller's category
    ''' strings.
    ''' </summary>
    Private Sub barButtonItemNewCategory_ItemClick(ByVal sender As System.Object, _
                                                   ByVal e As ItemClickEventArgs) Handles barButtonItemNewCategory.ItemClick
        Dim strCategory As String

        'shows the dialog allowing adding a category
        strCategory = DialogEditCategory.NewCategory(SC.Type, SCManager, Me, DialogCategoryStrings)
        ' A Nothing or empty result means no category came back, so the button and menu are left
        ' as they are.
        If String.IsNullOrEmpty(strCategory) Then
            Return
        End If

        ' The new category becomes the shortcut's category right away, before the menu is rebuilt.
        Me.DropDownButtonCategory.Text = strCategory

        ' Rebuilt so the menu shows the categories the manager now reports.
        UpdateCategoryMenu()
    End Sub

    ''' <summary>
    ''' Sets the category of this shortcut to the one selected in the context menu.
    ''' </summary>
    Private Sub menuCategory_ItemClick(ByVal sender As System.Object, ByVal e As ItemClickEventArgs)
        ' Wired with AddHandler in UpdateCategoryMenu, not Handles. The caption is either a
        ' category name or the no-category label, which the OK handler turns into an empty
        ' category.
        Me.DropDownButtonCategory.Text = e.Item.Caption
    End Sub

    ''' <summary>
    ''' Rebuilds the menu used to add a new category or to select an existing category.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateCategoryMenu()

        Dim menuItem As BarButtonItem
        Dim strCategory As String

        ' Keeps the popup at least as wide as the button it drops down from.
        PopupMenuCategory.MinWidth = DropDownButtonCategory.Width

        'Empty context menu and add the options 'new category' and 'no category'
        PopupMenuCategory.ItemLinks.Clear()
        ' The designer's new-category command always comes first, ahead of the entries rebuilt
        ' below.
        PopupMenuCategory.ItemLinks.Add(barButtonItemNewCategory)

        ' The no-category entry uses the same text that the OK handler compares against to store
        ' an empty category.
        menuItem = New BarButtonItem(BarManagerCategories, Default_ButtonCategory_NoCategory_With_Instance)
        AddHandler menuItem.ItemClick, AddressOf menuCategory_ItemClick
        ' BeginGroup puts a separator between the new-category command and the selectable entries.
        PopupMenuCategory.ItemLinks.Add(menuItem).BeginGroup = True

        'Add all categories of our shortcuts
        For Each strCategory In SCManager.GetCategories(SC.Type, False)
            ' A fresh item is created for each category on every rebuild, and each one copies its
            ' caption into the category button when clicked.
            menuItem = New BarButtonItem(BarManagerCategories, strCategory)
            AddHandler menuItem.ItemClick, AddressOf menuCategory_ItemClick
            PopupMenuCategory.ItemLinks.Add(menuItem)
        Next

    End Sub

    ''' <summary>
    ''' Every failed check returns early, which leaves the dialog open with no result. Only reaching
    ''' the end sets OK and closes the form.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        Dim strName As String
        Dim strContent As String
        Dim strOldName As String

        strName = ComboBoxName.Text

        ' Only Nothing or "" is rejected here, so a name made only of spaces passes this check.
        If String.IsNullOrEmpty(strName) Then
            EPEditShortcut.SetError(ComboBoxName, Default_Error_NameEmpty_With_Instance)
            Return
        End If

        Select Case DialogMode
            Case 0
                ' In new mode, a name that already exists is blocked if read-only; otherwise the
                ' user must confirm overwriting it.
                If SCManager.ShortcutNameExists(strName, SC.Type) Then

                    If SCManager.IsShortcutReadOnly(strName, SC.Type) Then
                        EPEditShortcut.SetError(ComboBoxName, Default_Error_NameReadOnly_With_Instance)
                        Return
                    End If

                    ' Any answer other than Yes returns, keeping the dialog open so the name can
                    ' be changed.
                    If MessageBox.Show(String.Format(Default_MessageBoxText_Overwrite_With_Instance, strName), _
                                       Default_MessageBoxCaption_Overwrite_With_Instance, _
                                       MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> System.Windows.Forms.DialogResult.Yes Then
                        Return
                    End If

                    ' An overwrite keeps SC's LastDate and Count as the caller set them and stores
                    ' SC under the same name. Only the add path below resets them.
                    SC.Name = strName
                    SC.Description = TextBoxDescription.Text
                    ' The no-category label acts as the marker for no category, so the button's
                    ' display text decides whether an empty string is stored.
                    SC.Category = If(DropDownButtonCategory.Text <> Default_ButtonCategory_NoCategory_With_Instance, _
                                     DropDownButtonCategory.Text, _
                                     String.Empty)
                    SCManager.UpdateShortcut(SC.Name, SC)
                Else
                    SC.Name = strName
                    SC.Description = TextBoxDescription.Text
                    SC.Category = If(DropDownButtonCategory.Text <> Default_ButtonCategory_NoCategory_With_Instance, _
                                     DropDownButtonCategory.Text, _
                                     String.Empty)
                    ' A newly added shortcut starts with no usage: LastDate is DateTime.MinValue
                    ' and Count is 0.
                    SC.LastDate = DateTime.MinValue
                    SC.Count = 0
                    SCManager.AddShortcut(SC)
                End If

            Case 1
                ' The conflict check runs only when the name was changed. Keeping the original
                ' name, or choosing a free one, goes to the else branch.
                If strName <> SC.Name AndAlso SCManager.ShortcutNameExists(strName, SC.Type) Then

                    If SCManager.IsShortcutReadOnly(strName, SC.Type) Then
                        EPEditShortcut.SetError(ComboBoxName, Default_Error_NameReadOnly_With_Instance)
                        Return
                    End If

                    If MessageBox.Show(String.Format(Default_MessageBoxText_Overwrite_With_Instance, strName), _
                                       Default_MessageBoxCaption_Overwrite_With_Instance, _
                                       MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> System.Windows.Forms.DialogResult.Yes Then
                        Return
                    End If

                    SC.Name = strName
                    SC.Description = TextBoxDescription.Text
                    SC.Category = If(DropDownButtonCategory.Text <> Default_ButtonCategory_NoCategory_With_Instance, _
                                     DropDownButtonCategory.Text, _
                                     String.Empty)
                    ' SC.Name already holds the target name here, so the update is keyed by the
                    ' name being overwritten.
                    SCManager.UpdateShortcut(SC.Name, SC)
                Else
                    ' Example: renaming "Docs" to the free name "Files" copies "Docs" first, sets
                    ' SC.Name to "Files", then calls UpdateShortcut("Docs", SC) so the manager
                    ' finds the entry under its old key.
                    strOldName = String.Copy(SC.Name)

                    SC.Name = strName
                    SC.Description = TextBoxDescription.Text
                    SC.Category = If(DropDownButtonCategory.Text <> Default_ButtonCategory_NoCategory_With_Instance, _
                                     DropDownButtonCategory.Text, _
                                     String.Empty)
                    'replace the shortcut stored under its old name
                    SCManager.UpdateShortcut(strOldName, SC)
                End If

            Case 2
                ' Must run before the filter below reads ShortcutSource.SourceExtension.
                ShortcutSource.SetSourceExtension(SC.GetType())

                SC.Name = strName
                SC.Description = TextBoxDescription.Text
                SC.Category = If(DropDownButtonCategory.Text <> Default_ButtonCategory_NoCategory_With_Instance, _
                                 DropDownButtonCategory.Text, _
                                 String.Empty)
                ' The export carries reset usage data, and these assignments land on the caller's
                ' SC object itself.
                SC.LastDate = DateTime.MinValue
                SC.Count = 0

                ' A Nothing or empty result counts as failure: a message is shown and the dialog
                ' stays open.
                strContent = SCManager.ExportSingleShortcut(SC)

                If String.IsNullOrEmpty(strContent) Then
                    MessageBox.Show(Me, Default_Error_ExportSingleShortcutFailed_With_Instance, _
                                    Default_DialogCaption_ExportSingleShortcut_With_Instance, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Return
                End If

                Using SaveDialog As New SaveFileDialog()
                    SaveDialog.Filter = String.Format(Default_FileFilterShortcutSources_With_Instance, ShortcutSource.SourceExtension, ShortcutSource.SourceExtension)
                    SaveDialog.Title = Default_DialogCaption_ExportSingleShortcut_With_Instance

                    ' If the user cancels the save dialog, nothing is written, but execution still
                    ' continues to the OK result below.
                    If SaveDialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                        Dim oWriter As System.IO.StreamWriter = Nothing
                        Try
                            ' An append value of False replaces any existing file content, and the
                            ' text is written as UTF-8.
                            oWriter = My.Computer.FileSystem.OpenTextFileWriter(SaveDialog.FileName, False, System.Text.Encoding.UTF8)
                            oWriter.Write(strContent)
                            oWriter.Close()
                        Catch ex As Exception
                            ' Any failure while opening or writing shows the exception's message
                            ' and closes the writer if it was opened. The Return keeps the dialog
                            ' open without an OK result.
                            MessageBox.Show(Me, ex.Message, Default_DialogCaption_ExportSingleShortcut_With_Instance, _
                                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            If oWriter IsNot Nothing Then
                                oWriter.Close()
                            End If
                            Return
                        End Try
                    End If
                End Using
        End Select

        ' Reached only when the mode branch finishes without returning, so the shared entry points
        ' then return True.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes the dialog when the cancel button has been clicked
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Leads every entry point to return False. The manager is untouched because all writes
        ' happen only in the OK handler.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
End Namespace
