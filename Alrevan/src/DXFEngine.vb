Option Strict Off
Option Explicit On
Module DXFEngine

    Public DXFXMin As Single
    Public DXFYMin As Single
    Public MsgRes As Short
    Public txt As String
    Public caption As String
    Public CvtXErr As Short
    Public CvtYErr As Short
    Public Declare Function CreatePen Lib "gdi32" (ByVal nPenStyle As Integer, ByVal nWidth As Integer, ByVal crColor As Integer) As Integer
    ''' <summary>
    ''' The A entry points take ANSI strings, which matches the default ANSI string marshaling of
    ''' Declare. The count passed is Len of the text.
    ''' </summary>
    Public Declare Function GetTextExtentPoint32 Lib "gdi32" Alias "GetTextExtentPoint32A" (ByVal hdc As Integer, ByVal lpsz As String, ByVal cbString As Integer, ByRef lpSize As sizeDXF) As Integer
    Public Declare Function SelectObject Lib "gdi32" (ByVal hdc As Integer, ByVal hObject As Integer) As Integer
    Public Declare Function Arc1 Lib "gdi32" Alias "Arc" (ByVal hdc As Integer, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer) As Integer
    Public Declare Function DeleteObject Lib "gdi32" (ByVal hObject As Integer) As Integer
    Public Declare Function Ellipse Lib "gdi32" (ByVal hdc As Integer, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer) As Integer
    Public Declare Function SetPixel Lib "gdi32" (ByVal hdc As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal crColor As Integer) As Integer
    Public Declare Function MoveToEx Lib "gdi32" (ByVal hdc As Integer, ByVal X As Integer, ByVal Y As Integer, ByRef lpPoint As POINTAPI) As Integer
    Public Declare Function LineTo Lib "gdi32" (ByVal hdc As Integer, ByVal X As Integer, ByVal Y As Integer) As Integer
    Public Declare Function Polygon Lib "gdi32" (ByVal hdc As Integer, ByRef lpPoint As POINTAPI, ByVal nCount As Integer) As Integer
    Public Declare Function CreateSolidBrush Lib "gdi32" (ByVal crColor As Integer) As Integer
    Public Declare Function CreatePolygonRgn Lib "gdi32" (ByRef lpPoint As POINTAPI, ByVal nCount As Integer, ByVal nPolyFillMode As Integer) As Integer
    Public Declare Function FillRgn Lib "gdi32" (ByVal hdc As Integer, ByVal hRgn As Integer, ByVal hBrush As Integer) As Integer
    Public Declare Function CreateFont Lib "gdi32" Alias "CreateFontA" (ByVal h As Integer, ByVal w As Integer, ByVal e As Integer, ByVal O As Integer, ByVal p4 As Integer, ByVal i As Integer, ByVal u As Integer, ByVal s As Integer, ByVal c As Integer, ByVal op As Integer, ByVal cp As Integer, ByVal Q As Integer, ByVal PAF As Integer, ByVal f As String) As Integer
    Public Declare Function SetTextAlign Lib "gdi32" (ByVal hdc As Integer, ByVal wFlags As Integer) As Integer
    Public Declare Function SetTextColor Lib "gdi32" (ByVal hdc As Integer, ByVal crColor As Integer) As Integer
    Public Declare Function TextOut Lib "gdi32" Alias "TextOutA" (ByVal hdc As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal lpString As String, ByVal nCount As Integer) As Integer
    Public Declare Function PtInRegion Lib "gdi32" (ByVal hRgn As Integer, ByVal X As Integer, ByVal Y As Integer) As Integer
    Public Declare Function RectInRegion Lib "gdi32" (ByVal hRgn As Integer, ByRef lpRect As rect) As Integer
    Public Declare Function CreateRectRgn Lib "gdi32" (ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer) As Integer

    ''' <summary>
    ''' The layout matches the GDI SIZE struct, two 32-bit integers in the order cx, cy. Reordering
    ''' or retyping the fields would break GetTextExtentPoint32.
    ''' </summary>
    Public Structure sizeDXF
        Dim cx As Integer
        Dim cy As Integer
    End Structure

    Function DrawLine(ByRef dc As Integer, ByRef BndRect As rect, ByRef Linewidth As Integer, ByRef LineColor As Integer, ByRef Linetype As Integer)
        ' DrawLine draws a line using the MoveToEx API function on the point
        ' (BndRect.Left, BndRect.Top) and then drawing to the point (BndRect.Right, BndRect.Bottom) using
        ' the 'LineTo' API function
        ' dc  - the device context of surface to draw on
        ' BndRect - coordinates of the line
        ' LineWidth - line width
        ' lineColor - line color
        ' LineType
        '
        'HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY
        ' I/O     DATE   COMMENTS_________________________________________________VER.
        '                 rev. 4.0.0:
        '  2      990422 (rev. 5.0.0) added 'crColor' to parms and pen creation     5.1.0
        '  1      990202 .BAS file version:                                         4.0.0
        '                 Version number now reflects CAD.BAS version
        '              3  issue 3.09
        '              2  issue 3.08
        '              1  issue 3.07 initial release
        '
        '   12/02/99    recast w/Polyline eval      4.0.0
        '
        ' NOTES
        ' 04/03/99 Passing 'ByVal X as integer' cases everything shown as a decimal for some reason.
        '              Thus if the user input a value of 2.298, AutoCAD would register such.
        '              However, when the conversion was done, the DrawLine function would
        '              only see 2 and then do a conversion rounding down to zero
        '              Thus the problem:
        '              1) remove X as a parameter from the call
        '              2) declare a structure of type rect w/integer parms
        '              3) 'call by reference!'
        '
        ' LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS
        Dim lpPointAPI As POINTAPI
        Dim Ret As Integer
        Dim Ret2 As Integer
        Dim retval As Integer
        Dim hPen As Integer
        Dim holdPen As Integer
        Dim ecode As Short
        Dim errNum As Integer

        On Error GoTo error_handler
        ' The pen is selected into the dc for the line and the old pen is restored before
        ' DeleteObject. A GDI object still selected in a dc is not deleted.
        hPen = CreatePen(Linetype, Linewidth, LineColor)
        holdPen = SelectObject(dc, hPen)

        ' The last argument receives the dc's previous current position. It is not used afterward.
        Ret = MoveToEx(dc, BndRect.left_Renamed, BndRect.Top, lpPointAPI)
        Ret2 = LineTo(dc, BndRect.right_Renamed, BndRect.bottom)
        retval = SelectObject(dc, holdPen)
        Ret = DeleteObject(hPen)
        ' The result is the LineTo return, nonzero when drawn. The function has no declared type,
        ' so it returns Object, and the error path leaves it as Nothing.
        DrawLine = Ret2
        Exit Function

