' Lets the user create or edit a calculated attribute's name and formula, and insert references to
' other attributes by double-clicking them in a grid. The constructor stores the attribute, fills
' the editors and builds the list of other attributes, which the Load handler binds to the grid.
' Double-clicking a row splices that attribute's token into the formula at the caret. OK checks
' the input, then writes it back to the attribute or creates a new one, which callers read through
' the Attribute property.
Imports Wellalor.RevitAddin.Tables.Data
Imports DevExpress.XtraGrid.Views

Namespace Wellalor.RevitAddin.Tables
Public Class CalculationAttributeEditDialog

#Region " Public Properties "

    ''' <summary>
    ''' Stays Nothing if the dialog was opened without an attribute and then cancelled; after OK it
    ''' holds the edited or newly created attribute.
    ''' </summary>
    Public ReadOnly Property Attribute() As Data.ObjectAttribute
        Get
            Return _attribute
        End Get
    End Property

#End Region

#Region " Private Data Members "
    Private _attributeList As List(Of Data.ObjectAttribute)

    Private _attribute As Data.ObjectAttribute
    ''' <summary>
    ''' True for new attributes and for CalculationAttribute instances; only then is the name
    ''' editable and a formula required.
    ''' </summary>
    Private _isCustomAttribute As Boolean = True

#End Region

#Region " Constructor "
    Public Sub New(objAttribute As ObjectAttribute, attrlist As List(Of ObjectAttribute))
        ' This call is required by the designer.
        InitializeComponent()

        ' Excludes the edited attribute by reference, so a formula cannot pick itself from the
        ' grid, and sorts the rest by name.
        _attributeList = attrlist.Where(Function(it) Not (it Is objAttribute)).OrderBy(Function(it) it.Name).ToList()

        Me._attribute = objAttribute

        If Me._attribute IsNot Nothing Then
            Me.beFormula.Text = Me._attribute.CalcFunction()
            Me.beName.Text = Me._attribute.Name()

            Me._isCustomAttribute = TypeOf Me._attribute Is CalculationAttribute

        End If

        Me.beName.Enabled = Me._isCustomAttribute
    End Sub

#End Region

#Region " OK/Cancel "
    Private Sub kbtOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles kbtOK.Click

        ' A name is always required; a formula is required only for custom attributes.
        If String.IsNullOrWhiteSpace(Me.beName.Text) Or (Me._isCustomAttribute And String.IsNullOrWhiteSpace(Me.beFormula.Text)) Then
            Utils.Helpers.ShowWarning(My.Resources.CalculationAttributeMissingInput)
            Return
        End If

        If Me._attribute Is Nothing Then
            ' New attributes are always created with the Element source.
            Me._attribute = CalculationAttribute.Create(Me.beName.Text, Me.beFormula.Text, AttributeSource.Element)
        Else
            Me._attribute.Name = Me.beName.Text
            Me._attribute.CalcFunction = Me.beFormula.Text
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub kbtCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles kbtCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

#End Region

#Region " Load "

    Private Sub CalculationAttributeEditDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.gvAttributes.OptionsBehavior.AutoPopulateColumns = False
        Me.gcAttributes.DataSource = Me._attributeList

        Me.gvAttributes.BestFitColumns()
    End Sub

#End Region

#Region " Text Box Handling "
    Private Sub gvAttributes_DoubleClick(sender As Object, e As EventArgs) Handles gvAttributes.DoubleClick
        Dim vi As Grid.ViewInfo.GridHitInfo
        Dim pt As Point

        pt = gcAttributes.PointToClient(MousePosition)
        vi = gvAttributes.CalcHitInfo(pt)
        If (vi.InRow Or vi.InRowCell) AndAlso gvAttributes.IsDataRow(vi.RowHandle) Then
            Dim attr = CType(gvAttributes.GetRow(vi.RowHandle), ObjectAttribute)
            ' Text before the caret and after the selection; any selected text is replaced.
            Dim curText As String = CStr(Me.beFormula.Text).Substring(0, Me.beFormula.SelectionStart)
            Dim restText As String = CStr(Me.beFormula.Text).Substring(Me.beFormula.SelectionStart + Me.beFormula.SelectionLength)

            Dim endIdx As Integer = curText.LastIndexOf("]")
            Dim startIdx As Integer = curText.LastIndexOf("[")
            ' A caret inside an unfinished token drops that partial token: with "[Width] + 1" and
            ' the caret at 4, curText "[Wid" becomes "".
            If startIdx > endIdx Then
                curText = curText.Substring(0, startIdx)
            End If

            Dim nextEndIdx As Integer = restText.IndexOf("]")
            Dim nextStartIdx As Integer = restText.IndexOf("[")
            ' Drops the rest of a token the caret sits in: restText "th] + 1" becomes " + 1", so
            ' the whole [Width] is replaced.
            If nextEndIdx >= 0 And (nextStartIdx < 0 Or nextEndIdx < nextStartIdx) Then
                restText = restText.Substring(nextEndIdx + 1)
            End If

            Dim attrText As String = CalculationAttribute.GetTokenFromAttribute(attr)

            ' Adjacent tokens get a connector between them.
            If curText.EndsWith("]") Then
                attrText = CalculationAttribute.TextConnector & attrText
            End If

            If restText.StartsWith("[") Then
                attrText &= CalculationAttribute.TextConnector
            End If

            Me.beFormula.Text = curText & attrText & restText
            Me.beFormula.Focus()
            ' Places the caret right after the inserted token.
            Me.beFormula.SelectionStart = (curText & attrText).Length()
            Me.beFormula.SelectionLength = 0
        End If

    End Sub

    Private Sub beFormula_TextChanged(sender As Object, e As EventArgs) Handles beFormula.TextChanged

    End Sub

    Private Sub beFormula_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles beFormula.ButtonClick
        ' The editor's button clears the formula.
        Me.beFormula.Text = String.Empty
    End Sub
#End Region

End Class
End Namespace
