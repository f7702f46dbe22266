''' <summary>
''' pipes_type values as the dH dialog names them: the lines edited on their design levels
''' (water supply, 2) and on their cable manholes (cables, 3) rather than on their manholes.
''' </summary>
Public Enum enumpipestype
    gascable = 2
    sewercable = 3
End Enum