error_handler:
        ' The default cursor is restored before the error is shown, so a busy cursor is not left
        ' up while the message is shown. The function result stays at its default.
        Cursor.Current = System.Windows.Forms.Cursors.Default
        errNum = Err.Number
        ecode = DisplayError("DrawLine", "dxfengvb.BAS", ErrorToString, Err.Number)
        Exit Function
    End Function

    Function Initialize(ByRef DCHeight As Integer, ByRef LogXMin As Single, ByRef LogYMin As Single, ByRef scl As Single, ByRef ParentWnd As Integer) As Short
        '    Initialize Function
        '    DESCRIPTION
        '    This function initializes the logical extents of surface and display device
        '    through the sscale Module level variable
        '
        ' HISTORY HISTORY HISTORY HISTORY
        ' I/O     DATE     COMMENTS__________________________________________________VER.
        '                  rev. 10.0:
        '  3      070116   added GDI usage for 2009 compliance                       10.0.0.0
        '  2      000822   reformatted code                                          4.5.0
        '  1      990202   .BAS file version:                                        4.0.0
        '                  Version number now reflects CAD.BAS version
        '               8  issue 3.12
        '               6  issue 3.11
        '               5  issue 3.09
        '               4  issue 3.08
        '               3  issue 3.07
        '               2  issue 3.06
        '               1  initial version (issue 3.05)
        Dim ecode As Short
        Dim errNum As Integer

        On Error GoTo error_handler
        ' CvtX, CvtY and CvtTxtHt read these module values. Initialize must run, and run again
        ' whenever the view origin, scale or surface height changes, before any coordinate is
        ' converted.
        DXFXMin = LogXMin             ' assign logical dxf engine x min
        DXFYMin = LogYMin             ' Assign Logical Y Min
        gsScaler = scl                ' Assign Screen Scale Factor, in pix/ dxfunit
        gDrawingSurfaceHeight = DCHeight ' Assign DC Size
        glParent = ParentWnd
        ' Return value is 1 for (success)
        Return 1

