Namespace Wellalor.RevitAddin.Tables.Dialogs
    Partial Public Class TableEditDialog

        ''' <summary> What an entry of the attribute source list stands for. </summary>
        Private Enum AttributeCategory
            All
            Document
            Source
        End Enum

        ''' <summary> Where a row of a sortable list is moved to. </summary>
        Private Enum MoveDirection
            Up
            Down
            Top
            Bottom
        End Enum
    End Class
End Namespace
