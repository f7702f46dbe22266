Option Strict Off
Option Explicit On

''' <summary>
''' Layer state shared by the layers panel, the layers settings dialog and the pipelines
''' sections: the layers database helper (CivilLayers), the layers panel (Layerscontrol), the
''' per-slot on flags of the panel's symbol and user layers, the names and text styles edited in
''' the settings dialog, and the layers of the pipelines section drawing.
''' </summary>
Module LayersControlGlobals
    Public CivilLayers As New AlreVan_Layers()
    Public Layerscontrol As LayerscontrolA

    ' 1 when the layer slot holds a layer of the layers panel (slots 60 to 70 are symbol layers).
    Public layerson(MaxLayersNum) As Short

    ' Layer names, their names before editing, and their text styles, 1-based, as the settings
    ' dialog edits them.
    Public layersnames(MaxLayersNum) As String
    Public Oldlayersnames(MaxLayersNum) As String
    Public LayersStyles(MaxLayersNum) As String

    ' The layers of the pipelines section drawing (Id = 2 rows of the Layers table), and the
    ' CAD names they had in older projects, in the same order.
    Public pipesSectionsLayersList As New List(Of String)(New String() {"Data", "Design_G.L.", "Pipe", "Lines", "Frame", "Existing_G.L.", "Datum", "Cross_st", "Cross_dia_IL", "Cross", "Manhole", "Ip", "Exposure", "Dist"})
    Public pipesSectionsLayersListOld As New List(Of String)(New String() {"Data", "Design_G.L.", "Pipe", "Lines", "Frame", "Existing_G.L.", "Datum", "Cross_st", "Cross_dia_IL", "Cross", "Manhole", "Ip", "Exposure", "Dist"})
End Module
