Option Strict Off
Option Explicit On

''' <summary>Plan entities read from the typical sections' layers for section extraction (RoadSection.ExtractEx).</summary>
Partial Public Module RoadEXTRAC

    ''' <summary>An arc: angles in radians, points(1) start and points(2) end.</summary>
    Public Structure Rarc
        Dim num As Short
        Dim AngIn As Double
        Dim AngOut As Double
        Dim CenPoint As Rpoint
        Dim rad As Double
        Dim Length As Double
        Dim points() As Rpoint
    End Structure

    Public Structure Ecircle
        Dim xCenter As Double
        Dim yCenter As Double
        Dim radius As Double
    End Structure

    ''' <summary>The lines, arcs and circles of one layer (1-based, counts nline, narcs, Ncircle).</summary>
    Public Structure Entities
        Dim Layer As String
        Dim Lines() As Rline
        Dim nline As Short
        Dim Earcs() As Rarc
        Dim narcs As Short
        Dim Circles() As Ecircle
        Dim Ncircle As Short
    End Structure

    ''' <summary>Entities by layer slot (0..80) and typical row, and the layer name read into each slot.</summary>
    Public Structure entitytemp
        Dim enttemp(,) As Entities
        Dim nameoflayer() As String
        Sub Initialize()
            ReDim enttemp(80, 0)
            ReDim nameoflayer(80)
        End Sub
    End Structure

    ''' <summary>The road's centre line: IP points and radii, 1 to num.</summary>
    Public Structure Rcenterline
        Dim num As Short
        Dim points() As Rpoint
        Dim radius() As Single
    End Structure

End Module
