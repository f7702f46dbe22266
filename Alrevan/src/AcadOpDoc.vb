''' <summary>
''' The operations list of the CAD document window that TopographyGeometry.reversepoints sets back
''' to its first entry when the rotation prompt is cancelled. The program has no such window, so
''' the list is not there and the reset (under On Error Resume Next) passes.
''' </summary>
Friend Module AcadOpDoc
    Public reversepoints As Object
End Module
