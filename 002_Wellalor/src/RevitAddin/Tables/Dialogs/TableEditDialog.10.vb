' Holds attribute entries for the table edit dialog's source filter and binds that filter's lookup
' editor to the dialog's listLinks, which shows each row's Text and returns the row object itself
' as the selected value.
Imports Autodesk.Revit.DB
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Wellalor.RevitAddin.Tables.Data
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns

Namespace Wellalor.RevitAddin.Tables.Dialogs
Partial Public Class TableEditDialog
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Pairs a display text with its source and category; all three are set only in the constructor
    ''' and are read-only afterwards.
    ''' </summary>
    Private Class AttributeItem
        Private _source As AttributeSource
        Private _text As String
        Private _category As AttributeCategory

        ''' <summary>
        ''' Returning the instance lets a data binding use the whole item as its value, as the
        ''' ValueMember "Self" below does.
        ''' </summary>
        Public ReadOnly Property Self As AttributeItem
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Text As String
            Get
                Return _text
            End Get
        End Property

        Public ReadOnly Property Source As AttributeSource
            Get
                Return _source
            End Get
        End Property

        Public ReadOnly Property Category As AttributeCategory
            Get
                Return _category
            End Get
        End Property

        Public Sub New(text As String, source As AttributeSource, category As AttributeCategory)
            _text = text
            _source = source
            _category = category
        End Sub
    End Class

    ''' <summary> Offers the sources of the dialog's attributes (listLinks) in the source filter, the first one chosen. </summary>
    Private Shared Sub SetAvailableDefintionSources(dialog As TableEditDialog)
        dialog.LookUpEditSourceFilter.Properties.DisplayMember = "Text"
        ' With the value bound to Self, the editor's selected value is the row object itself
        ' rather than one of its fields.
        dialog.LookUpEditSourceFilter.Properties.ValueMember = "Self"
        dialog.LookUpEditSourceFilter.Properties.DataSource = dialog.listLinks
        ' This is set after DataSource so that the index refers to the bound rows.
        dialog.LookUpEditSourceFilter.ItemIndex = 0
    End Sub

End Class
End Namespace
