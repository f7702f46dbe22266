Option Strict Off
Option Explicit On

''' <summary>
''' Settings and screen measures the whole program shares. generalParam reads and writes the
''' settings record (GeneralParameters, the class the setup wizard shares) in the current
''' project's .pr1: AppPath\prototype.pr1 while Main2 loads, the open project's after. The screen measures
''' are set once by GlobalFunctions.Init from the screen's DPI, before any window is made.
''' </summary>
Module GlobalParams
    Public generalParam As New GeneralParameters() With {.SettingsFile = Function() MODULE11.project & ".pr1"}

    ' Screen DPI (96 at 100 %), the font DPI the road panels test against 120, and the scale of
    ' the forms' designed sizes to the screen (1 at 96 DPI).
    Public DPI_Scale As Integer = 96
    Public DPI_Font As Integer = 96
    Public formScaleFactorW As Single = 1
    Public formScaleFactorH As Single = 1
    Public imageScalingSize As New System.Drawing.Size(16, 16)
    Public fontModeBox As System.Drawing.Font
    ' Docked panels: width of the right panes, height of the bottom panes, and the height of a
    ' pane's caption bar (ew_Load sets it from the docking font).
    Public panesRightWidth As Integer = 300
    Public panesBottomHeight As Integer = 250
    Public captionPanelHeight As Integer = 30

    ' Message form exchange: the caller sets gMessageFormFlag (GlobalEnums.MessageType) before
    ' showing MessageForm, which leaves the answer in gMessageFormReturnedValue
    ' (GlobalEnums.ReturneMessageType) and, for a save, the chosen CAD file format.
    Public gMessageFormFlag As Integer
    Public gMessageFormReturnedValue As Integer
    Public gMessageFormReadOnlyMode As Boolean
    Public gMessageFormAcadSaveAsFormat As Integer

    ' The CAD version asked for at start (the settings' acad14), passed on to the CAD control.
    Public acadLaunchVersion As Integer
    ' Page size of the frames maker (Options, General page).
    Public FramesMakerPageWidth As Single
    Public FramesMakerPageHeight As Single
    Public isPipesSectionsFormLoad As Boolean
    ' Number of layers that come from the prototype's Layers table.
    Public PrototypeLayersNum As Short
    ' AppVerEnum of the program's own edition (the other is the ZWCAD one).
    Public Const enuCC As Short = 0
End Module
