' Style parts as bit flags, combinable with Or.
Namespace Wellalor.RevitAddin.Tables.Utils
    <Flags()>
    Public Enum StyleIncludes
        None = 0

        NumberFormat = 1
        ''' <summary>
        ''' Each member doubles the last, giving 1, 2, 4, 8, 16 and 32, one bit apiece.
        ''' </summary>
        Alignment = NumberFormat * 2
        Font = Alignment * 2
        Border = Font * 2
        Fill = Border * 2
        Protection = Fill * 2
    End Enum
End Namespace