' Only an error reaches here, and the result is left at 0. The normal path returns 1.
error_handler:
        Cursor.Current = System.Windows.Forms.Cursors.Default
        errNum = Err.Number
        ecode = DisplayError("Initialize", "dxfengvb.BAS", ErrorToString, Err.Number)
        Exit Function
    End Function
    ' ************************************************************************************
    ' Name: CvtX
    ' NOTES
    '    Variables should all be treated as SINGLE.  Longs were causing errors
    '    in which the value outputted was one greater than the value inputted.
    '    This caused a one 'pixel' difference in the AutoCAD drawing, otherwise.
    '    Due to no errors being shown, the value being saved was showing up on
    '    the screen.  When showing up on the drawing, it had the error.  Why this
    '    was occuring was not discovered.  However, treating the variables as singles
    '    fixed the error.

    Function CvtX(ByRef X As Single) As Integer
        'CvtX Function
        'DESCRIPTION
        ' CvtX(X) Will take user logical coordinate, right hand, lower left   second quadrent
        '
        ' HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY
        ' I/O     DATE     COMMENTS__________________________________________________VER.
        '                  rev. 10.0:
        '  1      070116   No Changes Caused by GDI                                   10.0.0.0
        '                  Version number now reflects CAD.BAS version
        '               4  issue 3.09
        '               3  issue 3.08
        '               1  initial version (issue 3.05)
        Dim ecode As Short
        Dim errNum As Integer

        ' Physical x is (X - DXFXMin) * gsScaler, rounded by CInt with halves to even. For
        ' example, X = 12.5, DXFXMin = 10 and scale 4 give 10. Points left of DXFXMin come out
        ' negative. An overflow is reported and returns 0.
        On Error GoTo error_handler
        ' do conversion pnt: Physical= Logical  - dxfxMin * Scale
        CvtX = CInt((X - DXFXMin) * gsScaler)
        Exit Function

error_handler:
        Cursor.Current = System.Windows.Forms.Cursors.Default
        errNum = Err.Number
        ecode = DisplayError("CvtX", "dxfengvb.BAS", ErrorToString, Err.Number)
        Exit Function
    End Function
    ' ************************************************************************************
    ' Name: CvtY
    ' ************************************************************************************
    ' NOTES
    ' Variables should all be treated as SINGLE.  Longs were causing errors
    ' in which the value outputted was one greater than the value inputted.
    ' This caused a one 'pixel' difference in the AutoCAD drawing, otherwise.
    ' Due to no errors being shown, the value being saved was showing up on
    ' the screen.  When showing up on the drawing, it had the error.  Why this
    ' was occuring was not discovered.  However, treating the variables as singles
    ' fixed the error.

    Function CvtY(ByRef Y As Single) As Integer
        'CvtY Function
        ' Description:
        'This function accepts a user logical Y coordinat and converts it to
        ' device units
        '
        ' HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY
        ' I/O     DATE     COMMENTS__________________________________________________VER.
        '  1      070116   No Changes Caused by GDI                                   10.0.0.0
        '                  rev. 4.5.0
        '                  Version number now reflects CAD.BAS version
        '               4  issue 3.09
        '               3  issue 3.08
        '               1  initial version(issue 3.05)
        Dim ecode As Short
        Dim errNum As Integer

        ' Screen y grows downward and drawing y grows upward, so the offset is subtracted from the
        ' surface height. For example, height 600, DXFYMin 0 and scale 10 turn Y = 5 into 600 - 50
        ' = 550. CInt rounds halves to even, and a result outside the Integer range raises an
        ' error, which returns 0.
        On Error GoTo error_handler
        ' Do conversion pnt: Physical = Height - (Logical - DY) * Scale
        CvtY = CInt(gDrawingSurfaceHeight - (Y - DXFYMin) * gsScaler)
        Exit Function

error_handler:
        Cursor.Current = System.Windows.Forms.Cursors.Default
        errNum = Err.Number
        ecode = DisplayError("CvtY", "dxfengvb.BAS", ErrorToString, Err.Number)
        Exit Function
    End Function
    ' ************************************************************************************
    ' Name: CalcTxtWidth
    '
    Function CalcTxtWidth(ByRef dc As Integer, ByRef Text As String) As Short
        'CalcTxtWidth Function
        'DESCRIPTION
        ' The procedure CalcTxtWidth calculates the width of the DXF string passed in its argument
        '
        'LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS
        '   Local      TYPE   DESCRIPTION
        '     Len      Integer  Length of text string
        '     Ret      integer  Return Code
        Dim size As sizeDXF
        Dim Len_Renamed As Integer
        Dim Ret As Integer
        Dim ecode As Short
        Dim errNum As Integer

        On Error GoTo error_handler
        Len_Renamed = Len(Text)

        ' GetTextExtentPoint32 puts the run length in cx and the line height in cy. Per the note
        ' below, this function returns cy. Conversion to Short raises an error above 32767, and
        ' that path returns 0.
        Ret = GetTextExtentPoint32(dc, Text, Len_Renamed, size)
        ' A DXF 'character' is treated as:
        '   x = size.cy
        '   y = size.cx
        CalcTxtWidth = size.cy
        Exit Function

