' Shows a modal dialog where the user types a category name, either to create a new category or to
' rename an existing one, and checks the name before the dialog may close. The shared NewCategory
' and RenameCategory entry points get the existing names of the given type from the
' ShortcutManager, build the form through the private constructor and show it. On OK they either
' return the typed name or hand it to the manager's RenameCategory. The constructor resolves every
' caption and error text, from the optional strings object or from resource defaults. Load applies
' the captions, FormClosing validates only when DialogResult is OK, and each text edit clears the
' last error.
Namespace ShortCutDevExpressUI
Public Class DialogEditCategory

#Region "Class to be used for large words on the form "
    ''' <summary>
    ''' Helper class to be used in Application for translation purposes.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class DialogEditCategoryStrings
        ''' <summary>
        ''' Any field left Nothing or empty is replaced by the matching Default_ value in the
        ''' constructor, so a caller can fill in only the texts it wants to override.
        ''' </summary>
        Public DialogCaption_New As String
        Public DialogCaption_Rename As String
        Public LabelCategory As String
        Public ButtonOK As String
        Public ButtonCancel As String
        Public CategoryCommon As String
        Public Error_NameEmpty As String
        Public Error_NameExisting As String
        Public Error_IllegalChars As String
        ''' <summary>
        ''' Passed to String.Format with CategoryCommon as its only argument, so a {0} placeholder
        ''' in this text shows the reserved name.
        ''' </summary>
        Public Error_ReservedName As String
    End Class
