' Copies a DevExpress Protection's Hidden and Locked flags into this object with SaveFrom, and
' writes them onto another Protection with ApplyTo.
Namespace Wellalor.RevitAddin.Tables.Data
    Public Class ProtectionFormat
        Public Property Hidden As Boolean
        Public Property Locked As Boolean
        Public Sub SaveFrom(obj As DevExpress.Spreadsheet.Protection)
            Me.Hidden = obj.Hidden
            Me.Locked = obj.Locked
        End Sub

        Public Sub ApplyTo(obj As DevExpress.Spreadsheet.Protection)
            obj.Hidden = Me.Hidden
            obj.Locked = Me.Locked
        End Sub
    End Class
End Namespace