error_handler:
        Cursor.Current = System.Windows.Forms.Cursors.Default
        errNum = Err.Number
        ecode = DisplayError("CalcTxtWidth", "dxfengvb.BAS", ErrorToString, Err.Number)
        Exit Function
    End Function
    ' ************************************************************************************
    ' Name: CalcTxtHeight

    Function CalcTxtHeight(ByRef dc As Integer, ByRef Text As String) As Short
        'CalcTxtHeight Function
        ' Description:
        ' The procedure CalcTxtHeight calculates the height of the DXF string passed in its argument
        ' %A% ARGUMENTS
        ' The procedure accepts:
        ' %TS%
        ' Parameter       : Type        Description
        ' Text            : The text to measure
        ' Dc              : The device context to insert text on
        ' %TE%
        ' LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS
        '   Local      TYPE   DESCRIPTION
        '     Len      Integer  Length of text string
        '     Ret      integer  Return Code
        Dim Size As sizeDXF
        Dim Len_Renamed As Integer
        Dim Ret As Integer
        Dim ecode As Short
        Dim errNum As Integer

        On Error GoTo error_handler
        Len_Renamed = Len(Text)
        ' This returns cx, the extent along the string, because of the swapped treatment described
        ' below. Measuring uses the font currently selected in dc.
        Ret = GetTextExtentPoint32(dc, Text, Len_Renamed, Size)
        ' A DXF 'character' is treated as:
        '  x  = size.cy
        '  y = size.cx
        CalcTxtHeight = Size.cx
        Exit Function

error_handler:
        Cursor.Current = System.Windows.Forms.Cursors.Default
        errNum = Err.Number
        ecode = DisplayError("CalcTxtHeight", "dxfengvb.BAS", ErrorToString, Err.Number)
        Exit Function
    End Function
    ' ************************************************************************************
    ' Name: CvtTxtHt
    ' ************************************************************************************
    Function CvtTxtHt(ByRef X As Single, ByRef FontScale As Single) As Integer
        '    CvtTxtHt Function
        'DESCRIPTION
        ' This function accepts the text height in DXF units and converts to pixels
        '
        ' HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY
        ' I/O     DATE     COMMENTS__________________________________________________VER.
        '  1      070116   No Changes Caused by GDI                                   10.0.0.0
        '                  rev. 4.5.0
        '                  Version number now reflects CAD.BAS version
        '               4  issue 3.09
        '               3  issue 3.08
        '               1  initial version(issue 3.05)
        Dim ecode As Short
        Dim errNum As Integer

        ' Pixel height is FontScale * X * gsScaler. For example, 2.5 units at FontScale 1 and 8
        ' pix/unit give 20. gsScaler comes from Initialize, so Initialize must run first.
        On Error GoTo error_handler
        ' Convert height to Screen units
        CvtTxtHt = CInt(FontScale * X * gsScaler)
        Exit Function

error_handler:
        Cursor.Current = System.Windows.Forms.Cursors.Default
        errNum = Err.Number
        ecode = DisplayError("CvtTxtHt", "dxfengvb.BAS", ErrorToString, Err.Number)
        Exit Function
    End Function
    ' ************************************************************************************
    ' Name: DrawArc
    ' ************************************************************************************
    Function DrawArc(ByRef dc As Integer, ByRef BBoxPts As rect, ByRef IntersecPts As rect, ByRef crColor As Integer, ByRef Linetype As Integer) As Short
        'DrawArc Function
        ' Description: This function draws an arc (an incomplete circle) by creating a pen
        ' and calling the Arc API
        'WARNING: Arc uses inverse y; bounding rects and intersection pts must be adjusted to vb invert y
        '
        'HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY
        ' I/O     DATE     COMMENTS__________________________________________________VER.
        '                  rev. 5.0:
        '  3              990422 'DrawArc' reconstituted
        '                 Function Name Changed from 'Draw3DArc' to 'DrawArc'
        '                 Calling variables modified
        '                 'crColor' inserted in xdefn to facilitate AutoCAD integration
        '  2              990329 ADS changes incorporated; see cadwin.bas
        '                 cw32     rev. 4.5:
        '                 Version rev. 4.5
        '                 separate version of DrawArc included;
        '                 this version uses pens and mask-bit
        '  1              990202 .BAS file version:                                         4.0.0
        '                 Version number now reflects CAD.BAS version
        '              7  issue 3.13
        '              6  issue 3.11
        '              5  issue 3.09
        '              2  issue 3.08
        '              1  initial version (issue 3.07)
        ' 00 04/04/96 - remove error
        Dim hPen As Integer
        Dim holdPen As Integer
        Dim Ret As Integer
        Dim Ret2 As Integer
        Dim retval As Integer
        Dim ecode As Short
        Dim errNum As Integer

        On Error GoTo error_handler
        ' The pen width is fixed at 1 pixel. Only the style and color come from the caller.
        hPen = CreatePen(Linetype, 1, crColor)
        holdPen = SelectObject(dc, hPen)

        ' The bounding box is passed as Left, Bottom, Right, Top, so callers must already hold the
        ' screen-upper edge in Bottom. IntersecPts follows the same swap: (left, bottom) sets the
        ' start radial and (right, top) the end radial. GDI draws from start to end in the dc's
        ' arc direction, counterclockwise by default.
        Ret = Arc1(dc, BBoxPts.left_Renamed, BBoxPts.bottom, BBoxPts.right_Renamed, BBoxPts.Top, IntersecPts.left_Renamed, IntersecPts.bottom, IntersecPts.right_Renamed, IntersecPts.Top)
        retval = SelectObject(dc, holdPen)
        Ret2 = DeleteObject(hPen)
        ' Arc returns nonzero when drawn. CShort keeps that as a Short flag for the caller.
        DrawArc = CShort(Ret)
        Exit Function

