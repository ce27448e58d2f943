Imports DevExpress.Spreadsheet

Namespace Wellalor.RevitAddin.Tables.Utils
    ''' <summary> Small helpers of the reports: installed fonts and footer formulas. </summary>
    Public Module Funktionen

        Public Function FontExists(fontName As String) As Boolean
            Using family As New System.Drawing.Text.InstalledFontCollection()
                Return family.Families.Any(Function(f) String.Equals(f.Name, fontName, StringComparison.OrdinalIgnoreCase))
            End Using
        End Function

        ''' <summary>
        ''' The formula of the given kind over the range, e.g. SUBCOUNTCELLS over B2:B9 gives
        ''' =SUBTOTAL(103,B2:B9); the SUB kinds leave rows hidden by a filter out.
        ''' </summary>
        Public Function CreateFormula(kind As Formulas, range As Range) As String
            Dim reference As String = range.GetReferenceA1()
            Select Case kind
                Case Formulas.SUBAVERAGE : Return String.Format("=SUBTOTAL(101,{0})", reference)
                Case Formulas.SUBCOUNT : Return String.Format("=SUBTOTAL(102,{0})", reference)
                Case Formulas.SUBCOUNTCELLS : Return String.Format("=SUBTOTAL(103,{0})", reference)
                Case Formulas.SUBMAX : Return String.Format("=SUBTOTAL(104,{0})", reference)
                Case Formulas.SUBMIN : Return String.Format("=SUBTOTAL(105,{0})", reference)
                Case Formulas.SUBSUM : Return String.Format("=SUBTOTAL(109,{0})", reference)
                Case Formulas.None : Return String.Empty
                Case Else : Return String.Format("={0}({1})", kind.ToString(), reference)
            End Select
        End Function
    End Module
End Namespace
