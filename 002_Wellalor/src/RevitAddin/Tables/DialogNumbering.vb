' Collects numbering settings (prefix, suffix, start value, step, digit count, and a numeric or
' letter style) and turns them into one label per row index. On load it fills the style list and
' offers the optional tokens in the prefix and suffix boxes. When the form closes it sorts the row
' indexes and maps each one to a NumItem whose number is start + step × (rank − 1). The style at
' index 0 of _listPrefixes selects zero-padded digits, and any other style selects letters, which
' also changes how the start value is shown. Callers read DictRows after the dialog closes; before
' that it is Nothing.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls

Namespace Wellalor.RevitAddin.Tables
''' <summary>
''' Keeps the row indexes and optional tokens passed to the constructor and exposes its results only
''' through DictRows, Prefix and Suffix.
''' </summary>
Public Class DialogNumbering

#Region "Private member variables"

    '   numbering styles
    Private _listPrefixes As List(Of String)

    '   collect a dictionary of row indexes and their associated numbering items
    Private _dictRows As Dictionary(Of Integer, NumItem)

    '   list of row indexes
    Private _rows As List(Of Integer)

    '   tokens offered for prefix and suffix
    Private _tokens As List(Of String)

#End Region

#Region "Properties"

    ''' <summary>
    ''' Rebuilt from scratch every time the form closes.
    ''' </summary>
    Public ReadOnly Property DictRows As Dictionary(Of Integer, NumItem)
        Get
            Return _dictRows
        End Get
    End Property

    Public ReadOnly Property Prefix As String
        Get
            ' Prefix and Suffix read the combo box text at the moment of the call, so they always
            ' reflect the current box contents.
            Return ComboBoxEdit_Prefix.Text
        End Get
    End Property

    Public ReadOnly Property Suffix As String
        Get
            Return ComboBoxEdit_Suffix.Text
        End Get
    End Property

#End Region

#Region "Public methods"

    '   constructors
    Public Sub New(ByVal rows As List(Of Integer), Optional tokens As List(Of String) = Nothing)

        '
        '   numbering styles
        '
        Dim prefixes As New List(Of String) From {"{none}", "[LEVEL]"}

        ' Index 0 ("{none}") means plain numbers, and every comparison against _listPrefixes(0)
        ' chooses between digits and letters.
        _listPrefixes = prefixes

        '   This call is required by the designer.
        InitializeComponent()

        '   Add any initialization after the InitializeComponent() call.
        _rows = rows
        ' The rows list is kept by reference, so the sort on closing also reorders the caller's
        ' list.
        _tokens = tokens

    End Sub

    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LookUpEdit_Token.Properties.DataSource = _listPrefixes
        ' Selecting index 0 starts the dialog in numeric mode.
        LookUpEdit_Token.EditValue = _listPrefixes(0)
        ' With the text editor hidden, the start value can only be changed through the spin
        ' buttons, not typed.
        SpinEdit_StartValue.Properties.TextEditStyle = TextEditStyles.HideTextEditor

        '   add tokens to combo boxes
        If _tokens IsNot Nothing Then
            ComboBoxEdit_Prefix.Properties.Items.AddRange(_tokens)
            ComboBoxEdit_Suffix.Properties.Items.AddRange(_tokens)
        Else
            ' Without tokens there is nothing to drop down, so the first button, the list opener,
            ' is hidden.
            ComboBoxEdit_Prefix.Properties.Buttons(0).Visible = False
            ComboBoxEdit_Suffix.Properties.Buttons(0).Visible = False
        End If
    End Sub

    Private Sub OnFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim i As Integer

        '   sort list of rows
        _rows.Sort()

        '   initialize a new dictionary
        _dictRows = New Dictionary(Of Integer, NumItem)

        ' The rank starts at 1 so that the first sorted row receives the start value exactly.
        i = 1
        For Each row As Integer In _rows
            ' Every row gets the same prefix and suffix, and only the number varies; a duplicate
            ' row index makes Dictionary.Add throw.
            _dictRows.Add(row, New NumItem(Me.Prefix, Me.Suffix, Me.FormatNumber(i)))
            i += 1
        Next

    End Sub

    Private Sub OnTokenEntry(ByVal sender As Object, ByVal e As System.EventArgs) Handles LookUpEdit_Token.TextChanged
        ' The digit count only affects numeric formatting, so it is disabled in letter mode.
        Me.SpinEdit_Format.Enabled = (Me.LookUpEdit_Token.Text = _listPrefixes(0))

        '   refresh the displayed start value
        Me.SpinEdit_StartValue.Value = (Me.SpinEdit_StartValue.Value + 1)
        ' Moving the value up and back forces the spin edit to redraw, so CustomDisplayText
        ' renders it as digits or letters for the new style.
        Me.SpinEdit_StartValue.Value = (Me.SpinEdit_StartValue.Value - 1)
    End Sub

    Private Sub OnSpinEdit_Format(ByVal sender As Object, ByVal e As ButtonPressedEventArgs) Handles SpinEdit_Format.ButtonClick

        ' The second button resets the format to its minimum and returns focus to the editor.
        If e.Button.Index = 1 Then
            '   reset format to its minimum
            Me.SpinEdit_Format.Value = Me.SpinEdit_Format.Properties.MinValue

            '   select format edit
            Me.SpinEdit_Format.Select()
        End If

    End Sub

    Private Sub OnSpinEdit_Step(ByVal sender As Object, ByVal e As ButtonPressedEventArgs) Handles SpinEdit_Step.ButtonClick

        ' The second button resets the step to its minimum.
        If e.Button.Index = 1 Then
            '   reset step to its minimum
            Me.SpinEdit_Step.Value = Me.SpinEdit_Step.Properties.MinValue

            '   select step edit
            Me.SpinEdit_Step.Select()
        End If

    End Sub

    Private Sub OnSpinEdit_StartValue(ByVal sender As Object, ByVal e As ButtonPressedEventArgs) Handles SpinEdit_StartValue.ButtonClick

        ' The second button resets the start value to its minimum.
        If e.Button.Index = 1 Then
            '   reset start value to its minimum
            Me.SpinEdit_StartValue.Value = Me.SpinEdit_StartValue.Properties.MinValue

            '   select start edit
            Me.SpinEdit_StartValue.Select()
        End If

    End Sub

#End Region

#Region "Private methods"

    '   Convert a value into a letter or letters: 1 -> A, ..., 26 -> Z, 27 -> AA, ...
    '
    '   algorithm:
    '       if (a <= 26)
    '           writeLetter(a)
    '       else
    '           q, r = divide(a, 26)
    '           writeLetters(q)
    '           writeLetter(r)
    '
    Private Function ToLetters(ByVal value As Integer) As String
        Dim r As Integer
        Dim w As String

        w = ""
        r = 0
        ' Works in bijective base 26, which has no zero digit, so a remainder of 0 becomes Z (26)
        ' by borrowing one from the quotient. For 52, DivRem gives 2 remainder 0, the borrow gives
        ' 1 and Z, the loop ends, and A is prefixed, giving AZ.
        Do While value > 26
            value = Math.DivRem(value, 26, r)
            If r = 0 Then
                value = (value - 1)
                r = 26
            End If
            ' Letters are built right to left, and 64 + 1 is the character code of A, so the value
            ' is expected to be at least 1.
            w = (ChrW(r + 64) & w)
        Loop
        w = (ChrW(value + 64) & w)

        Return w

    End Function

    '   build the numbering text for the given position
    Private Function FormatNumber(ByVal position As Integer) As String
        Dim A1, i1, D1, x, digits As Integer

        ' A zero-based offset, so position 1 yields the start value itself.
        x = position - 1
        i1 = Convert.ToInt32(Me.SpinEdit_StartValue.Value)
        D1 = Convert.ToInt32(Me.SpinEdit_Step.Value)
        digits = Convert.ToInt32(Me.SpinEdit_Format.Value)

        '   start value + step * position
        A1 = ((i1 + (D1 * x)))

        ' Example: start 5, step 2, digits 3 and position 3 give 5 + 2 × 2 = 9, shown as 009. In
        ' letter mode, start 1, step 1 and position 28 give 28, which ToLetters turns into AB.
        If Me.LookUpEdit_Token.Text = _listPrefixes(0) Then
            ' The "D" format pads with leading zeros to at least the digit count and never
            ' truncates longer numbers.
            Return A1.ToString(format:="D" + digits.ToString)
        Else
            Return Me.ToLetters(A1)
        End If

    End Function
#End Region

    Private Sub SpinEdit_StartValue_CustomDisplayText(sender As Object, e As DevExpress.XtraEditors.Controls.CustomDisplayTextEventArgs) Handles SpinEdit_StartValue.CustomDisplayText
        Dim i1 As Integer

        '   show the start value as letters
        If Me.LookUpEdit_Token.Text <> _listPrefixes(0) Then
            ' Only the display text changes; the stored value stays an integer, so FormatNumber
            ' still reads a number.
            i1 = Convert.ToInt32(Me.SpinEdit_StartValue.Value)
            e.DisplayText = (Me.ToLetters(i1))
        End If

    End Sub

    Private Sub DialogNumbering_ComboBoxEdit_Prefix_EditValueChanged(sender As Object, e As DevExpress.XtraEditors.Controls.ChangingEventArgs) Handles ComboBoxEdit_Prefix.EditValueChanging
        ' If either value is Nothing, ToString throws, and the empty Catch lets the change go
        ' through unaltered.
        Try
            If _tokens IsNot Nothing Then
                ' Picking a token appends it to the current text instead of replacing it, so "P-"
                ' followed by token T becomes "P-T".
                If _tokens.Contains(e.NewValue.ToString) Then
                    e.NewValue = e.OldValue.ToString + e.NewValue.ToString
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DialogNumbering_ComboBoxEdit_Prefix_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ComboBoxEdit_Prefix.ButtonClick
        If e.Button.Index = 1 Then
            ' An empty prefix is then applied to every row.
            Me.ComboBoxEdit_Prefix.Text = ""
            Me.ComboBoxEdit_Prefix.Select()
        End If
    End Sub

    Private Sub DialogNumbering_ComboBoxEdit_Suffix_EditValueChanging(sender As Object, e As DevExpress.XtraEditors.Controls.ChangingEventArgs) Handles ComboBoxEdit_Suffix.EditValueChanging
        Try
            If _tokens IsNot Nothing Then
                ' Same token appending as in the prefix box.
                If _tokens.Contains(e.NewValue.ToString) Then
                    e.NewValue = e.OldValue.ToString + e.NewValue.ToString
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DialogNumbering_ComboBoxEdit_Suffix_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ComboBoxEdit_Suffix.ButtonClick
        If e.Button.Index = 1 Then
            ' The second button clears the suffix and refocuses the box.
            Me.ComboBoxEdit_Suffix.Text = ""
            Me.ComboBoxEdit_Suffix.Select()
        End If
    End Sub
End Class
End Namespace