error_handler:
        Cursor.Current = System.Windows.Forms.Cursors.Default
        errNum = Err.Number
        ecode = DisplayError("DrawArc", "dxfengvb.BAS", ErrorToString, Err.Number)
        Exit Function
    End Function
    ' ****************************************************************************
    ' Name DrawEllipse

    Function DrawEllipse(ByRef dc As Integer, ByRef BBoxPts As rect, ByRef crColor As Integer, ByRef Linetype As Integer) As Short

        '    DrawEllipse Function
        ' DESCRIPTION:
        ' This function draws a circle by creating a pen and calling the Ellipse API
        ' 04/03 the DrawEllipse Function draws this item w/the inverted y
        '   DrawCircle uses this, also, diameter is assumed to be same height and width
        'NOTES:
        '   STEP 1 This code draws a circle w/o reference to a StartPT; the TempPt1 struct
        '       is not passed; the function creates a pen, does no locating/rotating of the circle
        '       to a standard X,Y,Z extrusion direction set of axis ;
        '       and uses an ellipse API
        '   STEP 2 Put a test on the two points using the Rect Structure: Left, top, right, bottom.
        '       The linewidth and dash patterns are self-defined here.
        ' 04/05/99
        '   BBoxPts.left -> bottom is left -> top
        '   BBoxPts.top -> bottom is left -> top ::
        '   BBoxPts.right -> top is left -> bottom and
        ' HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY HISTORY
        ' I/O     DATE     COMMENTS__________________________________________________VER.
        '                   rev. 5.0:
        '  3              990403 switched top and bottom access for BBoxPts
        '                   points here
        '                'crColor' inserted in xdef to facilitate AutoCAD integration
        '  2              990329 ADS changes incorporated; see cadwin.bas
        '                 cw32:
        '                 rev. 4.5:
        '                 Version rev. 4.5
        '                 separate version of DrawArc included;
        '                 this version uses pens and mask-bit
        '  1              990202 .BAS file version:                                         4.0.0
        '                 Version number now reflects CAD.BAS version
        '              4  issue 3.1
        '              3  issue 3.09
        '              2  issue 3.08
        '         1            initial version(issue 3.07)
        'Routine History: > 01
        '00               07/03/96   This function has a listed direction by X and Y
        ' but either seems to produce the same results
        ' The FIX WAS:
        '       BBoxPts.left -> bottom
        '       BBoxPts.top -> bottom
        '       BBoxPts.right -> top
        Dim hPen As Integer
        Dim holdPen As Integer
        Dim Ret As Integer
        Dim holdBrush As Integer
        Dim ecode As Short
        Dim errNum As Integer

        On Error GoTo error_handler
        ' The pen width is fixed at 1 pixel, as in DrawArc.
        hPen = CreatePen(Linetype, 1, crColor)
        holdPen = SelectObject(dc, hPen)

        ' The same Left, Bottom, Right, Top order as DrawArc is used here. Ellipse also fills the
        ' interior with whatever brush is currently selected in the dc.
        Ret = Ellipse(dc, BBoxPts.left_Renamed, BBoxPts.bottom, BBoxPts.right_Renamed, BBoxPts.Top)
        holdBrush = SelectObject(dc, holdPen)
        Ret = DeleteObject(hPen)
        ' -1 is VB True, used as the success flag. The error path returns 0.
        DrawEllipse = -1

        Exit Function

