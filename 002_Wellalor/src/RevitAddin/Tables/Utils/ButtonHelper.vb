' Lays out a row of buttons on a form and keeps them at a fixed distance from its right and bottom
' edges. AddButtons adds the controls, numbers their tab order, sizes and places them level with
' the form's CloseButton, then subscribes to SizeChanged. The resize handler shares _buttons and
' _maxBounds with AddButtons and moves every button by the change since the last recorded form
' size.
Imports System.Drawing
Imports System.Windows.Forms
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Popup

Namespace Wellalor.RevitAddin.Tables.Utils
Public Class ButtonHelper

#Region "Member Variables"
    Private _maxBounds As Size
    Private _buttons As New List(Of Control)
#End Region

#Region "Methods"
    Public Sub AddButtons(form As Control, controls As Control())
        Dim i As Integer = 0
        _buttons.Clear()

        For Each c As Control In controls
            ' Increment sets i and returns the new value, so Max always picks it and tab indices
            ' run 1, 2, 3 in array order.
            c.TabIndex = Math.Max(System.Threading.Interlocked.Increment(i), i - 1)
            form.Controls.Add(c)
            _buttons.Add(c)
        Next

        ' Configure size and location of buttons
        UpdateButtonsSizeAndLocation(form)
        AddHandler form.SizeChanged, AddressOf FormSizeChanged

        ' Recorded after layout as the baseline that FormSizeChanged measures the first resize
        ' against.
        _maxBounds = form.Size
    End Sub

    Public Sub UpdateButtonsSizeAndLocation(form As Control)
        Dim totX As Integer = 0
        If _buttons.Count = 0 Then
            Return
        End If

        ' Item 0 is the CloseButton's Y and item 1 its height; every button takes both.
        Dim closeHeightYWidth As List(Of Integer) = FindHeightAndYOfCloseButton(form.Controls)
        Dim prevWidth As Integer = -1

        For Each c As Control In _buttons
            ' Size and offset
            If TypeOf c Is SimpleButton Then
                Dim bg = CType(c, SimpleButton)
                Using graphics As Graphics = bg.CreateGraphics()
                    Dim bounds As SizeF = graphics.MeasureString(bg.Text, bg.Font)
                    prevWidth = (Convert.ToInt32(bounds.Width))
                End Using
            End If

            ' Width is the measured text plus 20, or 70 while no SimpleButton has been measured; a
            ' later non-SimpleButton reuses the last width. Text measuring 45.6 rounds to 46,
            ' giving 66.
            c.Size = New Size(If(prevWidth = -1, 70, prevWidth + 20), closeHeightYWidth(1))
            totX += (c.Width + 20)
            ' Fills leftwards from the right edge: on a 400-wide form, widths 66 then 70 give X of
            ' 314 then 224.
            c.Location = New Point(form.Width - totX, closeHeightYWidth(0))
        Next
    End Sub

    Private Function FindHeightAndYOfCloseButton(ByVal controlsColl As Control.ControlCollection) As List(Of Integer)
        Dim listOfSelectedValues As New List(Of Integer)()

        For Each c As Control In controlsColl
            If TypeOf c Is CloseButton Then
                listOfSelectedValues.Add(c.Location.Y)
                listOfSelectedValues.Add(c.Size.Height)
                Exit For
            End If
        Next

        Return listOfSelectedValues
    End Function

    Private Sub FormSizeChanged(sender As Object, e As EventArgs)
        Dim sizableForm As PopupBaseForm = TryCast(sender, PopupBaseForm)
        For Each c As Control In _buttons
            ' Growing from 400x300 to 450x320 moves each button 50 right and 20 down.
            c.Location = New Point(c.Location.X - _maxBounds.Width + sizableForm.Width, c.Location.Y - _maxBounds.Height + sizableForm.Height)
        Next

        _maxBounds = sizableForm.Size
    End Sub
#End Region
End Class
End Namespace
