// Stand-in for the enums of the DXF viewer ActiveX control DXFINPro51 (namespace DXFINPro51).
// Values are this stand-in's own; the names are the ones the code uses, grouped by what the
// code uses them for.
namespace DXFINPro51
{
    public enum ZoomFunctionEnum
    {
        // Window: ZoomInitiate/ZoomFeedback span a box and ZoomEnd zooms to it.
        zmZoomWindow = 0, VPF_ZOOM_NEU = 0,
        // Click zoom: OnTheSpotZoom zooms in (right button: out) around the clicked point.
        dxfZoomIn = 1, jgDxfZoomIn = 1, fcUnzoom = 1, ZoomZoomOut = 1, zmSwitch = 1, dxeZoomExtens = 1,
        // Pan: OnTheSpotZoom centres the view on the clicked point.
        VPF_PAN = 2,
        // Rubber band: ZoomInitiate/ZoomFeedback draw a line from the anchor; ZoomEnd removes it.
        dxfUnzoomAuto = 4, zmEndMove = 4, jgDxfZoomCrossBox = 4, fcZoomWindow = 4,
    }

    public enum MergeEnum { VISIBLE_LAYERS = 0 }
}
