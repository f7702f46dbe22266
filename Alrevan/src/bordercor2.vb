Option Strict Off
Option Explicit On

''' <summary>
''' The frames (map sheets) of the frames maker: four corners per frame in X/Y (frame i owns
''' indices i*4 to i*4+3), the sheet scale and steps, a custom scale and step per corner, and the
''' blocks drawn with them. SaveBorders keeps them in the project's .bor file.
''' </summary>
Module bordercor2
    Public Structure FramesType
        Dim cnt As Short
        Dim X() As Double
        Dim Y() As Double
        Dim sscale As Single
        Dim Steps As String
        Dim CustomScale() As String
        Dim CustomSteps() As String
        Dim ArrowBlockName As String
        Dim TableBlockName As String
    End Structure

    Public Border As FramesType

    ''' <summary>
    ''' Writes the frames to project.bor (Mode 1) as text: the block names, scale, steps and count,
    ''' then per corner x, y, custom scale and custom steps.
    ''' </summary>
    Public Sub SaveBorders(ByVal Mode As Short)
        Dim f As Integer
        Try
            f = FreeFile()
            FileOpen(f, MODULE11.project & ".bor", OpenMode.Output)
            With Border
                WriteLine(f, .ArrowBlockName & "", .TableBlockName & "", .sscale, .Steps & "", .cnt)
                For i As Integer = 0 To .cnt * 4 - 1
                    WriteLine(f, Item(.X, i), Item(.Y, i), Item(.CustomScale, i) & "", Item(.CustomSteps, i) & "")
                Next
            End With
        Catch ex As Exception
            Logger.LogError("SaveBorders: " & ex.Message)
        Finally
            If f > 0 Then FileClose(f)
        End Try
    End Sub

    Private Function Item(ByVal Values As Array, ByVal i As Integer) As Object
        If Values Is Nothing OrElse i > Values.GetUpperBound(0) Then Return Nothing
        Return Values.GetValue(i)
    End Function
End Module