error_handler:
        Cursor.Current = System.Windows.Forms.Cursors.Default
        errNum = Err.Number
        ecode = DisplayError("DrawEllipse", "dxfengvb.BAS", ErrorToString, Err.Number)
        Exit Function
    End Function

    Function DrawPoint(ByRef dc As Integer, ByRef point As POINTAPI, ByRef crColor As Integer) As Short
        ' DrawPoint Function
        'DESCRIPTION
        ' The DrawPoint Function draws a dot using the SetPixel API function on memory
        '   device context
        ' dc - the device context of surface to draw on
        ' Point - pixel coordinates (x, y) in the logical
        ' units (inches, millimeters...)
        ' crColor - color of the dot
        '
        'NOTES
        'These pens are cleared out here after selection (see below)
        'One local pen was used to thin the lines of the point
        '
        'LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS
        '   Local      TYPE   DESCRIPTION
        '     Ret      integer  Return Code
        '     hPen     Integer  A handle to the pen in the dc
        '     holdPen  Integer  Old pen handle used to restore context
        Dim Ret As Integer
        Dim hPen As Integer
        Dim holdPen As Integer
        Dim retval As Integer
        Dim ecode As Short
        Dim errNum As Integer

        On Error GoTo error_handler

        hPen = CreatePen(1, 1, crColor)
        holdPen = SelectObject(dc, hPen)

        ' SetPixel takes the color directly. point is used as given, so it must already be in the
        ' dc's coordinates, for example from CvtX and CvtY.
        Ret = SetPixel(dc, point.X, point.Y, crColor)
        retval = SelectObject(dc, holdPen)
        Ret = DeleteObject(hPen)
        ' -1 is the success flag. The error path returns 0.
        DrawPoint = -1
        Exit Function


error_handler:
        Cursor.Current = System.Windows.Forms.Cursors.Default
        errNum = Err.Number
        ecode = DisplayError("DrawPoint", "dxfengvb.BAS", ErrorToString, Err.Number)
        Exit Function
    End Function
    ' ************************************************************************************
    ' Name: DrawSolid
    ' ************************************************************************************
    ' NOTES
    ' %TS% The following are parameter locals used in this function
    ' PA.x1
    ' PA.y1
    ' PA.x2
    ' PA.y2
    ' PA.x3
    ' PA.y3
    ' PA.x4
    ' PA.y4
    '
    'The DrawSolid function draws a 100 percent filled
    '   solid surface on the surface
    '
    'NOTES: The API 'Polygon' does the drawing of lines (pen)
    '           and the polygon region fill does the fill (brush).
    '
    ' LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS
    '   Local      TYPE   DESCRIPTION
    '     Ret      integer  Return Code
    '     Ret2     Integer  Return Code 2
    ' 1. polygon boundary is drawn using current dc pen
    ' 2. a brush is created, selected into the surface dc,
    '       filled and then deselected
    ' 3. brush is removed (deleted) when the fill is completed
    Function DrawSolid(ByRef dc As Integer, ByRef PA As IntelliCAD.Solid, ByRef crColor As Integer) As Short
        'DrawSolid Function
        'DESCRIPTION
        ' The DrawSolid function draws a 100 percent filled
        '   solid surface on the surface
        ' ***ANALYSIS OF THE POLYGON PROCEDURES***
        ' 1. DrawSolid array of the Solid Structure
        ' 2. polygon draws the boundary using current dc pen
        ' 3. brush created, selected into surface dc and removed
        ' 4. a polygon region is created from the same points
        ' 5. the region is filled using the brush
        '
        'LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS
        '   Local      TYPE   DESCRIPTION
        '     Ret      integer  Return Code
        '     hPen     Integer  A handle to the pen in the dc
        '     Ret2     Integer  Return Code 2
        Dim Ret As Integer
        Dim hPen As Integer
        Dim Ret2 As Integer
        Dim hBrush As Integer
        Dim Oldbrush As Integer
        Dim hRgn As Integer
        Dim ecode As Short
        Dim errNum As Integer
        ' Indices run 0 to 4. The points go in 1 to 4 and lpPoints(1) is passed with a count of 4,
        ' so index 0 is never set or read.
        Dim lpPoints(4) As POINTAPI

        On Error GoTo error_handler

        ' The points stay in the PA order x1..x4. Polygon closes the shape from the fourth point
        ' back to the first, so crossing orders give a bow-tie outline.
        lpPoints(1).X = PA.x1
        lpPoints(1).Y = PA.y1
        lpPoints(2).X = PA.x2
        lpPoints(2).Y = PA.y2
        lpPoints(3).X = PA.x3
        lpPoints(3).Y = PA.y3
        lpPoints(4).X = PA.x4
        lpPoints(4).Y = PA.y4
        ' The result is cleared first, so any raised error reports 0. Only a run that reaches the
        ' end returns -1.
        DrawSolid = 0

        '  Draw the outline using GDI polygon
        '  Paint the result with a brush that is created,
        '  selected into the DC, painted and selected out
        '   DeleteObject - deletes all mem allocated
        '       used on brushes, pens, and rgns
        '   Return Value -- Boolean
        '       Nonzero indicates that the object was deleted;
        '           zero indicates that the object is currently selected
        '           into a device context (dc); the object
        '           is not deleted
        Ret = Polygon(dc, lpPoints(1), 4)

        ' Polygon above outlines with the dc's current pen and fills with whichever brush the dc
        ' already held. hBrush is created only for the region fill that follows.
        hBrush = CreateSolidBrush(crColor)

        Oldbrush = SelectObject(dc, hBrush)
        ' Fill mode 1 is ALTERNATE. The region is built from the same four points, in the same
        ' order, as the outline drawn above.
        hRgn = CreatePolygonRgn(lpPoints(1), 4, 1)

        ' A zero handle means the region could not be made. The fill is then skipped, but the
        ' outline stays drawn and the function still returns -1.
        If hRgn Then
            Ret = FillRgn(dc, hRgn, hBrush)
        End If

        ' The region is only a fill shape and is never selected into the dc, so it can be deleted
        ' directly.
        Ret = DeleteObject(hRgn)
        Ret2 = SelectObject(dc, Oldbrush)

        ' SelectObject hands back the object it replaces, so Ret2 holds hBrush itself. The brush
        ' is deleted only after it has been swapped out of the dc.
        Ret = DeleteObject(Ret2)
        DrawSolid = -1
        Exit Function
