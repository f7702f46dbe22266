Option Strict Off
Option Explicit On

''' <summary>A point picked in the drawing, kept as the point picked last.</summary>
Module PickPoint

    Public PickedX As Double, PickedY As Double

    ''' <summary>
    ''' Asks for a point in the drawing with the prompt; pt(0..2) and PickedX/PickedY get it. An
    ''' interrupted pick (Esc, a keyword) gives False, the CAD's error left in Err for the caller.
    ''' </summary>
    Public Function a14pickpoint(ByRef pt() As Double, ByVal prompt As String) As Boolean
        Dim p() As Double, n As Integer, d As String = ""
        Try
            p = MODULE11.acadapp.ActiveDocument.Utility.GetPoint(, prompt)
        Catch ex As Exception
            n = Err.Number : d = Err.Description
        End Try
        If n <> 0 Then Err.Number = n : Err.Description = d : Return False
        If pt Is Nothing OrElse pt.Length < 3 Then ReDim pt(2)
        pt(0) = p(0) : pt(1) = p(1) : pt(2) = p(2)
        PickedX = p(0) : PickedY = p(1)
        Return True
    End Function

End Module
