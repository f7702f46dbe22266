Partial Module GlobalEnums
    ''' <summary>The kinds of manhole lines of the pipelines layout, as pipes_type numbers them.</summary>
    Public Enum EqmLayoutType
        Sewage = 0
        Drainage = 1
        Water = 2
        Cables = 3
    End Enum
End Module