error_handler:
        Cursor.Current = System.Windows.Forms.Cursors.Default
        errNum = Err.Number
        ecode = DisplayError("DrawSolid", "dxfengvb.BAS", ErrorToString, Err.Number)
        Exit Function
    End Function


    ' ---------------------------------------------------------------------------------------
    ' Function Name         : DrawText
    ' Version               : 10.2
    ' Updated               : 17-Jun-2013
    ' Purpose               : Draws a string of text on the specified output device.
    ' ---------------------------------------------------------------------------------------
    Function DrawText(ByRef dc As Integer, ByRef Text As String, ByRef CPX As Integer, ByRef CPY As Integer, ByRef size As Integer, ByRef LineAngle As Single, ByRef HorzAlign As Integer, ByRef crColor As Integer, ByRef FontName As String) As Short
        Dim VertAlign As Short
        Dim Len_Renamed As Short
        Dim holdAlign As Short
        Dim Ret As Integer
        Dim holdFont As Integer
        Dim hFont As Integer
        Dim angle As Integer
        Dim ecode As Short
        Dim errNum As Integer

        ' CInt rounds before multiplying, so the escapement has whole-degree steps. For example,
        ' 30.6 becomes 31, which becomes 310 tenths. The font's escapement is set from this, while
        ' its orientation is left at 0. A positive size asks CreateFont for that cell height, and
        ' a width of 0 lets GDI choose the width.
        On Error GoTo error_handler
        'Rotation angle in (tenths of degrees) -- vb is counter clockwise
        angle = 10 * CInt(LineAngle)
        '------ create the font with the specified width and height and attributes -------


        hFont = CreateFont(size, 0, angle, 0, 400, 0, 0, 0, 177, 6, 0, 2, 0, FontName)
        ' SelectObject returns the dc's previous font. That font is put back after TextOut, and
        ' the created font is deleted only once it is out of the dc.
        holdFont = SelectObject(dc, hFont)
        '------ translate horizontal and vertical alignment to a format GDI can interpret ----
        '----- horzAlign
        ' Determines the horizontal position of the text based on the anchor point (i.x, i.y)
        '   0       left              (x is some starting point to the left)
        '   1, 4    centered          (x is the center of the text)
        '   2       right justified   (x is the ending text x pos; text is to the left
        '                               for the duration of the text)
        ' The alignment flags are combined with 24 (baseline, update current position)

        if HorzAlign = 0 then VertAlign = 0
        if (HorzAlign = 1) or (HorzAlign = 4) Then VertAlign = 6
        if (HorzAlign = 2) Then   VertAlign = 2
        ' VertAlign starts at 0, so any HorzAlign other than 1, 2 or 4 falls back to left
        ' alignment. The flag is added on top of the horizontal value.
        VertAlign = 24 + VertAlign
        ' The alignment and text color set here remain on the dc after return. Only the font is
        ' restored.
        holdAlign = SetTextAlign(dc, VertAlign)
        Ret = SetTextColor(dc, crColor)

        ' The character count is held in a Short. Text longer than 32767 characters raises an
        ' error at this conversion.
        Len_Renamed = CShort(Len(Text))

        ' CPX and CPY are device coordinates. They mark the left, center or right end of the
        ' baseline, depending on HorzAlign.
        Ret = TextOut(dc, CPX, CPY, Text, Len_Renamed)
        hFont = SelectObject(dc, holdFont)
        Ret = DeleteObject(hFont)
        DrawText = -1
        Exit Function


