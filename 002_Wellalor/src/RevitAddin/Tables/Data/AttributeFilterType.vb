' Comparison operators for an attribute filter; Invalid is zero, so an unset value reads as
' Invalid.
Namespace Wellalor.RevitAddin.Tables.Data
    Public Enum AttributeFilterType
        Invalid
        HasAttribute
        [Equal]
        Greater
        GreaterOrEqual
        Less
        LessOrEqual
        Contains
        BeginsWith
        EndsWith
    End Enum
End Namespace
