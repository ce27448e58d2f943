' Attribute sources, numbered with gaps.
Namespace Wellalor.RevitAddin.Tables.Data
    Public Enum AttributeSource
        Element
        TypeElement
        HostElement
        BaseLevel
        ''' <summary>
        ''' Setting 6 skips 4 and 5; later members count up, so TitleBlockType is 14.
        ''' </summary>
        TitleBlock = 6
        ProjectInfo
        Room
        FromRoom
        ToRoom
        Analytical
        HostType
        BaseLevelType
        TitleBlockType
        Custom = 100
    End Enum
End Namespace
