' Stand-in for the FarPoint Spread type library (FPUSpreadADO): the enums that the forms pass to the grid.
Namespace FPUSpreadADO

    Public Enum BackColorStyleConstants
        BackColorStyleOverGrid = 0
        BackColorStyleUnderGrid = 1
        BackColorStyleOverHorzGridOnly = 2
        BackColorStyleOverVertGridOnly = 3
    End Enum

    Public Enum UnitTypeConstants
        UnitTypeNormal = 0
        UnitTypeVGABase = 1
        UnitTypeTwips = 2
    End Enum

    Public Enum TypeHAlignConstants
        TypeHAlignLeft = 0
        TypeHAlignRight = 1
        TypeHAlignCenter = 2
    End Enum

    Public Enum CellTypeConstants
        CellTypeEdit = 1
        CellTypeComboBox = 8
    End Enum

    Public Enum SortByConstants
        SortByRow = 0
        SortByCol = 1
    End Enum

End Namespace