#End Region

    ''' <summary>
    ''' Shared defaults read from the project resources once, when the type is first used; the
    ''' constructor falls back to them field by field.
    ''' </summary>
    Public Shared ReadOnly Default_CategoryCommon As String = My.Resources.DialogEditCategory_CategoryCommon
    Public Shared ReadOnly Default_DialogCaption_New As String = My.Resources.DialogEditCategory_DialogCaption_New
    Public Shared ReadOnly Default_DialogCaption_Rename As String = My.Resources.DialogEditCategory_DialogCaption_Rename
    Public Shared ReadOnly Default_LabelCategory As String = My.Resources.DialogEditCategory_LabelCategory
    Public Shared ReadOnly Default_ButtonOK As String = My.Resources.DialogEditCategory_ButtonOK
    Public Shared ReadOnly Default_ButtonCancel As String = My.Resources.DialogEditCategory_ButtonCancel
    Public Shared ReadOnly Default_Error_NameEmpty As String = My.Resources.DialogEditCategory_Error_NameEmpty
    Public Shared ReadOnly Default_Error_NameExisting As String = My.Resources.DialogEditCategory_Error_NameExisting
    Public Shared ReadOnly Default_Error_IllegalChars As String = My.Resources.DialogEditCategory_Error_IllegalChars
    Public Shared ReadOnly Default_Error_ReservedName As String = My.Resources.DialogEditCategory_Error_ReservedName

    ''' <summary>
    ''' Resolved copies set once in the constructor; CategoryCommon is also the reserved name that
    ''' FormClosing refuses.
    ''' </summary>
    Private CategoryCommon As String
    Private Title_New As String
    Private Title_Rename As String
    Private LabelCategory As String
    Private ButtonOK As String
    Private ButtonCancel As String
    Private Error_NameEmpty As String
    Private Error_NameExisting As String
    Private Error_IllegalChars As String
    Private Error_ReservedName As String
    ''' <summary>
    ''' Used for checking if current name is available.
    ''' </summary>
    ''' <remarks>New name of category or schedule that should not be already existing</remarks>
    Private Property UsedCategories As List(Of String)
    ''' <summary>
    ''' Partition, Category, Frame, Group or Schedule
    ''' </summary>
    ''' <remarks></remarks>
    Private Property Type As String
    ''' <summary>
    ''' Used to check if name didn't change. In this case shows OK (No renaming necessary)
    ''' If empty new creation is done.
    ''' </summary>
    ''' <remarks></remarks>
    Private Property Category As String
    ''' <summary>
    ''' Is true only for renaming.
    ''' </summary>
    ''' <remarks></remarks>
    Private Property IsRenaming As Boolean
    ''' <summary>
    ''' Defines illegal characters
    ''' </summary>
    ''' <remarks></remarks>
    Dim charsToCheck As Char() = {"<"c, ">"c}

    ''' <summary>
    ''' Used to view Category Panel to create new user defined category.
    ''' </summary>
    ''' <remarks>Returns the new name or an empty string if the dialog was canceled.</remarks>
    Public Overloads Shared Function NewCategory(ByVal strType As String, ByRef SCManager As ShortCutFramework.ShortcutManager, Optional ByVal owner As IWin32Window = Nothing, Optional ByVal DialogStrings As DialogEditCategoryStrings = Nothing) As String
        ' Passing "" as the current category leaves the text box empty and IsRenaming False. Empty
        ' names fail validation, so String.Empty is returned only when the dialog ends without OK.
        Using myDialog As New DialogEditCategory(False, strType, SCManager.GetCategories(strType, False), "", DialogStrings)
            ' Show testDialog as a modal dialog and determine if DialogResult = OK.
            Dim result As DialogResult
            ' Without an owner the form has no Owner, so the Load handler centers it on the screen
            ' instead of on a parent.
            If owner Is Nothing Then
                result = myDialog.ShowDialog()
            Else
                result = myDialog.ShowDialog(owner)
            End If

            If result = Windows.Forms.DialogResult.OK Then
                ' Read inside the Using block, before the form is disposed at End Using.
                Return myDialog.TextBoxCategoryName.Text
            Else
                Return String.Empty
            End If
        End Using
    End Function
    ''' <summary>
    ''' Dialog view to rename a category.
    ''' </summary>
    ''' <remarks>If renaming was done, changes are processed automatically here.</remarks>
    Public Overloads Shared Sub RenameCategory(ByRef strCategory As String, ByVal strType As String, ByRef SCManager As ShortCutFramework.ShortcutManager, Optional ByVal owner As IWin32Window = Nothing, Optional ByVal DialogStrings As DialogEditCategoryStrings = Nothing)
        ' strCategory fills the text box and is kept as the old name, so FormClosing can accept it
        ' unchanged; the new name reaches only SCManager.
        Using myDialog As New DialogEditCategory(True, strType, SCManager.GetCategories(strType, False), strCategory, DialogStrings)

            ' Show testDialog as modal dialog and deterimine if DialogResult = OK.
            Dim result As DialogResult
            If owner Is Nothing Then
                result = myDialog.ShowDialog()
            Else
                result = myDialog.ShowDialog(owner)
            End If

            If result = Windows.Forms.DialogResult.OK Then
                ' If the user pressed OK without editing, old and new names are equal here,
                ' because FormClosing lets the unchanged name through.
                SCManager.RenameCategory(strType, strCategory, myDialog.TextBoxCategoryName.Text, True)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Dialog view to rename or create new category
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub New(ByVal bRename As Boolean, ByVal strType As String, _
                    ByVal ListCategories As List(Of String), Optional ByVal strCategory As String = "", Optional ByVal DialogStrings As DialogEditCategoryStrings = Nothing)

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Type = strType
        ' Kept as the list object passed in. List.Contains compares strings exactly, so with
        ' "Work" already present, "work" is not seen as a duplicate.
        Me.UsedCategories = ListCategories
        Me.IsRenaming = bRename
        Me.Category = strCategory
        ' Prefills the box; the Shown handler then selects it so that typing replaces it.
        Me.TextBoxCategoryName.Text = strCategory
        ' Without a strings object every text comes from the resource defaults.
        If DialogStrings Is Nothing Then
            Me.CategoryCommon = Default_CategoryCommon
            Me.Title_New = Default_DialogCaption_New
            Me.Title_Rename = Default_DialogCaption_Rename
            Me.LabelCategory = Default_LabelCategory
            Me.ButtonOK = Default_ButtonOK
            Me.ButtonCancel = Default_ButtonCancel
            Me.Error_NameEmpty = Default_Error_NameEmpty
            Me.Error_NameExisting = Default_Error_NameExisting
            Me.Error_IllegalChars = Default_Error_IllegalChars
            Me.Error_ReservedName = Default_Error_ReservedName
        Else
            ' Each field falls back on its own: a strings object with only ButtonOK set still gets
            ' default captions and error texts for all the rest.
            Me.CategoryCommon = If(String.IsNullOrEmpty(DialogStrings.CategoryCommon), Default_CategoryCommon, DialogStrings.CategoryCommon)
            Me.Title_New = If(String.IsNullOrEmpty(DialogStrings.DialogCaption_New), Default_DialogCaption_New, DialogStrings.DialogCaption_New)
            Me.Title_Rename = If(String.IsNullOrEmpty(DialogStrings.DialogCaption_Rename), Default_DialogCaption_Rename, DialogStrings.DialogCaption_Rename)
            Me.LabelCategory = If(String.IsNullOrEmpty(DialogStrings.LabelCategory), Default_LabelCategory, DialogStrings.LabelCategory)
            Me.ButtonOK = If(String.IsNullOrEmpty(DialogStrings.ButtonOK), Default_ButtonOK, DialogStrings.ButtonOK)
            Me.ButtonCancel = If(String.IsNullOrEmpty(DialogStrings.ButtonCancel), Default_ButtonCancel, DialogStrings.ButtonCancel)
            Me.Error_NameEmpty = If(String.IsNullOrEmpty(DialogStrings.Error_NameEmpty), Default_Error_NameEmpty, DialogStrings.Error_NameEmpty)
            Me.Error_NameExisting = If(String.IsNullOrEmpty(DialogStrings.Error_NameExisting), Default_Error_NameExisting, DialogStrings.Error_NameExisting)
            Me.Error_IllegalChars = If(String.IsNullOrEmpty(DialogStrings.Error_IllegalChars), Default_Error_IllegalChars, DialogStrings.Error_IllegalChars)
            Me.Error_ReservedName = If(String.IsNullOrEmpty(DialogStrings.Error_ReservedName), Default_Error_ReservedName, DialogStrings.Error_ReservedName)
        End If
    End Sub

    ''' <summary>
    ''' Checks run in this order: empty, illegal characters, reserved name, duplicate. The first
    ''' failure shows its message through EPCategory and sets e.Cancel so the dialog stays open. A
    ''' close with any result other than OK, such as from Cancel_Button, skips every check.
    ''' </summary>
    Private Sub Dialog_EditCategory_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Check the name of the category, if the user click "OK"

        If Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then
            ' User canceled action, so exit.

        ElseIf String.IsNullOrEmpty(Me.TextBoxCategoryName.Text) Then
            ' Only a zero-length name is rejected here; a name made of spaces goes on to the later
            ' checks.
            Me.EPCategory.SetError(Me.TextBoxCategoryName, Error_NameEmpty)
            e.Cancel = True

        Else
            'Check for invalid characters
            For Each character As Char In Me.charsToCheck
                ' Any '<' or '>' anywhere rejects the name, so "A<B" fails. Return ends the
                ' handler so only this one error is shown and the later checks are skipped.
                If Me.TextBoxCategoryName.Text.Contains(character) Then
                    Me.EPCategory.SetError(Me.TextBoxCategoryName, Error_IllegalChars)
                    e.Cancel = True
                    Return
                End If
            Next

            'Check against reserved names.
            If Me.TextBoxCategoryName.Text = CategoryCommon Then
                ' Exact, case-sensitive match against the resolved CategoryCommon text; a
                ' different case of the same word passes.
                Me.EPCategory.SetError(Me.TextBoxCategoryName, String.Format(Error_ReservedName, CategoryCommon))
                e.Cancel = True

            ElseIf Me.UsedCategories.Contains(Me.TextBoxCategoryName.Text) Then
                ' The old name is itself in UsedCategories, so this exception lets a rename close
                ' with the name unchanged. For example, renaming "Work" and keeping "Work" closes
                ' with OK, while a new category typed as "Work" gets Error_NameExisting.
                If Me.IsRenaming AndAlso Me.Category = Me.TextBoxCategoryName.Text Then
                    'Don't check. No renaming (Controller will do this)
                Else
                    'Name is already in use.
                    Me.EPCategory.SetError(Me.TextBoxCategoryName, Error_NameExisting)
                    e.Cancel = True
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' The texts are applied on Load instead of in the constructor; by then the constructor has
    ''' resolved all of them and set IsRenaming.
    ''' </summary>
    Private Sub DialogEditCategory_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.SetTexts()
        ' Puts the error icon to the left of the text box.
        EPCategory.SetIconAlignment(TextBoxCategoryName, ErrorIconAlignment.MiddleLeft)
        ' Owner is set only when the caller passed an owner to ShowDialog.
        If Me.Owner Is Nothing Then
            Me.CenterToScreen()
        Else
            Me.CenterToParent()
        End If

    End Sub

    Private Sub SetTexts()
        ' The caption depends on the mode fixed at construction: Title_Rename for RenameCategory
        ' and Title_New for NewCategory.
        Me.Text = If(Me.IsRenaming, Title_Rename, Title_New)
        Me.LabelCategoryName.Text = LabelCategory
        Me.OK_Button.Text = ButtonOK
        Me.Cancel_Button.Text = ButtonCancel
    End Sub

    ''' <summary>
    ''' Runs after the form is visible, so focus and selection stick; the whole prefilled name is
    ''' selected and typing replaces it.
    ''' </summary>
    Private Sub DialogEditCategory_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Me.TextBoxCategoryName.Select()
        Me.TextBoxCategoryName.SelectAll()
    End Sub

    ''' <summary>
    ''' Close raises FormClosing with DialogResult OK, so validation runs; a failed check cancels
    ''' the close and the user can correct the name.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' With Cancel as the result, FormClosing skips all checks and the callers treat the dialog as
    ''' dismissed.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only the editor's predefined Delete button is handled: it empties the box and gives it focus
    ''' again. Setting Text also raises TextChanged, which clears any error shown.
    ''' </summary>
    Private Sub TextBoxCategoryName_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles TextBoxCategoryName.ButtonClick
        If e.Button.Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Delete Then
            Me.TextBoxCategoryName.Text = ""
            Me.TextBoxCategoryName.Select()
            Me.TextBoxCategoryName.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Clearing on every edit removes a stale error as soon as the user changes the name; the next
    ''' OK checks the name again.
    ''' </summary>
    Private Sub TextBoxCategoryName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxCategoryName.TextChanged
        Me.EPCategory.SetError(Me.TextBoxCategoryName, String.Empty)
    End Sub
End Class
End Namespace