error_handler:
        Cursor.Current = System.Windows.Forms.Cursors.Default
        errNum = Err.Number
        ecode = DisplayError("DrawText", "dxfengvb.BAS", ErrorToString, Err.Number)
        Exit Function


    End Function

    ' *************************************************************************************
    '   Name:   RotateRectNormal
    '   *************************************************************************************

    Function RotateRectNormal(ByRef Rect1 As LogRECT, ByRef angle As Single) As Short
        ' "rotate rect normal"
        ' Rotate coordinates normal to the init var x,y
        '
        'NOTES
        '       we are not even checking for 0. location first
        '
        '"Rotate rect normal" can best be expressed with the transformation matrix in the figure
        ' below:
        ' cos(A)   -sin(A)   0
        ' sin(A)    cos(A)   0
        ' 0            0      1
        '   LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS
        ' Local              : TYPE          PURPOSE
        '     fRadAng        : Single        Radian angle calc
        '     svReal         : Single        temp xfer var
        '     svImag         : Single        temp xfer var
        ' 00 04/01/96 - removed checks of ang=0 and location x,y=coords.x,y
        Dim fRadAng As Single '  radian angle
        Dim svReal As Single '   temp xfer var
        Dim svImag As Single '   temp xfer var
        Dim svReal2 As Single '  temp xfer var
        Dim svImag2 As Single '  temp xfer var
        Dim ecode As Short
        Dim errNum As Integer

        ' Both corners rotate about the origin (0,0), not about the rectangle's center. Positive
        ' angles turn counterclockwise in y-up coordinates. The degree conversion maps, for
        ' example, 45 to about 0.7854 rad.
        On Error GoTo error_handler
        ' convert degrees to radians
        fRadAng = CSng((angle * 2 * 3.14159265359) / 360)
        ' svReal for cos(theta) * p1.real - sin(theta) * p1.imaginary
        ' svImag for sin(theta) * p1.real  + cos(theta) * p1.imaginary
        ' pC rotation makes us do things in a real and imaginary sense here

        svReal = Rect1.left_Renamed  ' setup to rotation transform in rectangle
        svImag = Rect1.Top
        svReal2 = Rect1.right_Renamed
        svImag2 = Rect1.bottom
        ' The original corners are held in svReal and svImag because Top needs the old Left and
        ' bottom needs the old Right. Writing in place without them would rotate with half-updated
        ' values.
        Rect1.left_Renamed = CSng(svReal * Math.Cos(fRadAng) - svImag * Math.Sin(fRadAng))
        Rect1.Top = CSng(svReal * Math.Sin(fRadAng) + svImag * Math.Cos(fRadAng))
        Rect1.right_Renamed = CSng(svReal2 * Math.Cos(fRadAng) - svImag2 * Math.Sin(fRadAng))
        Rect1.bottom = CSng(svReal2 * Math.Sin(fRadAng) + svImag2 * Math.Cos(fRadAng))

        ' Returns 1 on success. The error path leaves the result at 0, and Rect1 may then be
        ' partly rotated.
        RotateRectNormal = 1

        Exit Function

error_handler:
        Cursor.Current = System.Windows.Forms.Cursors.Default
        errNum = Err.Number
        ecode = DisplayError("RotateRectNormal", "dxfengvb.BAS", ErrorToString, Err.Number)
        Exit Function
    End Function


    ' ************************************************************************************
    ' Name: RotatePointNormal

    Function RotatePointNormal(ByRef point1 As LogPOINT, ByVal angle As Single) As Short
        ' rotate a real/imag value with respect to phi and arc
        ' "real-imag" vector rotation normal to x,y
        '   LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS LOCALS
        ' Local              : TYPE          PURPOSE
        '     svReal         : Single        temp val per orgin
        '     svImag         : Single        temp val per y location
        Dim svReal As Single
        Dim svImag As Single
        Dim ecode As Short
        Dim errNum As Integer

        ' angle is ByVal, so converting it to radians here leaves the caller's degrees unchanged.
        ' point1 is ByRef and is rotated in place. For example, 90 degrees takes (2, 3) to about
        ' (-3, 2), and Single rounding leaves tiny residues instead of exact zeros.
        On Error GoTo error_handler
        ' convert degrees to radians
        angle = CSng((angle * 2 * 3.14159265359) / 360)
        ' svReal for cos(theta) * p1.real - sin(theta) * p1.imaginary
        ' svImag for sin(theta) * p1.real  + cos(theta) * p1.imaginary
        ' pC rotation makes us do things in a real and imaginary sense here
        svReal = point1.X  ' setup to rotation transform in rectangle
        svImag = point1.Y
        point1.X = CSng(svReal * Math.Cos(angle) - svImag * Math.Sin(angle))
        point1.Y = CSng(svReal * Math.Sin(angle) + svImag * Math.Cos(angle))
        RotatePointNormal = 1
        Exit Function

error_handler:
        Cursor.Current = System.Windows.Forms.Cursors.Default
        errNum = Err.Number
        ecode = DisplayError("RotatePointNormal", "dxfengvb.BAS", ErrorToString, Err.Number)
        Exit Function
    End Function

End Module
