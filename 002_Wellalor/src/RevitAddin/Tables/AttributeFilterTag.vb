' Bit flags for attribute filters; tags combine with Or, and None means no tag.
Namespace Wellalor.RevitAddin.Tables
    <Flags()>
    Public Enum AttributeFilterTag
        None = 0
        IsFeature = 1
        IsGeometry = 2
        IsFromViewSchedule = 4
        IsGraphicSettings = 8
    End Enum
End Namespace
