' Formula kinds in plain and SUB-prefixed forms; None is zero, the default.
Namespace Wellalor.RevitAddin.Tables.Utils
    Public Enum Formulas
        None
        SUM
        COUNT
        AVERAGE
        SUBSUM
        SUBCOUNT
        SUBCOUNTCELLS
        SUBAVERAGE
        MIN
        MAX
        SUBMIN
        SUBMAX
    End Enum
End Namespace
