''' <summary>AppVerEnum values as the pipelines sections form names them.</summary>
Module Toolbar_Vertical
    Public Enum ACADType As Short
        AlreVan2010 = 0
        ZWCAD = 1
    End Enum
End Module
