Imports DevExpress.Spreadsheet

Namespace Wellalor.RevitAddin.Tables
    ''' <summary>
    ''' What the add-in keeps on a worksheet itself, in its tag: the id of the Revit view the sheet
    ''' belongs to.
    ''' </summary>
    Public Module WorksheetTags

        Public Function GetViewId(sheet As Worksheet) As Object
            Return sheet.Tag
        End Function

        ''' <summary> A sheet made from another one belongs to the same view. </summary>
        Public Sub CopyTags(target As Worksheet, source As Worksheet)
            target.Tag = source.Tag
        End Sub
    End Module
End Namespace
