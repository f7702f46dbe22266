Option Strict Off
Option Explicit On

''' <summary>The section of the section panel, drawn over the drawing area.</summary>
Friend Class DesignSectionPicture

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>Shows the current section (TSECT1) with heights exaggerated the given times.</summary>
    Public Sub ShowSection(ByVal exaggeration As Double)
        Dim file As String = AppPath & "\tsect.dxf"
        System.IO.File.WriteAllLines(file, TSECT1.SectionDxf(exaggeration))
        Picture2.filename = file
        Picture2.Regen()
        Picture2.ZoomExtents()
    End Sub

End Class
