''' <summary>How the earthworks grids take the ground and design heights: from the grid nodes (.g) or from the triangulated surfaces (.cor/.tri, .dor/.dri).</summary>
Public Enum CGrideGrid As Short
    NearestNeighbor = 0
    Triangles = 1
End Enum
