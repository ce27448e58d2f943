' Exposes an attribute list and a linked-elements flag on the table edit form, which outside code
' can read but not assign.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views
Imports Wellalor.RevitAddin.Tables.Data

Namespace Wellalor.RevitAddin.Tables.Dialogs
Partial Public Class TableEditDialog
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Stays Nothing until this class sets it.
    ''' </summary>
    Public ReadOnly Property SelectedAttributes As List(Of ObjectAttribute)
    ''' <summary>
    ''' Defaults to False until this class sets it.
    ''' </summary>
    Public ReadOnly Property IncludeLinkedElements As Boolean
End Class
End Namespace
