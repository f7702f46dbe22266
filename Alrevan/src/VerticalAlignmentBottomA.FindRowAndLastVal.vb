Option Strict Off
Option Explicit On

Partial Class VerticalAlignmentBottomA
    Inherits System.Windows.Forms.Form

    ''' <summary>Leaves an empty last row in the design grid (obd) for the next picked point.</summary>
    Public Sub FindRow()
        On Error Resume Next
        With obd
            If .Rows < 2 Then .Rows = 2
            If Trim(.get_TextMatrix(.Rows - 1, 1) & "") <> "" Then .AddItem("")
        End With
    End Sub

    ''' <summary>The last design point (station and level) in Lastx1 / Lasty1; -5000.55 when there is none.</summary>
    Public Sub LastVal()
        On Error Resume Next
        Lastx1 = -5000.55
        With obd
            For r As Integer = .Rows - 1 To 1 Step -1
                If Trim(.get_TextMatrix(r, 1) & "") <> "" Then
                    Lastx1 = MyCsng(.get_TextMatrix(r, 1))
                    Lasty1 = MyCsng(.get_TextMatrix(r, 2))
                    Exit For
                End If
            Next
        End With
    End Sub

    ''' <summary>The last station of the ground profile grid (ObT) in MaxTopo.</summary>
    Public Sub LastTopo()
        On Error Resume Next
        Dim g As Object = If(ObT, Topo)
        For r As Integer = g.Rows - 1 To 1 Step -1
            If Trim(g.get_TextMatrix(r, 1) & "") <> "" Then
                MaxTopo = MyCsng(g.get_TextMatrix(r, 1))
                Exit For
            End If
        Next
    End Sub
End Class
