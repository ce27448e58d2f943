' Result kinds a calculation can return; Number is zero, the default.
Namespace Wellalor.RevitAddin.Tables.Data
    Public Enum CalculationReturnType
        Number
        Text
        Percentage
    End Enum
End Namespace
