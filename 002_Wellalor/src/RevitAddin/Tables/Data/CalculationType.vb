' Calculation kinds; Standard is zero, so an unset value means Standard.
Namespace Wellalor.RevitAddin.Tables.Data
    Public Enum CalculationType
        Standard
        Average
        Count
        Max
        Min
        Sum
    End Enum
End Namespace
