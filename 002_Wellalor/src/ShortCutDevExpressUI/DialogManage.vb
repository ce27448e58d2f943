' A DevExpress form that lists either the shortcuts or the categories of one shortcut type held by
' a ShortcutManager, and lets the user edit, delete, import and export them. The constructor
' stores the mode, type name, Type and manager, then binds the list box to names fetched from the
' manager. It resolves each display string from the caller's DialogManageStrings or from the
' resource defaults; in shortcut mode those defaults can first be rewritten with the type's
' singular and plural names. Load pushes the resolved strings onto the controls, and selection
' changes set which buttons are enabled. Every successful edit, delete or import re-binds the list
' from the manager, so the list follows the manager's current state rather than being patched item
' by item.
#Region "Namespaces"
Imports System
Imports System.Windows.Forms
Imports DevExpress.XtraEditors
Imports ShortCutFramework
#End Region

Namespace ShortCutDevExpressUI
  Partial Public Class DialogManage
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Resource defaults, read when the instance is created. In shortcut mode
    ''' UpdateStringsFromLabels may rewrite them before the constructor copies them into the dlg_
    ''' fields. Changing them after construction only affects Default_ShortcutSetFileFilter, which
    ''' is read again on each import or export click.
    ''' </summary>
    Public Default_MessageBoxCaption_DeleteCategory As String = My.Resources.General.DeleteCategoryCaption
    Public Default_MessageBoxCaption_DeleteShortcuts As String = My.Resources.General.DeleteShortcutsCaption
    Public Default_Message_ConfirmDeleteCategory As String = My.Resources.General.ConfirmDeleteCategory
    Public Default_Message_ConfirmDeleteShortcuts As String = My.Resources.General.ConfirmDeleteShortcuts
    Public Default_DialogCaption_Shortcuts As String = My.Resources.General.KeyboardShortcuts
    Public Default_DialogCaption_Categories As String = My.Resources.General.Categories
    Public Default_LabelCategories As String = My.Resources.General.LabelCategories
    Public Default_LabelShortcuts As String = My.Resources.General.LabelShortcuts
    Public Default_ButtonEdit As String = My.Resources.General.ButtonEdit
    Public Default_ButtonDelete As String = My.Resources.General.ButtonDelete
    Public Default_ButtonClose As String = My.Resources.General.ButtonClose
    Public Default_ShortcutSetFileFilter As String = My.Resources.General.ShortcutSetFileFilter

    ''' <summary>
    ''' Strings actually shown by this form. They are resolved once in the constructor and then read
    ''' by AdjustStringsForDialogType and the delete handler.
    ''' </summary>
    Private dlg_MessageBoxCaption_DeleteCategory As String
    Private dlg_MessageBoxCaption_DeleteShortcuts As String
    Private dlg_Message_ConfirmDeleteCategory As String
    Private dlg_Message_ConfirmDeleteShortcuts As String
    Private dlg_DialogCaption_Shortcuts As String
    Private dlg_DialogCaption_Categories As String
    Private dlg_LabelCategories As String
    Private dlg_LabelShortcuts As String
    Private dlg_ButtonEdit As String
    Private dlg_ButtonDelete As String
    Private dlg_ButtonClose As String

    'SCM = shortcut manager = pass by reference from foorm caller
    Private sm_SCManager As ShortcutManager
    ''' <summary>
    ''' Type name key passed to every manager query. It is also the key for the singular and plural
    ''' name lookups.
    ''' </summary>
    Private m_strtype As String

    ''' <summary>
    ''' Passed to Manager.GetShortcut when the edit dialog is opened for the selected shortcut.
    ''' </summary>
    Private m_SCType As Type

    'true = shortcuts, false = categories
    Private m_bShortcuts As Boolean

    ''' <summary>
    ''' Edit-dialog string bundles, forwarded unchanged to DialogEditShortcut and
    ''' DialogEditCategory. They are Nothing when the caller omits them.
    ''' </summary>
    Private m_DialogEditShortcutStrings As DialogEditShortcut.DialogEditShortcutStrings
    Private m_DialogEditCategoryStrings As DialogEditCategory.DialogEditCategoryStrings

    Private Property Manager As ShortcutManager
      Get
        Return sm_SCManager
      End Get
      Set(ByVal value As ShortcutManager)
        sm_SCManager = value
      End Set
    End Property

    Private Property ShortcutTypeName As String
      Get
        Return m_strtype
      End Get
      Set(ByVal value As String)
        m_strtype = value
      End Set
    End Property

    Private Property ShortcutClass As Type
      Get
        Return m_SCType
      End Get
      Set(ByVal value As Type)
        m_SCType = value
      End Set
    End Property

    Private Property Shortcuts As Boolean
      Get
        Return m_bShortcuts
      End Get
      Set(ByVal value As Boolean)
        m_bShortcuts = value
      End Set
    End Property

    Private Property EditShortcutStrings As DialogEditShortcut.DialogEditShortcutStrings
      Get
        Return m_DialogEditShortcutStrings
      End Get
      Set(ByVal value As DialogEditShortcut.DialogEditShortcutStrings)
        m_DialogEditShortcutStrings = value
      End Set
    End Property

    Private Property EditCategoryStrings As DialogEditCategory.DialogEditCategoryStrings
      Get
        Return m_DialogEditCategoryStrings
      End Get
      Set(ByVal value As DialogEditCategory.DialogEditCategoryStrings)
        m_DialogEditCategoryStrings = value
      End Set
    End Property

    ''' <summary>
    ''' The order of steps matters here. Manager and ShortcutTypeName must be set before
    ''' UpdateStringsFromLabels, which reads sm_SCManager and the type name. That rewrite must also
    ''' run before the string resolution below, so the adapted defaults become the fallback values.
    ''' </summary>
    Public Sub New(ByVal bShortcuts As Boolean, ByVal strType As String, _
                   ByVal SCType As Type, _
                   ByRef SCManager As ShortcutManager, _
                   Optional ByVal DialogStrings As DialogManageStrings = Nothing, _
                   Optional ByVal DialogShortcutStrings As DialogEditShortcut.DialogEditShortcutStrings = Nothing, _
                   Optional ByVal DialogCategoryStrings As DialogEditCategory.DialogEditCategoryStrings = Nothing, _
                   Optional ByVal ShowImportExportButton As Boolean = False)


      MyBase.New()

      ' This call is required by the Windows Form Designer.
      InitializeComponent()

      ' Add any initialization after the InitializeComponent() call.

      Shortcuts = bShortcuts
      ShortcutTypeName = strType

      'Set the manager (sm_SCManager=shortcut manager) varible
      Manager = SCManager
      ShortcutClass = SCType

      EditShortcutStrings = DialogShortcutStrings
      EditCategoryStrings = DialogCategoryStrings

      ' Only shortcut mode adapts the defaults. In category mode the raw resource strings are used
      ' as fallbacks.
      If Shortcuts Then
        UpdateStringsFromLabels()
      End If

      'Fill our controls with data
      If Shortcuts Then
        ' Import and export are offered only for shortcut lists, and only when the caller asks for
        ' them. Category mode always hides them.
        Me.btImport.Visible = ShowImportExportButton
        Me.btExport.Visible = ShowImportExportButton

        ListBoxItems.DataSource = Manager.GetAllShortcutNames(ShortcutTypeName, True)
      Else
        Me.btImport.Visible = False
        Me.btExport.Visible = False

        ListBoxItems.DataSource = Manager.GetCategories(ShortcutTypeName, True)
      End If

      ' A caller string wins only when it is neither Nothing nor empty. For example,
      ' DialogStrings.ButtonEdit = "" gives dlg_ButtonEdit = Default_ButtonEdit, while "Change" is
      ' kept as is. The file filter has no override and always comes from the default.
      If Not (DialogStrings Is Nothing) Then
        dlg_MessageBoxCaption_DeleteCategory = If(String.IsNullOrEmpty(DialogStrings.MessageBoxCaption_DeleteCategory), _
                                                  Default_MessageBoxCaption_DeleteCategory, _
                                                  DialogStrings.MessageBoxCaption_DeleteCategory)

        dlg_MessageBoxCaption_DeleteShortcuts = If(String.IsNullOrEmpty(DialogStrings.MessageBoxCaption_DeleteShortcuts), _
                                                   Default_MessageBoxCaption_DeleteShortcuts, _
                                                   DialogStrings.MessageBoxCaption_DeleteShortcuts)

        dlg_Message_ConfirmDeleteCategory = If(String.IsNullOrEmpty(DialogStrings.Message_ConfirmDeleteCategory), _
                                               Default_Message_ConfirmDeleteCategory, _
                                               DialogStrings.Message_ConfirmDeleteCategory)

        dlg_Message_ConfirmDeleteShortcuts = If(String.IsNullOrEmpty(DialogStrings.Message_ConfirmDeleteShortcuts), _
                                                Default_Message_ConfirmDeleteShortcuts, _
                                                DialogStrings.Message_ConfirmDeleteShortcuts)

        dlg_DialogCaption_Shortcuts = If(String.IsNullOrEmpty(DialogStrings.DialogCaption_Shortcuts), _
                                         Default_DialogCaption_Shortcuts, _
                                         DialogStrings.DialogCaption_Shortcuts)

        dlg_DialogCaption_Categories = If(String.IsNullOrEmpty(DialogStrings.DialogCaption_Categories), _
                                          Default_DialogCaption_Categories, _
                                          DialogStrings.DialogCaption_Categories)

        dlg_LabelCategories = If(String.IsNullOrEmpty(DialogStrings.LabelCategories), _
                                 Default_LabelCategories, _
                                 DialogStrings.LabelCategories)

        dlg_LabelShortcuts = If(String.IsNullOrEmpty(DialogStrings.LabelShortcuts), _
                                Default_LabelShortcuts, _
                                DialogStrings.LabelShortcuts)

        dlg_ButtonEdit = If(String.IsNullOrEmpty(DialogStrings.ButtonEdit), _
                            Default_ButtonEdit, _
                            DialogStrings.ButtonEdit)

        dlg_ButtonDelete = If(String.IsNullOrEmpty(DialogStrings.ButtonDelete), _
                              Default_ButtonDelete, _
                              DialogStrings.ButtonDelete)

        dlg_ButtonClose = If(String.IsNullOrEmpty(DialogStrings.ButtonClose), _
                             Default_ButtonClose, _
                             DialogStrings.ButtonClose)
      Else
        dlg_MessageBoxCaption_DeleteCategory = Default_MessageBoxCaption_DeleteCategory
        dlg_MessageBoxCaption_DeleteShortcuts = Default_MessageBoxCaption_DeleteShortcuts
        dlg_Message_ConfirmDeleteCategory = Default_Message_ConfirmDeleteCategory
        dlg_Message_ConfirmDeleteShortcuts = Default_Message_ConfirmDeleteShortcuts
        dlg_DialogCaption_Shortcuts = Default_DialogCaption_Shortcuts
        dlg_DialogCaption_Categories = Default_DialogCaption_Categories
        dlg_LabelCategories = Default_LabelCategories
        dlg_LabelShortcuts = Default_LabelShortcuts
        dlg_ButtonEdit = Default_ButtonEdit
        dlg_ButtonDelete = Default_ButtonDelete
        dlg_ButtonClose = Default_ButtonClose
      End If

    End Sub

    ''' <summary>
    ''' Looks up the type's singular and plural names and runs each default string, plus the file
    ''' filter, through Utilities.UniqueReplace with them. Both lookups happen before any
    ''' replacement. If either name is missing, the method exits with every default left untouched,
    ''' so the strings are never half adapted.
    ''' </summary>
    Private Sub UpdateStringsFromLabels()
      Dim Hint As String = My.Resources.General.HelpHint
      Dim Suffix As String = My.Resources.General.LabelSuffix

      Dim SingularTypeName As String = String.Empty
      Dim PluralTypeName As String = String.Empty

      If Not sm_SCManager.TypeNamesSingular.TryGetValue(ShortcutTypeName, SingularTypeName) Then
        Exit Sub
      End If

      If Not sm_SCManager.TypeNamesPlural.TryGetValue(ShortcutTypeName, PluralTypeName) Then
        Exit Sub
      End If

      Default_MessageBoxCaption_DeleteCategory = Utilities.UniqueReplace(Default_MessageBoxCaption_DeleteCategory, SingularTypeName, PluralTypeName)
      Default_MessageBoxCaption_DeleteShortcuts = Utilities.UniqueReplace(Default_MessageBoxCaption_DeleteShortcuts, SingularTypeName, PluralTypeName)
      Default_Message_ConfirmDeleteCategory = Utilities.UniqueReplace(Default_Message_ConfirmDeleteCategory, SingularTypeName, PluralTypeName)
      Default_Message_ConfirmDeleteShortcuts = Utilities.UniqueReplace(Default_Message_ConfirmDeleteShortcuts, SingularTypeName, PluralTypeName)
      Default_DialogCaption_Shortcuts = Utilities.UniqueReplace(Default_DialogCaption_Shortcuts, SingularTypeName, PluralTypeName)
      Default_DialogCaption_Categories = Utilities.UniqueReplace(Default_DialogCaption_Categories, SingularTypeName, PluralTypeName)
      Default_LabelCategories = Utilities.UniqueReplace(Default_LabelCategories, SingularTypeName, PluralTypeName)
      Default_LabelShortcuts = Utilities.UniqueReplace(Default_LabelShortcuts, SingularTypeName, PluralTypeName)
      Default_ButtonEdit = Utilities.UniqueReplace(Default_ButtonEdit, SingularTypeName, PluralTypeName)
      Default_ButtonDelete = Utilities.UniqueReplace(Default_ButtonDelete, SingularTypeName, PluralTypeName)
      Default_ButtonClose = Utilities.UniqueReplace(Default_ButtonClose, SingularTypeName, PluralTypeName)
      Default_ShortcutSetFileFilter = Utilities.UniqueReplace(Default_ShortcutSetFileFilter, SingularTypeName, PluralTypeName)

    End Sub

    ''' <summary>
    ''' Captions are applied at Load from the dlg_ fields, which the constructor has already filled.
    ''' The form centres on its owner when it has one and on the screen otherwise.
    ''' </summary>
    Private Sub FormLoad(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
      AdjustStringsForDialogType()
      If Me.Owner Is Nothing Then
        Me.CenterToScreen()
      Else
        Me.CenterToParent()
      End If
    End Sub

    Private Sub AdjustStringsForDialogType()

      ' The caption and list label follow the mode. The button captions are shared by both modes.
      If Shortcuts Then
        Me.Text = dlg_DialogCaption_Shortcuts
        Me.LabelItems.Text = dlg_LabelShortcuts
      Else
        Me.Text = dlg_DialogCaption_Categories
        Me.LabelItems.Text = dlg_LabelCategories
      End If

      Me.ButtonEdit.Text = dlg_ButtonEdit
      Me.ButtonDelete.Text = dlg_ButtonDelete

      Me.ButtonClose.Text = dlg_ButtonClose

      ' Import and export captions always come straight from resources. They have no caller
      ' override and are not type-adapted.
      Me.btImport.Text = My.Resources.General.ButtonImport
      Me.btExport.Text = My.Resources.General.ButtonExport

    End Sub

    ''' <summary>
    ''' Focuses the list and applies the same enablement rule as OnSelectedIndexChanged once when
    ''' the form is shown. This way the buttons match whatever selection the data binding produced.
    ''' </summary>
    Private Sub FormShown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
      ListBoxItems.Select()

      Me.ButtonDelete.Enabled = (Not (ListBoxItems.SelectedIndex = -1))
      Me.ButtonEdit.Enabled = (Not (ListBoxItems.SelectedIndex = -1)) _
          And (ListBoxItems.SelectedItems.Count = 1)
    End Sub

    ''' <summary>
    ''' Delete needs at least one selected item; Edit needs exactly one. For example, with two items
    ''' selected, SelectedIndex is 0 or more and Count is 2, so Delete is enabled and Edit is
    ''' disabled. With nothing selected, SelectedIndex is -1 and both are disabled.
    ''' </summary>
    Private Sub OnSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBoxItems.SelectedIndexChanged
      Me.ButtonDelete.Enabled = (Not (ListBoxItems.SelectedIndex = -1))
      Me.ButtonEdit.Enabled = (Not (ListBoxItems.SelectedIndex = -1)) _
          And (ListBoxItems.SelectedItems.Count = 1)
    End Sub

    ''' <summary>
    ''' Relies on the enablement rule above: SelectedItem is read without a null check, so this
    ''' handler assumes exactly one item is selected.
    ''' </summary>
    Private Sub OnButtonEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonEdit.Click

      'SCM = shortcut manger
      Dim SCM As ShortcutManager

      ' The manager goes through the local SCM and is stored back afterwards. If the edit call
      ' replaces the reference it receives, this form keeps the replacement for later queries.
      If Shortcuts Then
        SCM = Manager

        Dim Edited As Boolean = DialogEditShortcut.EditShortcut(SCM, _
                                                                Manager.GetShortcut(ListBoxItems.SelectedItem.ToString(), ShortcutTypeName, ShortcutClass), _
                                                                Me, _
                                                                EditShortcutStrings, _
                                                                EditCategoryStrings)
        Manager = SCM

        ' The shortcut list is re-bound only when the edit dialog reports a change.
        If Edited Then
          ListBoxItems.DataSource = Manager.GetAllShortcutNames(ShortcutTypeName, True)
        End If
      Else
        Dim DialogName As String = ListBoxItems.SelectedItem.ToString

        SCM = Manager

        DialogEditCategory.RenameCategory(DialogName, _
                                          ShortcutTypeName, _
                                          SCM, _
                                          Me, _
                                          EditCategoryStrings)

        Manager = SCM

        ' Category mode re-binds the list after every rename call, whatever its outcome.
        ListBoxItems.DataSource = Manager.GetCategories(ShortcutTypeName, True)
      End If

    End Sub

    ''' <summary>
    ''' Shortcut deletion asks Yes/No. Category deletion asks Yes/No/Cancel, where Yes and No both
    ''' delete but pass a different last argument to DeleteCategory, and Cancel deletes nothing.
    ''' </summary>
    Private Sub OnButtonDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonDelete.Click

      ' Get the user to confirm the deletion
      Dim DeleteResult As DialogResult = DialogResult.Cancel

      If Shortcuts Then

        DeleteResult = MessageBox.Show(dlg_Message_ConfirmDeleteShortcuts, _
                                       dlg_MessageBoxCaption_DeleteShortcuts, _
                                       MessageBoxButtons.YesNo, _
                                       MessageBoxIcon.Question)

        If DeleteResult = DialogResult.Yes Then

          ' Each selected item is converted with CStr, so the list items are expected to be
          ' strings. The data source is re-bound only after the loop, so the selection being
          ' enumerated is not replaced mid-loop.
          For Each oCurrent As Object In ListBoxItems.SelectedItems
            Dim strCurrent As String = CStr(oCurrent)
            Manager.DeleteShortcut(strCurrent, ShortcutTypeName)
          Next

          ListBoxItems.DataSource = Manager.GetAllShortcutNames(ShortcutTypeName, True)
        End If
      Else

        DeleteResult = MessageBox.Show(dlg_Message_ConfirmDeleteCategory, _
                                       dlg_MessageBoxCaption_DeleteCategory, _
                                       MessageBoxButtons.YesNoCancel, _
                                       MessageBoxIcon.Question)

        If DeleteResult = DialogResult.Yes Then

          For Each oCategory As Object In ListBoxItems.SelectedItems
            Dim strCategory As String = CStr(oCategory)
            ' Yes path: the fourth argument to DeleteCategory is True.
            Manager.DeleteCategory(ShortcutTypeName, strCategory, True, True)
          Next

          ListBoxItems.DataSource = Manager.GetCategories(ShortcutTypeName, True)
        ElseIf DeleteResult = DialogResult.No Then

          For Each oCategory As Object In ListBoxItems.SelectedItems
            Dim strCategory As String = CStr(oCategory)
            ' No path: same deletion as the Yes path, except the fourth argument is False.
            Manager.DeleteCategory(ShortcutTypeName, strCategory, True, False)
          Next

          ListBoxItems.DataSource = Manager.GetCategories(ShortcutTypeName, True)
        End If
      End If

    End Sub

    Private Sub OnButtonClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
      Me.Close()
    End Sub

    ''' <summary>
    ''' Opens a file picker using the possibly type-adapted filter. Cancelling the picker does
    ''' nothing. ImportSource fills Imported and Skipped through its arguments.
    ''' </summary>
    Private Sub OnButtonImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btImport.Click
      Dim Imported As Integer
      Dim Skipped As Integer

      Using OpenDialog As New OpenFileDialog()
        OpenDialog.Filter = Default_ShortcutSetFileFilter

        If OpenDialog.ShowDialog(Me) = DialogResult.OK Then
          ' On a NONE result the shortcut list is re-bound to show the imported names; any other
          ' result only shows an error box.
          If Manager.ImportSource(OpenDialog.FileName, Imported, Skipped) = ShortcutSource.SourceError.NONE Then
            ListBoxItems.DataSource = Manager.GetAllShortcutNames(ShortcutTypeName, True)
          Else
            MessageBox.Show(My.Resources.General.ImportError, _
                            My.Resources.General.ErrorCaption, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Hand)
          End If
        End If
      End Using
    End Sub

    ''' <summary>
    ''' Writes the manager's sources to the chosen file. The list is not touched, and a result other
    ''' than NONE shows an error box.
    ''' </summary>
    Private Sub OnButtonExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btExport.Click
      Dim ExportResult As ShortcutSource.SourceError

      Using SaveDialog As New SaveFileDialog()
        SaveDialog.Filter = Default_ShortcutSetFileFilter

        If SaveDialog.ShowDialog(Me) = DialogResult.OK Then
          ExportResult = Manager.ExportSources(SaveDialog.FileName)

          If ExportResult <> ShortcutSource.SourceError.NONE Then
            MessageBox.Show(My.Resources.General.ExportError, _
                            My.Resources.General.ErrorCaption, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Hand)
          End If
        End If
      End Using
    End Sub

    ''' <summary>
    ''' Caller overrides for this form's strings. Any field left Nothing or empty falls back to the
    ''' matching default in the constructor.
    ''' </summary>
    Public Class DialogManageStrings
      Public MessageBoxCaption_DeleteCategory As String
      Public MessageBoxCaption_DeleteShortcuts As String
      Public Message_ConfirmDeleteCategory As String
      Public Message_ConfirmDeleteShortcuts As String
      Public DialogCaption_Shortcuts As String
      Public DialogCaption_Categories As String
      Public LabelCategories As String
      Public LabelShortcuts As String
      Public ButtonEdit As String
      Public ButtonDelete As String
      Public ButtonClose As String
    End Class

  End Class
End Namespace
