Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
Module nDXFINVB

    '********************************************************
    '*
    '* DXF import.
    '* Entities are placed into arrays prior to drawing and
    '* redrawn from these arrays on every zoom.
    '* Blocks are written to temporary files and expanded
    '* when they are inserted.
    '*
    '*********************************************************

    '-------------------------------------------------------
    '
    ' ErrLog.bas
    '
    ' DESCRIPTION
    '   Common Error Logger
    ' REVISIONS
    '   8/1/95   Created
    '****************GLOBAL***************
    Public Const ngiErrorsOn As Boolean = True

    Public Function AddToErrorLog(ByRef err_Renamed As Integer, ByRef Message As String) As Short
        On Error GoTo Error_Renamed
        Dim LogFileNum As Short
        LogFileNum = FreeFile()

        FileOpen(LogFileNum, My.Application.Info.DirectoryPath & "\" & My.Application.Info.AssemblyName & ".LOG", OpenMode.Append)
        PrintLine(LogFileNum, "--------------------------")
        PrintLine(LogFileNum, Extensions.Format(CStr(Now), "dd/mm/yy  hh:mm") & vbTab & err_Renamed & vbTab & Message)
        FileClose(LogFileNum)

        AddToErrorLog = True
        Exit Function
Error_Renamed:
        'Can't call ShowErrorTrapMsg as this will cause a loop if opening the file fails
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        MsgBox(ErrorToString() & vbCrLf & "AddToErrorLog - ErrLog.bas", MsgBoxStyle.Information, My.Application.Info.ProductName & " Information Message")
        Exit Function
    End Function

    Public Function nDisplayError(ByRef ModuleName As String, ByRef FunctionName As String, ByRef ErrorMsg As String, ByRef err_Renamed As Integer) As Short
        On Error GoTo Error_Renamed

        Dim Param As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(Param)
        Dim ErrMsg As String
        Dim Retval, Retval2 As Short
        ErrMsg = ErrorMsg & "." & vbCrLf & vbCrLf
        ErrMsg = ErrMsg & convertstring("A problem has occurred in", Param.lang) & "   " & ModuleName & " - " & FunctionName & vbCrLf & vbCrLf
        MsgBox(ErrMsg & convertstring("This message has been copied to the log file.", Param.lang), MsgBoxStyle.Information, My.Application.Info.ProductName & " Information Message")
        Retval = AddToErrorLog(err_Renamed, ErrorMsg)
        My.Computer.Clipboard.SetText(ErrMsg & vbNewLine & ErrorMsg)

        Exit Function
Error_Renamed:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Retval2 = AddToErrorLog(err_Renamed, ErrorToString())
        Exit Function

    End Function

    Public Function AddPrintBorder(ByRef BndRect As rect, ByRef dc As Integer, ByRef TitleBlockHeight As Integer, ByRef TxtSize As Integer, ByVal title1 As String, ByVal title2 As String) As Short
        On Error GoTo lerror
        Dim Retval As Integer
        Dim bpen As Integer
        BndRect.left_Renamed = 0
        BndRect.Top = 0
        BndRect.right_Renamed = ngDrawingSurfaceWidth
        BndRect.bottom = 0
        Retval = DXFEngine.DrawLine(dc, BndRect, 8, 0, 0)
        BndRect.left_Renamed = ngDrawingSurfaceWidth
        BndRect.Top = 0
        BndRect.right_Renamed = ngDrawingSurfaceWidth
        BndRect.bottom = ngDrawingSurfaceHeight + (2 * TitleBlockHeight)
        Retval = DXFEngine.DrawLine(dc, BndRect, 8, 0, 0)
        BndRect.left_Renamed = 0
        BndRect.Top = ngDrawingSurfaceHeight + (2 * TitleBlockHeight)
        BndRect.right_Renamed = ngDrawingSurfaceWidth
        BndRect.bottom = ngDrawingSurfaceHeight + (2 * TitleBlockHeight)
        Retval = DXFEngine.DrawLine(dc, BndRect, 8, 0, 0)
        BndRect.left_Renamed = 0
        BndRect.Top = ngDrawingSurfaceHeight
        BndRect.right_Renamed = ngDrawingSurfaceWidth
        BndRect.bottom = ngDrawingSurfaceHeight
        Retval = DXFEngine.DrawLine(dc, BndRect, 8, 0, 0)

        BndRect.left_Renamed = 0
        BndRect.Top = 0
        BndRect.right_Renamed = 0
        BndRect.bottom = ngDrawingSurfaceHeight + (2 * TitleBlockHeight)
        Retval = DXFEngine.DrawLine(dc, BndRect, 8, 0, 0)

        bpen = 8
        Retval = DXFEngine.DrawText(dc, title1, bpen, BndRect.bottom - 20, TxtSize, 0, 0, 0, "Arial")
        If printframe = 2 Then
            Retval = DXFEngine.DrawText(dc, title2, bpen, BndRect.bottom - 80, TxtSize, 0, 0, 0, "Arial")
        End If
        AddPrintBorder = True
        Exit Function
lerror:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Dim Retval2 As Short
        Retval2 = nDisplayError("AddPrintBorder", "Dxfin275.BAS", ErrorToString(), Err.Number)
    End Function

    Public ngDebugOn As Object
    Public ntrace As Short

    Public nglParent As Integer
    Public nLN As Integer
    Public nInNum As Integer

    Public ngsScaler As Single
    Public ngDrawingSurfaceWidth As Integer
    Public ngDrawingSurfaceHeight As Integer
    Public ngDrawingSurfaceAspect As Single
    Public nDXFFileSize As Integer

    'Variables Used by Rendering Routines
    Public ngiLayerColorOverride As Integer

    Public nglBlockMode As Integer
    Public nCreateBlockFileNum As Integer
    Public ngDispAttribs As Integer

    Public ngPrintAllBlack As Integer

    Public gPrintTitle As String

    Public ngiBlockLayerID As Short

    Public ngiDXFDisplayed As Short

    Public ngiProcessingEntities As Object

    Public nextentsflag As Integer

    Public Structure nLineRecord
        Dim EndPts As nLogRECT
        Dim LayerID As Integer
        Dim EntityColor As Integer
        Dim Linetype As Integer
    End Structure

    Public Structure nPolyRecord
        Dim EndPts As nLogRECT
        Dim Linewidth As Single
        Dim LayerID As Integer
        Dim EntityColor As Integer
        Dim Bulge As Single
        Dim Linetype As Short
    End Structure

    Public Structure nLogRECT
        Dim left_Renamed As Single
        Dim Top As Single
        Dim right_Renamed As Single
        Dim bottom As Single
        Dim h1 As Single
        Dim h2 As Single
    End Structure

    '-----------------------------------------------------------------------------------------------------------------
    ' nDXFINVB.bas
    '
    ' DESCRIPTION
    '
    ' REVISIONS
    '   13/3/95   Created
    '****************GLOBAL***************
    Public nLineCount As Integer
    Public nPolyCount As Integer
    Public n1PolyCount As Integer
    Public n2PolyCount As Integer
    Public n3PolyCount As Integer
    Public nStringCount As Integer
    Public nCircleCount As Integer
    Public nSolidCount As Integer
    Public nPointCount As Integer
    Public nAttribCount As Integer
    Public nLayerCount As Integer
    Public nSeqID As Integer
    Public nFwdRefBlkCount As Integer
    Public nNL As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(2)

    'Sequence record for the sequential display
    Public nSequence() As SequenceRecord

    'Layer records
    Public nLayers() As LayerRecord

    ' New arrays
    Public nlines() As nLineRecord
    Public nPolynlines() As nPolyRecord
    Public n1Polynlines() As nPolyRecord         'For large DXF files
    Public n2Polynlines() As nPolyRecord
    Public n3Polynlines() As nPolyRecord
    Public nStrings() As StringRecord
    Public nCircles() As CircleRecord
    Public npoints() As PointRecord
    Public nSolids() As SolidRecord

    Public nBlocks() As BlockRecord
    Public nAttribs() As AttribRecord
    Public nFwdRefBlk() As FwdRefBlkRec
    Public nPA As IntelliCAD.Solid

    ' Useful constants
    Public ngInFileName As String
    Public nl As String
    Public nsBaseBlockName As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(50)

    Public ngExtents As LogRECT
    Public ngNewZoom As LogRECT

    Public nCircleBdy As LogRECT

    Public nhRgn As Integer
    Public nPhysVP As rect
    Public nBlockCount As Integer
    Public nPic1Scaler As Single

    Public ngPrevZoom(4) As LogRECT

    '-----------------------------------------------------------------------------------------------------------------
    ' nDXFINVB.bas
    '
    ' DESCRIPTION
    '
    ' REVISIONS
    '   13/3/95   Created

    Public Function BitFlag(ByVal value As Integer, ByRef Bit As Integer) As Short
        'Unforgivingly tricky function to do a bit flag for any
        'value between 1 and 255.
        'A value of 0 is considered to be false.

        On Error GoTo fault_report
        Dim j As Integer
        For j = 8 To 0 Step -1
            If value >= 2 ^ j Then
                value = value - 2 ^ j
                If value >= 0 And j = Bit Then
                    BitFlag = True : Exit Function
                End If
            End If
        Next j
        BitFlag = False
        Exit Function
fault_report:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Dim Retval2 As Short
        Retval2 = nDisplayError("BitFlag", "Dxfin275.BAS", ErrorToString(), Err.Number)
    End Function

    Public Sub CheckExtents(ByRef x1 As Object, ByRef y1 As Object, ByRef x2 As Object, ByRef y2 As Object)
        On Error GoTo lerror

        If x1 < ngExtents.left_Renamed Then ngExtents.left_Renamed = x1
        If x2 < ngExtents.left_Renamed Then ngExtents.left_Renamed = x2
        If x1 > ngExtents.right_Renamed Then ngExtents.right_Renamed = x1
        If x2 > ngExtents.right_Renamed Then ngExtents.right_Renamed = x2
        If y1 < ngExtents.bottom Then ngExtents.bottom = y1
        If y2 < ngExtents.bottom Then ngExtents.bottom = y2
        If y1 > ngExtents.Top Then ngExtents.Top = y1
        If y2 > ngExtents.Top Then ngExtents.Top = y2

        Exit Sub
lerror:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Dim Retval2 As Short
        Retval2 = nDisplayError("CheckExtents", "Dxfin275.BAS", ErrorToString(), Err.Number)
    End Sub

    Public Function DXF3DFace() As Integer
        'Create a structure to facilitate parsing
        Dim x1 As Single
        Dim y1 As Single

        Dim x2 As Single
        Dim y2 As Single

        Dim x3 As Single
        Dim y3 As Single

        Dim x4 As Single
        Dim y4 As Single

        Dim color As Integer
        Dim LayerID As Integer

        Dim linetype As Integer

        Dim FailType As Integer
        'Only line and 3Dpolylines can overflow their array space

        On Error GoTo fault_report
        On Error GoTo lerror

        If Not nLoadEntity() Then Exit Function
        LayerID = nSetLayerID(ENTITY(8))

        color = ColorMap(Val(ENTITY(62)))
        linetype = LineTypeMap(ENTITY(6))
        'Trouble is that some writers dont store i,j,k values
        'to give the 3D orientation (X,Y,Z or whatever the components are.)

        x1 = PortVal(ENTITY(10))
        y1 = PortVal(ENTITY(20))
        x2 = PortVal(ENTITY(11))
        y2 = PortVal(ENTITY(21))
        x3 = PortVal(ENTITY(12))
        y3 = PortVal(ENTITY(22))
        x4 = PortVal(ENTITY(13))
        y4 = PortVal(ENTITY(23))

        'Set Ngextents while the coordinates have not been sheared by blockmode
        If Not nextentsflag Then
            CheckExtents(x1, y1, x2, y2)
        End If
        If Not glBlockMode Then

            'At this stage the LayerID, linetype and color have been set
            FailType = 1
            nLineCount = nLineCount + 1
            nlines(nLineCount).EndPts.left_Renamed = x1
            nlines(nLineCount).EndPts.Top = y1

            nlines(nLineCount).EndPts.right_Renamed = x2
            nlines(nLineCount).EndPts.bottom = y2
            nlines(nLineCount).LayerID = LayerID
            nlines(nLineCount).EntityColor = color
            nlines(nLineCount).Linetype = linetype
            FailType = 0

            'Now write this to the sequence file so that we can display the entities
            'sequentially
            nSeqID = nSeqID + 1
            nSequence(nSeqID).EntityType = 1
            nSequence(nSeqID).EntityID = nLineCount

            FailType = 1
            nLineCount = nLineCount + 1
            nlines(nLineCount).EndPts.left_Renamed = x2
            nlines(nLineCount).EndPts.Top = y2

            nlines(nLineCount).EndPts.right_Renamed = x3
            nlines(nLineCount).EndPts.bottom = y3
            nlines(nLineCount).LayerID = LayerID
            nlines(nLineCount).EntityColor = color
            nlines(nLineCount).Linetype = linetype
            FailType = 0

            nSeqID = nSeqID + 1
            nSequence(nSeqID).EntityType = 1
            nSequence(nSeqID).EntityID = nLineCount

            FailType = 1
            nLineCount = nLineCount + 1
            nlines(nLineCount).EndPts.left_Renamed = x3
            nlines(nLineCount).EndPts.Top = y3

            nlines(nLineCount).EndPts.right_Renamed = x4
            nlines(nLineCount).EndPts.bottom = y4
            nlines(nLineCount).LayerID = LayerID
            nlines(nLineCount).EntityColor = color
            nlines(nLineCount).Linetype = linetype
            FailType = 0

            nSeqID = nSeqID + 1
            nSequence(nSeqID).EntityType = 1
            nSequence(nSeqID).EntityID = nLineCount

            FailType = 1
            nLineCount = nLineCount + 1
            nlines(nLineCount).EndPts.left_Renamed = x4
            nlines(nLineCount).EndPts.Top = y4

            nlines(nLineCount).EndPts.right_Renamed = x1
            nlines(nLineCount).EndPts.bottom = y1
            nlines(nLineCount).LayerID = LayerID
            nlines(nLineCount).EntityColor = color
            nlines(nLineCount).Linetype = linetype
            FailType = 0

            nSeqID = nSeqID + 1
            nSequence(nSeqID).EntityType = 1
            nSequence(nSeqID).EntityID = nLineCount

        Else
            x1 = x1 - nBlocks(nBlockCount).InsertPt.x
            x2 = x2 - nBlocks(nBlockCount).InsertPt.x
            x3 = x3 - nBlocks(nBlockCount).InsertPt.x
            x4 = x4 - nBlocks(nBlockCount).InsertPt.x
            y1 = y1 - nBlocks(nBlockCount).InsertPt.y
            y2 = y2 - nBlocks(nBlockCount).InsertPt.y
            y3 = y3 - nBlocks(nBlockCount).InsertPt.y
            y4 = y4 - nBlocks(nBlockCount).InsertPt.y

            WriteLine(nCreateBlockFileNum, CShort(1))
            WriteLine(nCreateBlockFileNum, x1, y1, x2, y2, color, LayerID, 1, linetype)
            WriteLine(nCreateBlockFileNum, CShort(1))
            WriteLine(nCreateBlockFileNum, x2, y2, x3, y3, color, LayerID, 1, linetype)
            WriteLine(nCreateBlockFileNum, CShort(1))
            WriteLine(nCreateBlockFileNum, x3, y3, x4, y4, color, LayerID, 1, linetype)
            WriteLine(nCreateBlockFileNum, CShort(1))
            WriteLine(nCreateBlockFileNum, x4, y4, x1, y1, color, LayerID, 1, linetype)

        End If

        DXF3DFace = True

        Exit Function
lerror:
        ' handling errors

        Select Case Err.Number     'setting the error handlers
            Case 9  ' this error handler applies in case the arrayspace is to small
                If FailType = 1 Then  'if maximum array space is exceeded during line processing
                    ReDim Preserve nlines(0 To nLineCount + 100)
                    Resume
                Else
                    If nExpandSeqArray() = 0 Then Exit Function    ' this re-dims the array space of the sequence
                    Resume
                End If

            Case Else

                MsgBox("Error " & Err.Number & " performing this action.  " & ErrorToString(Err.Number) & ".", MsgBoxStyle.Exclamation, "DXF3DFace Error Message")
                DXF3DFace = False : Exit Function
        End Select
        Exit Function

fault_report:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Dim Retval2 As Short
        Retval2 = nDisplayError("DXF3DFace", "Dxfin275.BAS", ErrorToString(), Err.Number)
    End Function

    Public Function DXFAttrib() As Integer
        'Unlike the dxftext, we will assume that this handles both dimension text and pure text

        On Error GoTo lerror
        Dim x1 As Single
        Dim y1 As Single
        Dim height As Single
        Dim txt As String
        Dim HorzAlign As Integer

        Dim color As Integer
        Dim LayerID As Integer

        Dim FontName As String
        Dim FontScale As Single

        Dim rotation As Single
        Dim x2, y2 As Single
        Dim FailType As Integer

        Dim retval As Integer

        retval = nLoadEntity()
        If Val(ENTITY(70)) = 0 Then
            LayerID = ngiBlockLayerID
            color = ColorMap(Val(ENTITY(62)))
            HorzAlign = PortVal(ENTITY(72))

            Select Case HorzAlign
                Case 0
                    x1 = PortVal(ENTITY(10)) : y1 = PortVal(ENTITY(20))
                Case 3, 5
                    x1 = PortVal(ENTITY(10)) : y1 = PortVal(ENTITY(20))
                Case 1, 2
                    x1 = PortVal(ENTITY(11)) : y1 = PortVal(ENTITY(21))
                Case 4
                    x1 = PortVal(ENTITY(11)) : y1 = PortVal(ENTITY(20))
            End Select

            height = PortVal(ENTITY(40))
            FontName = ENTITY(7)
            FontScale = 0
            FontNameMap(FontName, FontScale)
            txt = ENTITY(1)
            rotation = PortVal(ENTITY(50))
            If PortVal(ENTITY(11)) <> 0 And PortVal(ENTITY(21)) <> 0 And HorzAlign = 5 Then
                x2 = PortVal(ENTITY(11)) : y2 = PortVal(ENTITY(21))
                If (x2 - x1) <> 0 Then
                    rotation = 57.29577951307855 * Math.Atan((y2 - y1) / (x2 - x1))
                End If
            End If
            FailType = 7
            nAttribCount = nAttribCount + 1
            nAttribs(nAttribCount).BlockID = nBlockCount

            nAttribs(nAttribCount).LowLeftPt.x = x1
            nAttribs(nAttribCount).LowLeftPt.y = y1

            nAttribs(nAttribCount).txt = txt
            nAttribs(nAttribCount).height = height
            nAttribs(nAttribCount).HorzAlign = HorzAlign
            nAttribs(nAttribCount).LayerID = LayerID
            nAttribs(nAttribCount).EntityColor = color
            nAttribs(nAttribCount).Rotation = rotation
            nAttribs(nAttribCount).FontName = FontName
            nAttribs(nAttribCount).FontScale = FontScale
            FailType = 0

            nSeqID = nSeqID + 1
            nSequence(nSeqID).EntityType = 7
            nSequence(nSeqID).EntityID = nAttribCount
            If Not nextentsflag Then
                CheckExtents(x1, y1, x1, y1)
            End If
        End If

        DXFAttrib = True
        Exit Function

lerror:

        Select Case Err.Number     'setting the error handlers
            Case 9  ' this error handler applies in case the array is to small
                If FailType = 7 Then  'if maximum array space is exceeded during attribute processing
                    ReDim Preserve nAttribs(0 To nAttribCount + 10)
                    Resume
                Else
                    If nExpandSeqArray() = 0 Then Exit Function    ' this re-dims the array space of the sequence
                    Resume
                End If

            Case Else

                MsgBox("Error " & Err.Number & " performing this action.  " & ErrorToString(Err.Number) & ".", MsgBoxStyle.Exclamation, "DXFText Error Message at " & Extensions.Format(nSeqID, ""))
                DXFAttrib = False
                Exit Function
        End Select

    End Function

    Public Function DXFBlock() As Integer
        'Block commands are dealt with separately

        On Error GoTo lerror
        Dim Retval As Integer
        Dim xloc, yloc As Single
        Dim FileName As String
        Dim blockname As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(144)
        Dim TmpFileName As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(100)
        Static ax As Integer

        Retval = nLoadEntity()
        nsBaseBlockName.Value = ENTITY(2)
        xloc = PortVal(ENTITY(10)) : yloc = PortVal(ENTITY(20))

        ax = ax + 1
        FileName = ax & ".TMP"

        nBlockCount = nBlockCount + 1
        nBlocks(nBlockCount).InsertPt.x = xloc
        nBlocks(nBlockCount).InsertPt.y = yloc
        nBlocks(nBlockCount).blockname = Trim(nsBaseBlockName.Value)
        nBlocks(nBlockCount).TmpFileName = FileName

        nCreateBlockFileNum = FreeFile()
        FileOpen(nCreateBlockFileNum, FileName, OpenMode.Output)
        'set function variable to reflect that commands are heading into a block
        glBlockMode = True
        DXFBlock = True
        Exit Function
lerror:
        Select Case Err.Number     'setting the error handlers
            Case 9  ' this error handler applies in case the arraySpace is too small
                ReDim Preserve nBlocks(0 To nBlockCount + 5)
                Resume

            Case Else
                MsgBox("Error " & Err.Number & " performing this action.  " & ErrorToString(Err.Number) & ".", MsgBoxStyle.Exclamation, "DXFLine Error Message")
                DXFBlock = False
        End Select
    End Function

    Public Function DXFCircle() As Short
        'A circle is like a polyline

        Dim r As Integer
        Dim LayerID As Integer
        Dim x1, y1, radius, StartAngle, EndAngle As Single

        Dim FailType As Integer

        Dim color As Integer
        Dim linetype As Integer

        On Error GoTo fault_report
        On Error GoTo lerror

        r = nLoadEntity()

        linetype = LineTypeMap(ENTITY(6))
        LayerID = nSetLayerID(ENTITY(8))

        color = ColorMap(Val(ENTITY(62)))
        x1 = PortVal(ENTITY(10)) : y1 = PortVal(ENTITY(20)) : radius = PortVal(ENTITY(40))
        StartAngle = PortVal(ENTITY(50))
        'The angle StartAngle may be greater than 360 degrees, but windows won't 'land' on these
        'properly so we have to unwind all angles greater than 360 degrees
        If StartAngle >= 360 Then StartAngle = UnWindAngle(StartAngle)
        EndAngle = PortVal(ENTITY(51))
        If EndAngle >= 360 Then EndAngle = UnWindAngle(EndAngle)

        'Set Ngextents while the coordinates have not been sheared by blockmode
        If Not nextentsflag Then
            CheckExtents(x1 - radius, y1 - radius, x1 + radius, y1 + radius)
        End If
        If Not glBlockMode Then

            FailType = 4

            nCircleCount = nCircleCount + 1
            nCircles(nCircleCount).CentrePt.x = x1
            nCircles(nCircleCount).CentrePt.y = y1
            nCircles(nCircleCount).radius = radius
            nCircles(nCircleCount).StartAngle = StartAngle
            nCircles(nCircleCount).EndAngle = EndAngle
            nCircles(nCircleCount).LayerID = LayerID
            nCircles(nCircleCount).EntityColor = color
            nCircles(nCircleCount).Linetype = linetype

            FailType = 0

            'Now write this to the sequence file so that we can display the entities
            'sequentially
            nSeqID = nSeqID + 1
            nSequence(nSeqID).EntityType = 4
            nSequence(nSeqID).EntityID = nCircleCount
        Else
            x1 = x1 - nBlocks(nBlockCount).InsertPt.x
            y1 = y1 - nBlocks(nBlockCount).InsertPt.y
            WriteLine(nCreateBlockFileNum, CShort(4))
            WriteLine(nCreateBlockFileNum, x1, y1, radius, StartAngle, EndAngle, LayerID, color, linetype)
        End If
        DXFCircle = True

        Exit Function

lerror:

        Select Case Err.Number
            Case 9  ' error handler in case the array is too small
                If FailType = 4 Then  'if maximum array space is exceeded during array processing
                    ReDim Preserve nCircles(0 To nCircleCount + 10)
                    Resume
                Else
                    If nExpandSeqArray() = 0 Then Exit Function    ' this re-dims the array space of the sequence
                    Resume
                End If
            Case Else

                MsgBox("Error " & Err.Number & " performing this action.  " & ErrorToString(Err.Number) & ".", MsgBoxStyle.Exclamation, "DXFCircle Error Message")
                DXFCircle = False : Exit Function
        End Select

        Exit Function

fault_report:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Dim Retval2 As Short
        Retval2 = nDisplayError("DXFCircle", "Dxfin275.BAS", ErrorToString(), Err.Number)
    End Function

    Public Function DXFDimension() As Integer
        'Basically a dimension is composed of text, lines, circles and solids which are all lumped into a block entry
        'therefore the entities are read back from the temp file containing the block information.

        On Error GoTo lerror
        Dim Retval As Integer
        Dim x1, y1, x2, y2 As Single
        Dim x3, y3, x4, y4 As Single
        Dim blockname As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(144)
        Dim TmpFileName As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(100)
        Dim txt As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(60)
        Dim TxtParts(10) As String
        Dim DimBlockName As String
        Dim BlockFileNum As Integer
        Dim etype As Integer
        Dim FileName As String
        Dim blocknum As Integer
        Dim FoundBlock As Integer
        Dim DimFlags As Integer
        Dim x_offset As Double, y_offset As Double
        Dim DimLayerID As Integer
        Dim DimColor As Integer

        Dim color As Integer
        Dim LayerID As Integer
        Dim LineWeight As Integer
        Dim linetype As Integer

        Dim height As Single
        Dim rotation As Single
        Dim txtrotation As Single
        Dim HorzAlign As Integer
        Dim Underline As Integer
        Dim FontName As String
        Dim FontScale As Single
        Dim radius, StartAngle, EndAngle As Single
        Dim LineRect As LogRECT
        Dim p1, p2, p3, p4 As LogPOINT
        Dim FailType As Integer

        Retval = nLoadEntity()
        DimBlockName = ENTITY(2)
        DimColor = ColorMap(Val(ENTITY(62)))
        DimLayerID = nSetLayerID(ENTITY(8))

        x_offset = PortVal(ENTITY(12))
        y_offset = PortVal(ENTITY(22))
        DimFlags = PortVal(ENTITY(70))

        FoundBlock = False
        For blocknum = 1 To nBlockCount
            If Trim(New String(nBlocks(blocknum).blockname)) = DimBlockName Then
                FileName = New String(nBlocks(blocknum).TmpFileName)
                FoundBlock = True
                Exit For
            End If
        Next
        If FoundBlock = False Then
            DXFDimension = True
            Exit Function
        End If

        x_offset = x_offset - nBlocks(blocknum).InsertPt.x
        y_offset = y_offset - nBlocks(blocknum).InsertPt.y

        'Now open the file and read the commands

        BlockFileNum = FreeFile()
        FileOpen(BlockFileNum, FileName, OpenMode.Input)

        While Not EOF(BlockFileNum)
            'Read in the type of operation
            Input(BlockFileNum, etype)

            Select Case etype

                Case 1
                    'A line

                    Input(BlockFileNum, x1) : Input(BlockFileNum, y1)
                    Input(BlockFileNum, x2) : Input(BlockFileNum, y2)
                    Input(BlockFileNum, color) : Input(BlockFileNum, LayerID)
                    Input(BlockFileNum, LineWeight)
                    Input(BlockFileNum, linetype)
                    If LayerID = 1 Then LayerID = DimLayerID
                    If color = 0 Then color = DimColor
                    LineRect.left_Renamed = x1
                    LineRect.Top = y1
                    LineRect.right_Renamed = x2
                    LineRect.bottom = y2

                    FailType = 1
                    nLineCount = nLineCount + 1
                    nlines(nLineCount).EndPts.left_Renamed = LineRect.left_Renamed + x_offset
                    nlines(nLineCount).EndPts.Top = LineRect.Top + y_offset
                    nlines(nLineCount).EndPts.right_Renamed = LineRect.right_Renamed + x_offset
                    nlines(nLineCount).EndPts.bottom = LineRect.bottom + y_offset
                    nlines(nLineCount).LayerID = LayerID
                    nlines(nLineCount).EntityColor = color
                    nlines(nLineCount).Linetype = linetype

                    'Set Ngextents
                    If Not nextentsflag Then
                        CheckExtents(x_offset + x1, y_offset + y1, x_offset + x2, y_offset + y2)
                    End If

                    FailType = 0

                    'Now write this to the sequence file so that we can display the entities
                    'sequentially
                    nSeqID = nSeqID + 1
                    nSequence(nSeqID).EntityType = 1
                    nSequence(nSeqID).EntityID = nLineCount

                Case 3
                    'Text

                    Input(BlockFileNum, x1) : Input(BlockFileNum, y1)
                    Input(BlockFileNum, txt.Value)
                    Input(BlockFileNum, height)
                    Input(BlockFileNum, txtrotation)
                    Input(BlockFileNum, HorzAlign)
                    Input(BlockFileNum, Underline)
                    Input(BlockFileNum, LayerID)
                    Input(BlockFileNum, color)
                    Input(BlockFileNum, FontName)
                    Input(BlockFileNum, FontScale)
                    If LayerID = 1 Then LayerID = DimLayerID
                    If color = 0 Then color = DimColor
                    p1.x = x1
                    p1.y = y1

                    FailType = 3
                    nStringCount = nStringCount + 1
                    nStrings(nStringCount).LowLeftPt.x = p1.x + x_offset
                    nStrings(nStringCount).LowLeftPt.y = p1.y + y_offset
                    nStrings(nStringCount).txt = txt.Value
                    nStrings(nStringCount).height = height
                    nStrings(nStringCount).HorzAlign = HorzAlign
                    nStrings(nStringCount).LayerID = LayerID
                    nStrings(nStringCount).EntityColor = color
                    nStrings(nStringCount).Rotation = txtrotation + rotation
                    nStrings(nStringCount).FontName = FontName
                    nStrings(nStringCount).FontScale = FontScale
                    FailType = 0

                    nSeqID = nSeqID + 1
                    nSequence(nSeqID).EntityType = 3
                    nSequence(nSeqID).EntityID = nStringCount

                Case 4
                    'A circle

                    Input(BlockFileNum, x1) : Input(BlockFileNum, y1)
                    Input(BlockFileNum, radius)
                    Input(BlockFileNum, StartAngle) : Input(BlockFileNum, EndAngle)
                    Input(BlockFileNum, LayerID)
                    Input(BlockFileNum, color)
                    Input(BlockFileNum, linetype)
                    If LayerID = 1 Then LayerID = DimLayerID
                    If color = 0 Then color = DimColor
                    p1.x = x1
                    p1.y = y1

                    FailType = 4
                    nCircleCount = nCircleCount + 1
                    nCircles(nCircleCount).CentrePt.x = p1.x + x_offset
                    nCircles(nCircleCount).CentrePt.y = p1.y + y_offset
                    nCircles(nCircleCount).radius = radius
                    nCircles(nCircleCount).StartAngle = StartAngle + rotation
                    nCircles(nCircleCount).EndAngle = EndAngle + rotation
                    nCircles(nCircleCount).LayerID = LayerID
                    nCircles(nCircleCount).EntityColor = color
                    nCircles(nCircleCount).Linetype = linetype
                    FailType = 0

                    nSeqID = nSeqID + 1
                    nSequence(nSeqID).EntityID = nCircleCount
                    nSequence(nSeqID).EntityType = 4

                Case 5
                    'A solid

                    Input(BlockFileNum, x1) : Input(BlockFileNum, y1)
                    Input(BlockFileNum, x2) : Input(BlockFileNum, y2)
                    Input(BlockFileNum, x3) : Input(BlockFileNum, y3)
                    Input(BlockFileNum, x4) : Input(BlockFileNum, y4)
                    Input(BlockFileNum, LayerID)
                    Input(BlockFileNum, color)
                    If LayerID = 1 Then LayerID = DimLayerID
                    If color = 0 Then color = DimColor
                    p1.x = x1 : p1.y = y1
                    p2.x = x2 : p2.y = y2
                    p3.x = x3 : p3.y = y3
                    p4.x = x4 : p4.y = y4

                    FailType = 5
                    nSolidCount = nSolidCount + 1
                    nSolids(nSolidCount).x1 = p1.x + x_offset
                    nSolids(nSolidCount).y1 = p1.y + y_offset
                    nSolids(nSolidCount).x2 = p2.x + x_offset
                    nSolids(nSolidCount).y2 = p2.y + y_offset
                    nSolids(nSolidCount).x3 = p3.x + x_offset
                    nSolids(nSolidCount).y3 = p3.y + y_offset
                    nSolids(nSolidCount).x4 = p4.x + x_offset
                    nSolids(nSolidCount).y4 = p4.y + y_offset
                    nSolids(nSolidCount).LayerID = LayerID
                    nSolids(nSolidCount).EntityColor = color
                    FailType = 0

                    nSeqID = nSeqID + 1
                    nSequence(nSeqID).EntityType = 5
                    nSequence(nSeqID).EntityID = nSolidCount

                    'Set Ngextents
                    If Not nextentsflag Then
                        CheckExtents(x3, y3, x4, y4)
                    End If
                Case 2
                    'A polyline

                    Input(BlockFileNum, x1) : Input(BlockFileNum, y1)
                    Input(BlockFileNum, x2) : Input(BlockFileNum, y2)
                    Input(BlockFileNum, color) : Input(BlockFileNum, LayerID)
                    Input(BlockFileNum, LineWeight)
                    If LayerID = 1 Then LayerID = DimLayerID
                    If color = 0 Then color = DimColor

                    FailType = 2
                    nPolyCount = nPolyCount + 1
                    nPolynlines(nPolyCount).EndPts.left_Renamed = x1 + x_offset
                    nPolynlines(nPolyCount).EndPts.Top = y1 + y_offset
                    nPolynlines(nPolyCount).EndPts.right_Renamed = x2 + x_offset
                    nPolynlines(nPolyCount).EndPts.bottom = y2 + y_offset
                    nPolynlines(nPolyCount).LayerID = LayerID
                    nPolynlines(nPolyCount).EntityColor = color
                    nPolynlines(nPolyCount).Linewidth = LineWeight
                    FailType = 0

                    nSeqID = nSeqID + 1
                    nSequence(nSeqID).EntityType = 2
                    nSequence(nSeqID).EntityID = nPolyCount

                Case 6
                    'A point

                    Input(BlockFileNum, x1) : Input(BlockFileNum, y1)
                    Input(BlockFileNum, LayerID)
                    Input(BlockFileNum, color)
                    If LayerID = 1 Then LayerID = DimLayerID
                    If color = 0 Then color = DimColor

                    FailType = 6
                    nPointCount = nPointCount + 1
                    npoints(nPointCount).CentrePt.x = x1 + x_offset
                    npoints(nPointCount).CentrePt.y = y1 + y_offset
                    npoints(nPointCount).LayerID = LayerID
                    npoints(nPointCount).EntityColor = color
                    FailType = 0

                    nSeqID = nSeqID + 1
                    nSequence(nSeqID).EntityType = 6
                    nSequence(nSeqID).EntityID = nPointCount
            End Select
        End While
        FileClose(BlockFileNum)
        DXFDimension = True
        Exit Function

lerror:

        Select Case Err.Number     'setting the error handlers
            Case 9  ' this error handler applies in case the array is to small
                Select Case FailType
                    Case 0
                        If nExpandSeqArray() = 0 Then      ' this re-dims the array space of the sequence
                            DXFDimension = False : Exit Function
                        Else
                            Resume
                        End If

                    Case 1
                        'if maximum array space is exceeded during line processing
                        ReDim Preserve nlines(0 To nLineCount + 5)
                        Resume

                    Case 4
                        'if maximum array space is exceeded during circle processing
                        ReDim Preserve nCircles(0 To nCircleCount + 5)
                        Resume

                    Case 2
                        'if maximum array space is exceeded during polyline processing
                        ReDim Preserve nPolynlines(0 To nPolyCount + 5)
                        Resume

                    Case 6
                        'if maximum array space is exceeded during point processing
                        ReDim Preserve npoints(0 To nPointCount + 5)
                        Resume
                    Case 3
                        'if maximum array space is exceeded during text processing
                        ReDim Preserve nStrings(0 To nStringCount + 5)
                        Resume
                    Case 5
                        'if maximum array space is exceeded during solid processing
                        ReDim Preserve nSolids(0 To nSolidCount + 5)
                        Resume
                    Case Else
                        ReDim Preserve nBlocks(0 To nBlockCount + 5)
                        Resume

                End Select

            Case Else

                MsgBox("Error " & Err.Number & " performing this action.  " & ErrorToString(Err.Number) & ".", MsgBoxStyle.Exclamation, "DXFDimension Error Message")
                FileClose(BlockFileNum)
                DXFDimension = False : Exit Function
        End Select
    End Function

    Public Function DXFInsert(ByRef FwdRefBlkID As Integer) As Integer
        'Now set up the display for the block inserts
        'The block entities are expanded from the block's temp file

        On Error GoTo fault_report

        ' declare variables

        Dim Retval As Integer
        Dim RotRetval As Integer
        Dim lw As Integer
        Dim x1, y1, x2, y2 As Single
        Dim x3, y3, x4, y4 As Single
        Dim blockname As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(144)
        Dim TmpFileName As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(100)
        Dim txt As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(60)
        Dim TxtParts(10) As String
        Dim InsBlockName As String
        Dim LayerName As String
        Dim BlockFileNum As Integer
        Dim etype As Integer
        Dim FileName As String
        Dim blocknum As Integer
        Dim FoundFile As Integer
        Dim x_offset As Double, y_offset As Double

        Dim color As Integer
        Dim LayerID As Integer
        Dim linetype As Integer

        Dim height As Single
        Dim txtrotation As Single
        Dim HorzAlign As Integer
        Dim Underline As Integer
        Dim FontName As String
        Dim FontScale As Single
        Dim radius, StartAngle, EndAngle As Single
        Dim ang1, ang2 As Single
        Dim rotation As Single
        Dim ScaleX, ScaleY As Single
        Dim ScaledRect As LogRECT
        Dim p1, p2, p3, p4 As LogPOINT
        Dim FailType As Integer
        'Only line and 3Dpolylines can overflow their array space

        On Error GoTo lerror

        'If the FwdRefBlkID is not set to zero then it is calling itself from the forward reference queue

        If FwdRefBlkID = 0 Then

            Retval = nLoadEntity()
            InsBlockName = ENTITY(2)
            LayerName = ENTITY(8)
            ngiBlockLayerID = nSetLayerID(LayerName)
            x_offset = PortVal(ENTITY(10)) : y_offset = PortVal(ENTITY(20))

            'Scaling of the insert
            rotation = PortVal(ENTITY(50))
            ScaleX = PortVal(ENTITY(41))
            If ScaleX = 0 Then ScaleX = 1
            ScaleY = PortVal(ENTITY(42))
            If ScaleY = 0 Then ScaleY = 1

            FoundFile = False
            For blocknum = 1 To nBlockCount
                If Trim(New String(nBlocks(blocknum).blockname)) = InsBlockName Then
                    FileName = New String(nBlocks(blocknum).TmpFileName)
                    FoundFile = True
                    Exit For
                End If
            Next blocknum

            If Not FoundFile Then
                'The block is not defined yet: queue it as a forward reference
                nFwdRefBlkCount = nFwdRefBlkCount + 1
                ReDim Preserve nFwdRefBlk(0 To nFwdRefBlkCount)
                nFwdRefBlk(nFwdRefBlkCount).HostBlockName = nBlocks(nBlockCount).TmpFileName
                nFwdRefBlk(nFwdRefBlkCount).InsertBlockName = InsBlockName
                nFwdRefBlk(nFwdRefBlkCount).BlockLayerID = ngiBlockLayerID
                If glBlockMode Then
                    x_offset = x_offset - nBlocks(nBlockCount).InsertPt.x
                    y_offset = y_offset - nBlocks(nBlockCount).InsertPt.y
                End If
                nFwdRefBlk(nFwdRefBlkCount).XOffSet = x_offset
                nFwdRefBlk(nFwdRefBlkCount).YOffSet = y_offset
                nFwdRefBlk(nFwdRefBlkCount).Rotation = rotation
                nFwdRefBlk(nFwdRefBlkCount).XScale = ScaleX
                nFwdRefBlk(nFwdRefBlkCount).YScale = ScaleY
                DXFInsert = True
                Exit Function
            End If

            If glBlockMode Then
                x_offset = x_offset - nBlocks(nBlockCount).InsertPt.x
                y_offset = y_offset - nBlocks(nBlockCount).InsertPt.y
            End If
        Else
            'The block is sitting in the queue, so it is called during
            'the search for forward references.
            'The global state of the reference is restored and the host block file
            'is opened to append the expanded entities
            FileName = Trim(New String(nFwdRefBlk(FwdRefBlkID).HostBlockName))
            nCreateBlockFileNum = FreeFile()
            FileOpen(nCreateBlockFileNum, FileName, OpenMode.Append)

            InsBlockName = Trim(New String(nFwdRefBlk(FwdRefBlkID).InsertBlockName))
            ngiBlockLayerID = CShort(nFwdRefBlk(FwdRefBlkID).BlockLayerID)
            x_offset = nFwdRefBlk(FwdRefBlkID).XOffSet
            y_offset = nFwdRefBlk(FwdRefBlkID).YOffSet
            rotation = nFwdRefBlk(FwdRefBlkID).Rotation
            ScaleX = nFwdRefBlk(FwdRefBlkID).XScale
            ScaleY = nFwdRefBlk(FwdRefBlkID).YScale

            FoundFile = False
            For blocknum = 1 To nBlockCount
                If Trim(New String(nBlocks(blocknum).blockname)) = InsBlockName Then
                    FileName = New String(nBlocks(blocknum).TmpFileName)
                    FoundFile = True
                    Exit For
                End If
            Next

            If Not FoundFile Then
                FileClose(nCreateBlockFileNum)
                DXFInsert = True
                Exit Function
            End If

            glBlockMode = True
        End If

        BlockFileNum = FreeFile()
        FileOpen(BlockFileNum, FileName, OpenMode.Input)

        While Not EOF(BlockFileNum)
            'Read in the type of operation
            Input(BlockFileNum, etype)
            Select Case etype

                Case 2
                    'A polyline
                    Input(BlockFileNum, x1) : Input(BlockFileNum, y1)
                    Input(BlockFileNum, x2) : Input(BlockFileNum, y2)
                    Input(BlockFileNum, color) : Input(BlockFileNum, LayerID)
                    Input(BlockFileNum, lw)
                    If LayerID = 1 Then LayerID = ngiBlockLayerID

                    'Resize the entity according to the scale factors
                    ScaledRect.left_Renamed = ScaleX * x1
                    ScaledRect.Top = ScaleY * y1
                    ScaledRect.right_Renamed = ScaleX * x2
                    ScaledRect.bottom = ScaleY * y2

                    'Perform the rotation
                    If rotation <> 0 Then RotRetval = DXFEngine.RotateRectNormal(ScaledRect, rotation)

                    'Now move both endpoints by the insert offset
                    x1 = ScaledRect.left_Renamed + x_offset
                    y1 = ScaledRect.Top + y_offset
                    x2 = ScaledRect.right_Renamed + x_offset
                    y2 = ScaledRect.bottom + y_offset

                    If Not glBlockMode Then
                        FailType = 2
                        nPolyCount = nPolyCount + 1

                        nPolynlines(nPolyCount).EndPts.left_Renamed = x1
                        nPolynlines(nPolyCount).EndPts.Top = y1

                        nPolynlines(nPolyCount).EndPts.right_Renamed = x2
                        nPolynlines(nPolyCount).EndPts.bottom = y2
                        nPolynlines(nPolyCount).LayerID = LayerID
                        nPolynlines(nPolyCount).EntityColor = color
                        nPolynlines(nPolyCount).Linewidth = lw

                        'Set Ngextents
                        If Not nextentsflag Then
                            CheckExtents(x1, y1, x2, y2)
                        End If

                        FailType = 0

                        'Now write this to the sequence file so that we can display the entities
                        'sequentially
                        nSeqID = nSeqID + 1
                        nSequence(nSeqID).EntityType = 2
                        nSequence(nSeqID).EntityID = nPolyCount
                    Else
                        WriteLine(nCreateBlockFileNum, CShort(2))
                        WriteLine(nCreateBlockFileNum, x1, y1, x2, y2, color, LayerID, lw)
                    End If

                Case 1
                    'A line

                    Input(BlockFileNum, x1) : Input(BlockFileNum, y1)
                    Input(BlockFileNum, x2) : Input(BlockFileNum, y2)
                    Input(BlockFileNum, color) : Input(BlockFileNum, LayerID)
                    Input(BlockFileNum, lw)
                    Input(BlockFileNum, linetype)
                    If LayerID = 1 Then LayerID = ngiBlockLayerID

                    ScaledRect.left_Renamed = ScaleX * x1
                    ScaledRect.Top = ScaleY * y1
                    ScaledRect.right_Renamed = ScaleX * x2
                    ScaledRect.bottom = ScaleY * y2
                    If rotation <> 0 Then RotRetval = DXFEngine.RotateRectNormal(ScaledRect, rotation)
                    x1 = ScaledRect.left_Renamed + x_offset
                    y1 = ScaledRect.Top + y_offset
                    x2 = ScaledRect.right_Renamed + x_offset
                    y2 = ScaledRect.bottom + y_offset

                    If Not glBlockMode Then
                        'At this stage the LayerID, linetype and color have been set
                        FailType = 1
                        nLineCount = nLineCount + 1
                        nlines(nLineCount).EndPts.left_Renamed = x1
                        nlines(nLineCount).EndPts.Top = y1

                        nlines(nLineCount).EndPts.right_Renamed = x2
                        nlines(nLineCount).EndPts.bottom = y2
                        nlines(nLineCount).LayerID = LayerID
                        nlines(nLineCount).EntityColor = color
                        nlines(nLineCount).Linetype = linetype

                        'Set Ngextents
                        If Not nextentsflag Then
                            CheckExtents(x1, y1, x2, y2)
                        End If

                        FailType = 0

                        nSeqID = nSeqID + 1
                        nSequence(nSeqID).EntityType = 1
                        nSequence(nSeqID).EntityID = nLineCount
                    Else
                        WriteLine(nCreateBlockFileNum, CShort(1))
                        WriteLine(nCreateBlockFileNum, x1, y1, x2, y2, color, LayerID, 1, linetype)
                    End If
                Case 3
                    'Text

                    Input(BlockFileNum, x1) : Input(BlockFileNum, y1)
                    Input(BlockFileNum, txt.Value)
                    Input(BlockFileNum, height)
                    Input(BlockFileNum, txtrotation)
                    Input(BlockFileNum, HorzAlign)
                    Input(BlockFileNum, Underline)
                    Input(BlockFileNum, LayerID)
                    Input(BlockFileNum, color)
                    Input(BlockFileNum, FontName)
                    Input(BlockFileNum, FontScale)

                    If LayerID = 1 Then LayerID = ngiBlockLayerID

                    'scale the point relative to the block origin
                    p1.x = ScaleX * x1
                    p1.y = ScaleY * y1

                    'Set the scaling relative to one scale only.
                    height = height * ScaleX

                    If rotation <> 0 Then
                        RotRetval = DXFEngine.RotatePointNormal(p1, rotation)
                    End If

                    'Add offsets to scaled values.
                    x1 = p1.x + x_offset
                    y1 = p1.y + y_offset

                    If Not glBlockMode Then
                        FailType = 3
                        nStringCount = nStringCount + 1
                        nStrings(nStringCount).LowLeftPt.x = x1
                        nStrings(nStringCount).LowLeftPt.y = y1
                        nStrings(nStringCount).txt = txt.Value
                        nStrings(nStringCount).height = height
                        nStrings(nStringCount).HorzAlign = HorzAlign
                        nStrings(nStringCount).Underline = Underline
                        nStrings(nStringCount).LayerID = LayerID
                        nStrings(nStringCount).EntityColor = color
                        nStrings(nStringCount).Rotation = txtrotation + rotation
                        nStrings(nStringCount).FontName = FontName
                        nStrings(nStringCount).FontScale = FontScale
                        FailType = 0

                        nSeqID = nSeqID + 1
                        nSequence(nSeqID).EntityType = 3
                        nSequence(nSeqID).EntityID = nStringCount
                    Else
                        WriteLine(nCreateBlockFileNum, CShort(3))
                        WriteLine(nCreateBlockFileNum, x1, y1, txt.Value, height, txtrotation + rotation, HorzAlign, Underline, LayerID, color, FontName, FontScale)
                    End If
                Case 4
                    'A circle

                    Input(BlockFileNum, x1) : Input(BlockFileNum, y1)
                    Input(BlockFileNum, radius)
                    Input(BlockFileNum, StartAngle) : Input(BlockFileNum, EndAngle)
                    Input(BlockFileNum, LayerID)
                    Input(BlockFileNum, color)
                    Input(BlockFileNum, linetype)

                    If LayerID = 1 Then LayerID = ngiBlockLayerID

                    p1.x = ScaleX * x1
                    p1.y = ScaleY * y1

                    'Rotate the centre point
                    If rotation <> 0 Then
                        RotRetval = DXFEngine.RotatePointNormal(p1, rotation)
                    End If

                    x1 = p1.x + x_offset : y1 = p1.y + y_offset
                    radius = Math.Abs(ScaleX) * radius

                    If ScaleX < 0 Then
                        ang1 = 180 - StartAngle
                        ang2 = 180 - EndAngle
                        EndAngle = ang1
                        StartAngle = ang2
                    End If

                    If ScaleY < 0 Then
                        ang1 = -StartAngle
                        ang2 = -EndAngle
                        EndAngle = ang1
                        StartAngle = ang2
                    End If

                    'And finally offset the angles by the insert rotation
                    StartAngle = StartAngle + rotation
                    EndAngle = EndAngle + rotation

                    If Not glBlockMode Then
                        FailType = 4

                        nCircleCount = nCircleCount + 1
                        nCircles(nCircleCount).CentrePt.x = x1
                        nCircles(nCircleCount).CentrePt.y = y1
                        nCircles(nCircleCount).radius = radius
                        nCircles(nCircleCount).StartAngle = StartAngle
                        nCircles(nCircleCount).EndAngle = EndAngle
                        nCircles(nCircleCount).LayerID = LayerID
                        nCircles(nCircleCount).EntityColor = color
                        nCircles(nCircleCount).Linetype = linetype

                        FailType = 0

                        nSeqID = nSeqID + 1
                        nSequence(nSeqID).EntityID = nCircleCount
                        nSequence(nSeqID).EntityType = 4
                    Else
                        WriteLine(nCreateBlockFileNum, CShort(4))
                        WriteLine(nCreateBlockFileNum, x1, y1, radius, StartAngle, EndAngle, LayerID, color, linetype)
                    End If

                Case 6
                    'A point

                    Input(BlockFileNum, x1) : Input(BlockFileNum, y1)
                    Input(BlockFileNum, LayerID)
                    Input(BlockFileNum, color)
                    If LayerID = 1 Then LayerID = ngiBlockLayerID

                    p1.x = ScaleX * x1
                    p1.y = ScaleY * y1

                    If rotation <> 0 Then
                        RotRetval = DXFEngine.RotatePointNormal(p1, rotation)
                    End If

                    x1 = p1.x + x_offset : y1 = p1.y + y_offset

                    If Not glBlockMode Then
                        FailType = 6
                        nPointCount = nPointCount + 1
                        npoints(nPointCount).CentrePt.x = x1
                        npoints(nPointCount).CentrePt.y = y1
                        npoints(nPointCount).LayerID = LayerID
                        npoints(nPointCount).EntityColor = color
                        FailType = 0

                        nSeqID = nSeqID + 1
                        nSequence(nSeqID).EntityType = 6
                        nSequence(nSeqID).EntityID = nPointCount
                    Else
                        WriteLine(nCreateBlockFileNum, CShort(6))
                        WriteLine(nCreateBlockFileNum, x1, y1, LayerID, color)
                    End If
                Case 5
                    'A solid
                    Input(BlockFileNum, x1) : Input(BlockFileNum, y1)
                    Input(BlockFileNum, x2) : Input(BlockFileNum, y2)
                    Input(BlockFileNum, x3) : Input(BlockFileNum, y3)
                    Input(BlockFileNum, x4) : Input(BlockFileNum, y4)
                    Input(BlockFileNum, LayerID)
                    Input(BlockFileNum, color)
                    If LayerID = 1 Then LayerID = ngiBlockLayerID

                    'First adjust to scale factors
                    p1.x = ScaleX * x1
                    p1.y = ScaleY * y1
                    p2.x = ScaleX * x2
                    p2.y = ScaleY * y2
                    p3.x = ScaleX * x3
                    p3.y = ScaleY * y3
                    p4.x = ScaleX * x4
                    p4.y = ScaleY * y4

                    'then rotate
                    If rotation <> 0 Then
                        RotRetval = DXFEngine.RotatePointNormal(p1, rotation)
                        RotRetval = DXFEngine.RotatePointNormal(p2, rotation)
                        RotRetval = DXFEngine.RotatePointNormal(p3, rotation)
                        RotRetval = DXFEngine.RotatePointNormal(p4, rotation)
                    End If

                    x1 = p1.x + x_offset : y1 = p1.y + y_offset
                    x2 = p2.x + x_offset : y2 = p2.y + y_offset
                    x3 = p3.x + x_offset : y3 = p3.y + y_offset
                    x4 = p4.x + x_offset : y4 = p4.y + y_offset

                    If Not glBlockMode Then
                        FailType = 5
                        nSolidCount = nSolidCount + 1
                        nSolids(nSolidCount).x1 = x1
                        nSolids(nSolidCount).y1 = y1
                        nSolids(nSolidCount).x2 = x2
                        nSolids(nSolidCount).y2 = y2
                        nSolids(nSolidCount).x3 = x3
                        nSolids(nSolidCount).y3 = y3
                        nSolids(nSolidCount).x4 = x4
                        nSolids(nSolidCount).y4 = y4
                        nSolids(nSolidCount).LayerID = LayerID
                        nSolids(nSolidCount).EntityColor = color
                        FailType = 0

                        nSeqID = nSeqID + 1
                        nSequence(nSeqID).EntityType = 5
                        nSequence(nSeqID).EntityID = nSolidCount

                        'Set Ngextents
                        If Not nextentsflag Then
                            CheckExtents(x3, y3, x4, y4)
                        End If
                    Else
                        WriteLine(nCreateBlockFileNum, CShort(5))
                        WriteLine(nCreateBlockFileNum, x1, y1, x2, y2, x3, y3, x4, y4, LayerID, color)
                    End If
            End Select

        End While

        'Now close off the block file and go back to reading the dxf file
        If Not FwdRefBlkID = 0 Then
            glBlockMode = False
            FileClose(nCreateBlockFileNum)
        End If
        FileClose(BlockFileNum)
        DXFInsert = True
        Exit Function

lerror:

        Select Case Err.Number     'setting the error handlers
            Case 9  ' this error handler applies in case the array is to small
                Select Case FailType
                    Case 0
                        If nExpandSeqArray() = 0 Then      ' this re-dims the array space of the sequence
                            DXFInsert = False : Exit Function
                        Else
                            Resume
                        End If

                    Case 1
                        'if maximum array space is exceeded during line processing
                        ReDim Preserve nlines(0 To nLineCount + 5)
                        Resume

                    Case 4
                        'if maximum array space is exceeded during circle processing
                        ReDim Preserve nCircles(0 To nCircleCount + 5)
                        Resume

                    Case 2
                        'if maximum array space is exceeded during polyline processing
                        ReDim Preserve nPolynlines(0 To nPolyCount + 5)
                        Resume

                    Case 6
                        'if maximum array space is exceeded during point processing
                        ReDim Preserve npoints(0 To nPointCount + 5)
                        Resume
                    Case 3
                        'if maximum array space is exceeded during text processing
                        ReDim Preserve nStrings(0 To nStringCount + 5)
                        Resume
                    Case 5
                        'if maximum array space is exceeded during solid processing
                        ReDim Preserve nSolids(0 To nSolidCount + 5)
                        Resume

                    Case Else
                        ReDim Preserve nBlocks(0 To nBlockCount + 5)
                        Resume
                End Select

            Case Else         ' for all other error-situations:

                MsgBox("Error " & Err.Number & " performing this action.  " & ErrorToString(Err.Number) & ".", MsgBoxStyle.Exclamation, "DXFInsert Error Message")
                FileClose(BlockFileNum)
                DXFInsert = False : Exit Function
        End Select
        Exit Function

fault_report:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Dim Retval2 As Short
        Retval2 = nDisplayError("DXFInsert", "Dxfin275.BAS", ErrorToString(), Err.Number)
    End Function

    Public Function DXFLayers() As Integer
        Dim r As Integer
        On Error GoTo fault_report
        On Error GoTo lerror
        r = nLoadEntity()
        nLayerCount = nLayerCount + 1

        nLayers(nLayerCount).LayerName = ENTITY(2)
        nLayers(nLayerCount).layercolor = ColorMap(Val(ENTITY(62)))
        If nLayers(nLayerCount).layercolor < 0 Then
            nLayers(nLayerCount).layeron = False
        Else
            nLayers(nLayerCount).layeron = Not BitFlag(PortVal(ENTITY(70)), 0) ' Bit zero is the frozen bit
        End If
        DXFLayers = True
        Exit Function

lerror:
        Select Case Err.Number     'setting the error handlers
            Case 9  ' this error handler applies in case the array space is too small
                ReDim Preserve nLayers(0 To nLayerCount + 1)
                Resume

            Case Else

                MsgBox("Error " & Err.Number & " performing this action.  " & ErrorToString(Err.Number) & ".", MsgBoxStyle.Exclamation, "Read Layer Error Message")
                DXFLayers = False : Exit Function
        End Select
        Exit Function

fault_report:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Dim Retval2 As Short
        Retval2 = nDisplayError("DXFLayers", "Dxfin275.BAS", ErrorToString(), Err.Number)
    End Function

    Public Function DXFLine() As Integer
        'Create a structure to facilitate parsing
        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim z1, z2 As Single
        Dim color As Integer
        Dim LayerID As Integer

        Dim linetype As Integer

        Dim FailType As Integer
        'Only line and 3Dpolylines can overflow their array space

        On Error GoTo fault_report
        On Error GoTo lerror

        If Not nLoadEntity() Then Exit Function
        LayerID = nSetLayerID(ENTITY(8))

        color = ColorMap(Val(ENTITY(62)))
        linetype = LineTypeMap(ENTITY(6))

        x1 = PortVal(ENTITY(10))
        y1 = PortVal(ENTITY(20))
        z1 = PortVal(ENTITY(30))
        x2 = PortVal(ENTITY(11))
        y2 = PortVal(ENTITY(21))
        z2 = PortVal(ENTITY(31))

        'Set Ngextents while the coordinates have not been sheared by blockmode
        If Not nextentsflag Then
            CheckExtents(x1, y1, x2, y2)
        End If
        If Not glBlockMode Then

            'At this stage the LayerID, linetype and color have been set
            FailType = 1
            nLineCount = nLineCount + 1
            nlines(nLineCount).EndPts.left_Renamed = x1
            nlines(nLineCount).EndPts.Top = y1
            nlines(nLineCount).EndPts.h1 = z1

            nlines(nLineCount).EndPts.right_Renamed = x2
            nlines(nLineCount).EndPts.bottom = y2
            nlines(nLineCount).EndPts.h2 = z2
            nlines(nLineCount).LayerID = LayerID
            nlines(nLineCount).EntityColor = color
            nlines(nLineCount).Linetype = linetype
            FailType = 0

            'Now write this to the sequence file so that we can display the entities
            'sequentially
            nSeqID = nSeqID + 1
            nSequence(nSeqID).EntityType = 1
            nSequence(nSeqID).EntityID = nLineCount
        Else
            x1 = x1 - nBlocks(nBlockCount).InsertPt.x
            x2 = x2 - nBlocks(nBlockCount).InsertPt.x
            y1 = y1 - nBlocks(nBlockCount).InsertPt.y
            y2 = y2 - nBlocks(nBlockCount).InsertPt.y

            WriteLine(nCreateBlockFileNum, CShort(1))
            WriteLine(nCreateBlockFileNum, x1, y1, x2, y2, color, LayerID, 1, linetype)
        End If

        DXFLine = True

        Exit Function
lerror:
        ' handling errors

        Select Case Err.Number     'setting the error handlers
            Case 9  ' this error handler applies in case the arrayspace is to small
                If FailType = 1 Then  'if maximum array space is exceeded during line processing
                    ReDim Preserve nlines(0 To nLineCount + 100)
                    Resume
                Else
                    If nExpandSeqArray() = 0 Then Exit Function    ' this re-dims the array space of the sequence
                    Resume
                End If

            Case Else

                MsgBox("Error " & Err.Number & " performing this action.  " & ErrorToString(Err.Number) & ".", MsgBoxStyle.Exclamation, "DXFLine Error Message")
                DXFLine = False : Exit Function
        End Select
        Exit Function

fault_report:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Dim Retval2 As Short
        Retval2 = nDisplayError("DXFLine", "Dxfin275.BAS", ErrorToString(), Err.Number)
    End Function

    'See if any groups can set the values here

    Public Sub DXFMaxExtents()
        On Error GoTo fault_report
        On Error GoTo lerror
        If Not nLoadEntity() Then Exit Sub
        ngExtents.right_Renamed = PortVal(ENTITY(10))
        ngExtents.Top = PortVal(ENTITY(20))
        nextentsflag = True
        Exit Sub

lerror:
        MsgBox("Error " & Err.Number & " performing this action.  " & ErrorToString(Err.Number) & ".", MsgBoxStyle.Exclamation, "DXFMaxExtents Error Message")
        Exit Sub
fault_report:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Dim Retval2 As Short
        Retval2 = nDisplayError("DXFMaxExtents", "Dxfin275.BAS", ErrorToString(), Err.Number)
    End Sub

    Public Sub DXFMinExtents()
        On Error GoTo fault_report
        On Error GoTo lerror
        If Not nLoadEntity() Then Exit Sub
        ngExtents.left_Renamed = PortVal(ENTITY(10))
        ngExtents.bottom = PortVal(ENTITY(20))
        nextentsflag = True
        Exit Sub

lerror:
        MsgBox("Error " & Err.Number & " performing this action.  " & ErrorToString(Err.Number) & ".", MsgBoxStyle.Exclamation, "DXFMinExtents Error Message")
        Exit Sub
fault_report:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Dim Retval2 As Short
        Retval2 = nDisplayError("DXFMinExtents", "Dxfin275.BAS", ErrorToString(), Err.Number)
    End Sub

    Public Sub DXFPoint()
        ' Create a structure to facilitate parsing

        Dim x1 As Single
        Dim y1 As Single
        Dim r As Integer
        Dim color As Integer
        Dim LayerID As Integer

        Dim FailType As Integer

        On Error GoTo fault_report
        On Error GoTo lerror

        r = nLoadEntity()
        LayerID = nSetLayerID(ENTITY(8))

        'Center of point
        color = ColorMap(Val(ENTITY(62)))
        x1 = PortVal(ENTITY(10))
        y1 = PortVal(ENTITY(20))
        If Not glBlockMode Then

            FailType = 6
            nPointCount = nPointCount + 1
            npoints(nPointCount).CentrePt.x = x1
            npoints(nPointCount).CentrePt.y = y1
            npoints(nPointCount).LayerID = LayerID
            npoints(nPointCount).EntityColor = color
            FailType = 0

            'Now write this to the sequence file so that we can display the entities
            'sequentially
            nSeqID = nSeqID + 1
            nSequence(nSeqID).EntityType = 6
            nSequence(nSeqID).EntityID = nPointCount

            'Set Ngextents while the coordinates have not been sheared by blockmode
            If Not nextentsflag Then
                CheckExtents(x1, y1, x1, y1)
            End If

        Else
            x1 = x1 - nBlocks(nBlockCount).InsertPt.x
            y1 = y1 - nBlocks(nBlockCount).InsertPt.y

            WriteLine(nCreateBlockFileNum, CShort(6))
            WriteLine(nCreateBlockFileNum, x1, y1, LayerID, color)

        End If

        Exit Sub

lerror:
        Select Case Err.Number     'setting the error handlers
            Case 9  ' this error handler applies in case the array is to small
                If FailType = 6 Then  'if maximum array space is exceeded during point processing
                    ReDim Preserve npoints(0 To nPointCount + 10)
                    Resume
                Else
                    If nExpandSeqArray() = 0 Then Exit Sub    ' this re-dims the array space of the sequence
                    Resume
                End If

            Case Else

                MsgBox("Error " & Err.Number & " performing this action.  " & ErrorToString(Err.Number) & ".", MsgBoxStyle.Exclamation, "DXFLine Error Message")

        End Select
        Exit Sub

fault_report:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Dim Retval2 As Short
        Retval2 = nDisplayError("DXFPoint", "Dxfin275.BAS", ErrorToString(), Err.Number)
    End Sub

    Public Function DXFPoly() As Integer
        ' Create a structure to facilitate parsing

        On Error GoTo lerror
        Dim Param As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(Param)

        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2, z1a As Single
        Dim x2a, y2a As Single
        Dim x1_Renamed As Single
        Dim y1_Renamed, z1 As Single
        Dim z2 As Single

        Dim r As Integer
        Dim color As Integer
        Dim vflag As Integer
        Dim Bit4 As Integer
        Dim lw As Single
        Dim fx, fy As Single
        Dim LayerID As Integer

        Dim FailType As Integer
        Dim linetype As Short

        r = nLoadEntity()
        LayerID = nSetLayerID(ENTITY(8))

        color = ColorMap(Val(ENTITY(62)))
        vflag = Val(ENTITY(70))

        lw = PortVal(ENTITY(40))
        linetype = LineTypeMap(ENTITY(6))
        ' Go to the next record and make sure that it's a vertex
        nl = LineInput(nInNum)

        If nl <> "VERTEX" Then
            MsgBox(convertstring("Polyline read error", Param.lang))
        End If

        r = nLoadEntity()

        x1 = PortVal(ENTITY(10))
        y1 = PortVal(ENTITY(20))
        z1 = PortVal(ENTITY(30))

        x1_Renamed = x1
        y1_Renamed = y1
        z1a = z1
        Dim bulge As Single
        bulge = PortVal(ENTITY(42))
        While nl <> "SEQEND"
            nl = LineInput(nInNum)
            If nl = "VERTEX" Then
                r = nLoadEntity()
                x2 = PortVal(ENTITY(10))
                y2 = PortVal(ENTITY(20))
                z2 = PortVal(ENTITY(30))

                Bit4 = BitFlag(PortVal(ENTITY(70)), 4)
                If Not Bit4 Then

                    If Not glBlockMode Then
                        FailType = 2
                        nPolyCount = nPolyCount + 1
                        nPolynlines(nPolyCount).LayerID = LayerID
                        With nPolynlines(nPolyCount)

                            .EndPts.left_Renamed = x1
                            .EndPts.Top = y1
                            .EndPts.h1 = z1

                            .EndPts.right_Renamed = x2
                            .EndPts.bottom = y2
                            .EndPts.h2 = z2
                            .EntityColor = color
                            .Linewidth = lw
                            .Bulge = bulge
                            .Linetype = linetype
                        End With
                        FailType = 0

                        'Now write this to the sequence file so that we can display the entities
                        'sequentially
                        nSeqID = nSeqID + 1
                        nSequence(nSeqID).EntityType = 2
                        nSequence(nSeqID).EntityID = nPolyCount

                        'Set Ngextents while the coordinates have not been sheared by blockmode
                        If Not nextentsflag Then
                            CheckExtents(x1, y1, x2, y2)
                        End If

                    Else
                        fx = x1 - nBlocks(nBlockCount).InsertPt.x
                        x2a = x2 - nBlocks(nBlockCount).InsertPt.x
                        fy = y1 - nBlocks(nBlockCount).InsertPt.y
                        y2a = y2 - nBlocks(nBlockCount).InsertPt.y

                        WriteLine(nCreateBlockFileNum, CShort(2))
                        WriteLine(nCreateBlockFileNum, fx, fy, x2a, y2a, color, LayerID, lw)
                    End If
                End If
                'Update the next x and y variables
                x1 = x2 : y1 = y2
            End If

            bulge = PortVal(ENTITY(42))
        End While

        If vflag Mod 2 Then
            'the polyline is closed so draw a line to join it
            If Not glBlockMode Then
                FailType = 2
                nPolyCount = nPolyCount + 1
                nPolynlines(nPolyCount).EndPts.left_Renamed = x1_Renamed
                nPolynlines(nPolyCount).EndPts.Top = y1_Renamed
                nPolynlines(nPolyCount).EndPts.h1 = z1
                nPolynlines(nPolyCount).EndPts.right_Renamed = x1
                nPolynlines(nPolyCount).EndPts.bottom = y1
                nPolynlines(nPolyCount).EndPts.h2 = z2
                nPolynlines(nPolyCount).LayerID = LayerID
                nPolynlines(nPolyCount).EntityColor = color
                nPolynlines(nPolyCount).Linewidth = lw
                nPolynlines(nPolyCount).Linetype = linetype
                FailType = 0

                'Now write this to the sequence file so that we can display the entities
                'sequentially
                nSeqID = nSeqID + 1
                nSequence(nSeqID).EntityType = 2
                nSequence(nSeqID).EntityID = nPolyCount

            Else
                fx = x1_Renamed - nBlocks(nBlockCount).InsertPt.x
                x2a = x1 - nBlocks(nBlockCount).InsertPt.x
                fy = y1_Renamed - nBlocks(nBlockCount).InsertPt.y
                y2a = y1 - nBlocks(nBlockCount).InsertPt.y

                WriteLine(nCreateBlockFileNum, CShort(2))
                WriteLine(nCreateBlockFileNum, fx, fy, x2a, y2a, color, LayerID, lw)
            End If
        End If

        DXFPoly = True

        Exit Function

lerror:
        ' handling errors

        Select Case Err.Number     'setting the error handlers
            Case 9  ' this error handler applies in case the arrayspace is to small
                If FailType = 2 Then  'if maximum array space is exceeded during polyline processing

                    If nPolyCount + 100 > 80000 Then
                        If n1PolyCount = 0 Then
                            ReDim n1Polynlines(0 To UBound(nPolynlines))
                            n1Polynlines = Microsoft.VisualBasic.Compatibility.VB6.CopyArray(nPolynlines)
                            n1PolyCount = nPolyCount - 1
                            ReDim nPolynlines(0 To 50)
                            nPolyCount = 0
                        Else
                            ReDim n2Polynlines(0 To UBound(nPolynlines))
                            n2Polynlines = Microsoft.VisualBasic.Compatibility.VB6.CopyArray(nPolynlines)
                            n2PolyCount = nPolyCount - 1
                            ReDim nPolynlines(0 To 50)
                            nPolyCount = 0
                        End If
                        Resume
                    Else
                        ReDim Preserve nPolynlines(0 To nPolyCount + 100)
                        Resume
                    End If
                Else
                    If nExpandSeqArray() = 0 Then Exit Function    ' this re-dims the array space of the sequence
                    Resume
                End If
            Case Else
                MsgBox("Error " & Err.Number & " performing this action.  " & ErrorToString(Err.Number) & ".", MsgBoxStyle.Exclamation, "DXFPoly Error Message")
                DXFPoly = False : Exit Function

        End Select
    End Function

    'DXF colours are read as integers and may have values of 1-255. The sign
    'of the integer indicates whether or not the layer is on or off

    Public Function DXFSolid() As Integer
        'Create a structure to facilitate parsing
        Dim x1 As Single
        Dim y1 As Single
        Dim r As Integer
        Dim x2 As Single
        Dim y2 As Single
        Dim x3 As Single
        Dim y3 As Single
        Dim x4 As Single
        Dim y4 As Single

        Dim color As Integer
        Dim LayerID As Integer

        Dim FailType As Integer

        On Error GoTo fault_report
        On Error GoTo lerror

        r = nLoadEntity()
        LayerID = nSetLayerID(ENTITY(8))

        color = ColorMap(Val(ENTITY(62)))

        x1 = PortVal(ENTITY(10))
        y1 = PortVal(ENTITY(20))

        x2 = PortVal(ENTITY(11))
        y2 = PortVal(ENTITY(21))
        'LET EXTENTS CHECK THEM
        If Not nextentsflag Then
            CheckExtents(x1, y1, x2, y2)
        End If
        'The third and fourth corners of a solid are swapped for drawing
        x4 = PortVal(ENTITY(12))
        y4 = PortVal(ENTITY(22))

        x3 = PortVal(ENTITY(13))
        y3 = PortVal(ENTITY(23))

        If Not glBlockMode Then
            FailType = 5
            nSolidCount = nSolidCount + 1
            nSolids(nSolidCount).x1 = x1
            nSolids(nSolidCount).y1 = y1
            nSolids(nSolidCount).x2 = x2
            nSolids(nSolidCount).y2 = y2
            nSolids(nSolidCount).x3 = x3
            nSolids(nSolidCount).y3 = y3
            nSolids(nSolidCount).x4 = x4
            nSolids(nSolidCount).y4 = y4
            nSolids(nSolidCount).LayerID = LayerID
            nSolids(nSolidCount).EntityColor = color
            FailType = 0

            'Now write this to the sequence file so that we can display the entities
            'sequentially
            nSeqID = nSeqID + 1
            nSequence(nSeqID).EntityType = 5
            nSequence(nSeqID).EntityID = nSolidCount

            'Set Ngextents while the coordinates have not been sheared by blockmode
            If Not nextentsflag Then
                CheckExtents(x3, y3, x4, y4)
            End If

        Else
            x1 = x1 - nBlocks(nBlockCount).InsertPt.x
            y1 = y1 - nBlocks(nBlockCount).InsertPt.y
            x2 = x2 - nBlocks(nBlockCount).InsertPt.x
            y2 = y2 - nBlocks(nBlockCount).InsertPt.y
            x3 = x3 - nBlocks(nBlockCount).InsertPt.x
            y3 = y3 - nBlocks(nBlockCount).InsertPt.y
            x4 = x4 - nBlocks(nBlockCount).InsertPt.x
            y4 = y4 - nBlocks(nBlockCount).InsertPt.y

            WriteLine(nCreateBlockFileNum, CShort(5))
            WriteLine(nCreateBlockFileNum, x1, y1, x2, y2, x3, y3, x4, y4, LayerID, color)
        End If

        DXFSolid = True

        Exit Function
lerror:
        ' handling errors
        Select Case Err.Number     'setting the error handlers
            Case 9  ' this error handler applies in case the arrayspace is to small
                If FailType = 5 Then  'if maximum array space is exceeded during solid processing
                    ReDim Preserve nSolids(0 To nSolidCount + 10)
                    Resume
                Else
                    If nExpandSeqArray() = 0 Then Exit Function    ' this re-dims the array space of the sequence
                    Resume
                End If

            Case Else

                MsgBox("Error " & Err.Number & " performing this action.  " & ErrorToString(Err.Number) & ".", MsgBoxStyle.Exclamation, "DXFLine Error Message")
                DXFSolid = False : Exit Function
        End Select
        Exit Function

fault_report:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Dim Retval2 As Short
        Retval2 = nDisplayError("DXFSolid", "Dxfin275.BAS", ErrorToString(), Err.Number)
    End Function

    Public Function DXFText() As Integer

        Dim x1 As Single
        Dim y1 As Single
        Dim x2, y2 As Single
        Dim height As Single
        Dim txt As String
        Dim HorzAlign As Integer
        Dim r As Integer
        Dim color As Integer
        Dim LayerID As Integer

        Dim FontName As String
        Dim ang As Single
        Dim FontScale As Single

        Dim ss As String
        Dim ts As String
        Dim sw As String

        Dim settingunderline As Integer
        Dim FailType As Integer

        Dim mypos As Integer
        'Only line and 3Dpolylines can overflow their array space

        On Error GoTo fault_report
        On Error GoTo lerror
        r = nLoadEntity()

        LayerID = nSetLayerID(ENTITY(8))

        color = ColorMap(Val(ENTITY(62)))
        HorzAlign = Val(ENTITY(72))

        Select Case HorzAlign
            Case 0
                x1 = PortVal(ENTITY(10)) : y1 = PortVal(ENTITY(20))
            Case 3, 5
                x1 = PortVal(ENTITY(10)) : y1 = PortVal(ENTITY(20))
            Case 1, 2
                x1 = PortVal(ENTITY(11)) : y1 = PortVal(ENTITY(21))
            Case 4
                x1 = PortVal(ENTITY(11)) : y1 = PortVal(ENTITY(20))
        End Select

        height = PortVal(ENTITY(40))

        If ENTITY(3) = "" Then
            txt = ENTITY(1)
        Else
            txt = ENTITY(2)
        End If

        'now check for once-only underlining and special characters
        mypos = InStr(txt, "%%")

        While mypos
            ts = Mid(txt, mypos + 2, 1)         ' pick the char
            ss = SpecialChar(ts)

            If ss = "U" Then
                'once-only-underline solution
                settingunderline = True

                txt = Left(txt, mypos - 1) & Right(txt, Len(txt) - (mypos + 2))
                GoTo ReplaceEnd
            End If

            sw = Left(txt, mypos - 1)
            ts = Right(txt, Len(txt) - (mypos + 2))   ' pick the rest of the text
            txt = sw & ss & ts   'replace with the new char
ReplaceEnd:
            mypos = InStr(txt, "%%")

        End While

        txt = ReplaceQuote(txt)
        FontName = ENTITY(7)
        FontScale = 0
        FontNameMap(FontName, FontScale)

        ang = PortVal(ENTITY(50))
        If (PortVal(ENTITY(11)) <> 0) And (PortVal(ENTITY(21)) <> 0) And (HorzAlign = 5) Then
            x2 = PortVal(ENTITY(11)) : y2 = PortVal(ENTITY(21))
            If x2 - x1 <> 0 Then
                ang = 57.29577951307855 * Math.Atan((y2 - y1) / (x2 - x1)) 'In degrees
            End If
        End If
        If Not glBlockMode Then
            FailType = 3
            nStringCount = nStringCount + 1
            nStrings(nStringCount).LowLeftPt.x = x1
            nStrings(nStringCount).LowLeftPt.y = y1
            nStrings(nStringCount).txt = txt
            nStrings(nStringCount).height = height
            nStrings(nStringCount).HorzAlign = HorzAlign
            nStrings(nStringCount).Underline = settingunderline
            nStrings(nStringCount).LayerID = LayerID
            nStrings(nStringCount).EntityColor = color
            nStrings(nStringCount).Rotation = ang
            nStrings(nStringCount).FontName = Trim(FontName)
            nStrings(nStringCount).FontScale = FontScale
            FailType = 0

            'Now write this to the sequence file so that we can display the entities
            'sequentially
            nSeqID = nSeqID + 1
            nSequence(nSeqID).EntityType = 3
            nSequence(nSeqID).EntityID = nStringCount

            'Set Ngextents while the coordinates have not been sheared by blockmode
            If Not nextentsflag Then
                CheckExtents(x1, y1, x1, y1)
            End If

        Else
            x1 = x1 - nBlocks(nBlockCount).InsertPt.x
            y1 = y1 - nBlocks(nBlockCount).InsertPt.y

            WriteLine(nCreateBlockFileNum, CShort(3))
            WriteLine(nCreateBlockFileNum, x1, y1, txt, height, ang, HorzAlign, settingunderline, LayerID, color, FontName, FontScale)
        End If
        DXFText = True

        Exit Function
lerror:
        Select Case Err.Number
            Case 9  ' error handler in case the array is too small
                If FailType = 3 Then
                    'if maximum array space is exceeded during array processing
                    ReDim Preserve nStrings(0 To nStringCount + 50)
                    Resume
                Else
                    If nExpandSeqArray() = 0 Then Exit Function    ' this re-dims the array space of the sequence
                    Resume
                End If
            Case Else
                ' for all other error-situations:
                MsgBox("Error " & Err.Number & " performing this action.  " & ErrorToString(Err.Number) & ".", MsgBoxStyle.Exclamation, "DXFText Error Message at " & Extensions.Format(nSeqID, ""))
                DXFText = False : Exit Function
        End Select

        Exit Function

fault_report:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Dim Retval2 As Short
        Retval2 = nDisplayError("DXFText", "Dxfin275.BAS", ErrorToString(), Err.Number)
    End Function

    Public Function nExpandSeqArray() As Integer

        On Error GoTo lerror
        ReDim Preserve nSequence(0 To nSeqID + 100)
        nExpandSeqArray = True
        Exit Function
lerror:
        MsgBox("Error " & Err.Number & " expanding sequence array.  " & ErrorToString(Err.Number) & ".", MsgBoxStyle.Exclamation, "nExpandSeqArray Error Message")
        nExpandSeqArray = False : Exit Function

    End Function

    Public Sub FontNameMap(ByRef FontName As String, ByRef FontScale As Object)
        On Error GoTo lerror
        'Maps the DXF font names onto Windows fonts with a scale factor
        Select Case Trim(UCase(FontName))
            Case "STANDARD", "ROMANC"
                FontName = "Courier New (Hebrew)"
                FontScale = 1.4
            Case "MONOTXT", "TXT"
                FontName = "Arial"
                FontScale = 1
            Case "SIMPLEX", "DUPLEX", "COMPLEX", "GOTHICE"
                FontName = "Arial"
                FontScale = 1.2
            Case "ROMANS", "ROMANT"
                FontName = "Arial"
                FontScale = 2

                'the font type for small letters and normal letters do not have equivalently sized scale factors
            Case "CKSTANDARD"
                FontName = "Arial Narrow"
                FontScale = 1.3
            Case "ROMAND"
                FontName = "Arial"
                FontScale = 1.4

            Case "MAP"
                FontName = "Arial"
                FontScale = 1.5
            Case "TITLE"
                FontName = "Arial"
                FontScale = 2

            Case Else

                FontName = "Courier New (Hebrew)"
                If CrossFontName = 1 Then
                    FontName = "MS Sans Serif"
                End If

                FontScale = 1.4
        End Select

        Exit Sub

lerror:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Dim Retval2 As Short
        Retval2 = nDisplayError("FontNameMap", "Dxfin275.BAS", ErrorToString(), Err.Number)
    End Sub

    Public Function ninitDB(ByRef FullReset As Integer) As Short
        On Error GoTo lerror      'Resets string, circle, line and poly collection arrays
        'Note : nBlockCount is reset to 0 on initialisation
        '      : the block record set is 1 to n.

        If FullReset Then

            nLineCount = 0
            nPolyCount = 0
            nStringCount = 0
            nCircleCount = 0

            nSolidCount = 0
            nPointCount = 0
            nLayerCount = 0
            nAttribCount = 0
            nFwdRefBlkCount = 0

            ReDim nLayers(0 To 10)
            ReDim nSequence(0 To 100)
            ReDim nlines(0 To 50)
            ReDim nPolynlines(0 To 50)
            ReDim nStrings(0 To 50)
            ReDim nCircles(0 To 10)

            ReDim nSolids(0 To 10)
            ReDim nAttribs(0 To 5)
            ReDim nFwdRefBlk(0 To 0)
            ReDim npoints(0 To 50)
            nSeqID = 0
        End If

        nBlockCount = 0
        ReDim nBlocks(0 To 5)

        glBlockMode = False
        ninitDB = True
        ngDebugOn = False

        Exit Function
lerror:
        MsgBox("Error " & Err.Number & " performing this action.  " & ErrorToString(Err.Number) & ".", MsgBoxStyle.Exclamation, "InitDB Error Message")

        Resume Next

    End Function

    Public Function layeron(ByRef LayerID As Integer)

        On Error GoTo lerror
        layeron = nLayers(LayerID).layeron
        Exit Function
lerror:
        layeron = True
    End Function

    Public Function LineTypeMap(ByRef Linetype As String) As Short
        'Takes a linetype name and returns an integer
        'value for the linetype
        On Error GoTo lerror

        Select Case Linetype
            Case "CONTINUOUS"
                LineTypeMap = 0
            Case "DASHED", "DASHED2", "DASHEDX2"
                LineTypeMap = 1
            Case "DOT", "DOT2", "DOTX2"
                LineTypeMap = 2
            Case "DASHDOT", "DASHDOT2", "DASHDOTX2" 'dashdot
                LineTypeMap = 3
            Case "PHANTOM", "PHANTOM2", "PHANTOMX2"
                LineTypeMap = 4
            Case Else
                LineTypeMap = 0
        End Select
        Exit Function

lerror:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Dim Retval2 As Short
        Retval2 = nDisplayError("LineTypeMap", "Dxfin275.BAS", ErrorToString(), Err.Number)
    End Function

    Public Function nloadDXF(ByRef ngInFileName As String) As Short
        ' Dxf to Engineering data transfer main program
        On Error GoTo AttemptedLoadError
        Dim Param As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(Param)

        nNL.Value = vbLf & vbCr
        nInNum = FreeFile()

        FileOpen(nInNum, ngInFileName, OpenMode.Input, , OpenShare.LockWrite)

        nDXFFileSize = LOF(nInNum)

        Dim i, j, k As Integer
        Dim fact As Single
        Dim ngCurOffset As Integer = 5
        k = ngCurOffset
        Dim ngSeekOffset As Integer
        'The first LAYER keyword is the table name, not a layer
        Dim ys As Integer = True

        ngiProcessingEntities = False

        ' Dxf files may not have the required section headers
        i = MakeSureFileIsDXF(ngInFileName)
        If Not i Then
            'Put up error
            MsgBox(ngInFileName & "  " & convertstring("does not appear to be a DXF", Param.lang), MsgBoxStyle.Critical, convertstring("File Type Error", Param.lang))
            FileClose(nInNum)
            Exit Function
        End If
        ngExtents.left_Renamed = 1.0E+30
        ngExtents.bottom = 1.0E+30
        ngExtents.right_Renamed = -1.0E+30
        ngExtents.Top = -1.0E+30

        Dim r As Integer
        r = True
        Do While r And Not EOF(nInNum)

            nl = LineInput(nInNum)
            ngSeekOffset = Seek(nInNum)

            fact = 100# * (ngSeekOffset / nDXFFileSize)

            If fact > 100 Then fact = 100
            If fact > k Then k = k + ngCurOffset

            'To cancel the function
            If GetAsyncKeyState(System.Windows.Forms.Keys.Escape) < 0 Then
                somefunc.printstatus("<Cancel>", -1)
                cancel_flag = True
                FileClose(nInNum) : Exit Function
            End If

            Select Case nl
                Case "$EXTMIN"
                    DXFMinExtents()
                Case "$EXTMAX"
                    DXFMaxExtents()
                Case "LAYER"
                    If ys <> 0 Then ys = False Else r = DXFLayers()
                Case "BLOCK"
                    r = DXFBlock()
                Case "ENDBLK"
                    glBlockMode = False
                    FileClose(nCreateBlockFileNum)
                Case "LINE"
                    r = DXFLine()
                Case "CIRCLE", "ARC"
                    r = DXFCircle()
                Case "POLYLINE"
                    r = DXFPoly()
                Case "TEXT", "ATTDEF"
                    If nl = "TEXT" Or (nl = "ATTDEF" And ngiProcessingEntities = True) Then r = DXFText()
                Case "SOLID"
                    r = DXFSolid()
                Case "3DFACE"
                    r = DXF3DFace()
                Case "INSERT"
                    r = DXFInsert(0)

                Case "DIMENSION"
                    r = DXFDimension()
                Case "POINT"
                    DXFPoint()

                Case "ATTRIB"
                    r = DXFAttrib()
                Case "ENTITIES"
                    'The blocks have been defined by now, so the
                    'forward references can be expanded
                    For j = 1 To nFwdRefBlkCount
                        r = DXFInsert(j)
                    Next
                    ngiProcessingEntities = True
            End Select
        Loop
        'close and remove the block files

        FileClose(nInNum)
        For j = 1 To nBlockCount
            Kill(New String(nBlocks(j).TmpFileName))
        Next
        nloadDXF = True
        Exit Function
AttemptedLoadError:
        If Err.Number = 53 Then
            MsgBox(convertstring("The DXF was not found", Param.lang), MsgBoxStyle.Critical, "File Error")
        Else
            MsgBox("Error " & Err.Number & " performing this action.  " & ErrorToString(Err.Number) & ".", MsgBoxStyle.Exclamation, "LoadDXF Error Message")
        End If

        nloadDXF = 0 'FALSE
        FileClose(nInNum)
        Exit Function
    End Function

    Public Function nLoadEntity() As Short
        Dim j As Integer
        On Error GoTo fault_report
        On Error GoTo lerror
        Array.Clear(ENTITY, 0, ENTITY.Length)
        Dim nls As String
        Dim found As Boolean = False

        'Read group codes and values up to the next entity (0) or header variable (9)
        While found = False
            Input(nInNum, j)
            If j = 0 Or j = 9 Then Exit While
            ENTITY(j) = LineInput(nInNum)
        End While
        nLoadEntity = True

        Exit Function
lerror:
        ' handling errors

        Select Case If(TypeOf Err.GetException() Is IO.EndOfStreamException, 62, Err.Number)
            Case 9  ' group code outside the entity array

                nls = LineInput(nInNum)
                Resume Next

            Case 62 ' Input past end of file
                nLoadEntity = True

            Case Else

                MsgBox("Error " & Err.Number & " performing this action.  " & ErrorToString(Err.Number) & ".", MsgBoxStyle.Exclamation, "nLoadEntity Error Message")
                nLoadEntity = False : Exit Function
        End Select

        Exit Function

fault_report:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Dim Retval2 As Short
        Retval2 = nDisplayError("nLoadEntity", "Dxfin275.BAS", ErrorToString(), Err.Number)
    End Function

    Public Function MakeSureFileIsDXF(ByRef ngInFileName As String)
        On Error GoTo du_er
        MakeSureFileIsDXF = False
        Dim fnum As Integer
        fnum = FreeFile()
        FileOpen(fnum, ngInFileName, OpenMode.Input, , OpenShare.LockWrite)
        Do While Not EOF(fnum)
            nl = LineInput(fnum)
            If Trim(nl) = "SECTION" Then
                MakeSureFileIsDXF = True
                Exit Do
            End If
        Loop
        FileClose(fnum)
        Exit Function
du_er:
        MakeSureFileIsDXF = False
        FileClose(fnum) : Exit Function
    End Function

    Public Function MakeTestRect(ByRef EntityRect As rect, ByRef TestRect As rect) As Short
        'Makes the test rect at least one unit in size
        On Error GoTo lerror

        TestRect.left_Renamed = EntityRect.left_Renamed + 1
        TestRect.Top = EntityRect.Top + 1
        TestRect.right_Renamed = EntityRect.right_Renamed
        TestRect.bottom = EntityRect.bottom
        If TestRect.left_Renamed = TestRect.right_Renamed Then TestRect.left_Renamed = TestRect.left_Renamed - 2
        If TestRect.Top = TestRect.bottom Then TestRect.Top = TestRect.Top - 2
        MakeTestRect = True
        Exit Function
lerror:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Dim Retval2 As Short
        Retval2 = nDisplayError("MakeTestRect", "Dxfin275.BAS", ErrorToString(), Err.Number)
    End Function

    Public Function MapColor(ByRef LayerID As Integer, ByRef EntityColor As Integer, ByRef printtoprinter As Short) As Integer
        On Error GoTo lerror
        If printtoprinter And ngPrintAllBlack Then MapColor = 0 : Exit Function
        If EntityColor = 0 Or ngiLayerColorOverride Then
            MapColor = nLayers(LayerID).layercolor
        Else
            MapColor = EntityColor
        End If
        Exit Function
lerror:
        MapColor = 0
        Exit Function

    End Function
    '
    ' nDXFINVB.bas
    '
    ' DESCRIPTION
    '
    ' REVISIONS
    '   13/3/95   Created

    Public Function ReplaceQuote(ByRef TextString As String) As String
        Dim i As Integer, j As Integer

        On Error GoTo fault_report
        On Error GoTo fault_report
        i = 1
        j = InStr(i, TextString, """")
        While j > 0
            TextString = Left(TextString, j - 1) & "''" & Right(TextString, Len(TextString) - j)
            i = i + 2    ' Do not replace it with itself again in later loops !
            j = InStr(i, TextString, """")
        End While
        ReplaceQuote = TextString

        Exit Function
fault_report:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Dim Retval2 As Short
        Retval2 = nDisplayError("ReplaceQuote", "Dxfin275.BAS", ErrorToString(), Err.Number)
    End Function
    '
    ' nDXFINVB.bas
    '
    ' DESCRIPTION
    '
    ' REVISIONS
    '   13/3/95   Created

    Public Function nSetLayerID(ByRef Layer As String) As Short
        On Error GoTo lerror

        Dim j As Short

        For j = 1 To nLayerCount
            If Layer = Trim(New String(nLayers(j).LayerName)) Then
                nSetLayerID = j : Exit Function
            End If
        Next j
        nLayerCount = nLayerCount + 1
        nLayers(nLayerCount).LayerName = Layer
        nLayers(nLayerCount).layercolor = 0
        nLayers(nLayerCount).layeron = True
        nSetLayerID = nLayerCount
        Exit Function

lerror:
        If Err.Number = 9 Then
            ReDim Preserve nLayers(0 To nLayerCount + 1)
            Resume
        End If
        nSetLayerID = 1
    End Function
    '
    ' nDXFINVB.bas
    '
    ' DESCRIPTION
    '
    ' REVISIONS
    '   13/3/95   Created

    Public Function SpecialChar(ByRef Char_Renamed As String) As String
        On Error GoTo lerror
        Select Case Char_Renamed
            Case "c", "C"
                SpecialChar = Chr(216)
            Case "d", "D"
                SpecialChar = Chr(176)
            Case "p", "P"
                SpecialChar = Chr(177)
            Case "u", "U"
                SpecialChar = "U"
                'U is used as an underline marker
            Case Else
                SpecialChar = "" ' If neither of the above then return an empty string
        End Select

        Exit Function
lerror:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Dim Retval2 As Short
        Retval2 = nDisplayError("SpecialChar", "Dxfin275.BAS", ErrorToString(), Err.Number)
    End Function
    '
    ' nDXFINVB.bas
    '
    ' DESCRIPTION
    '
    ' REVISIONS
    '   13/3/95   Created
    Public Function UnWindAngle(ByRef angle As Single) As Single
        On Error GoTo fault_report
        While angle >= 360
            angle = angle - 360
        End While
        UnWindAngle = angle

        Exit Function
fault_report:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Dim Retval2 As Short
        Retval2 = nDisplayError("UnWindAngle", "Dxfin275.BAS", ErrorToString(), Err.Number)
    End Function

    Function nZoom(ByRef VP As LogRECT, ByRef DrawingSurface As Object, ByRef PrintToWMF As Short, ByRef printtoprinter As Short) As Short
        Dim DCInt, hWndInt As Integer
        Dim SurfaceDC As Integer
        Dim WinRect As rect
        Dim RetVal As Integer
        Dim VerNum As Object
        Dim prt As New Printer
        Dim Param As GeneralParameters.Parameters

        On Error GoTo lerror
        VerNum = GetVersion()
        On Error GoTo lerror
        GlobalParams.generalParam.readparameters(Param)

        If nSeqID = 0 Then
            nZoom = 0
            Exit Function
        End If
        Dim AspectRatio As Single

        'In this method the whole database is searched through in the order
        'the entities were loaded, using the sequence array to index
        'the entity arrays
        Dim i As Integer
        Dim f As Single
        Dim pct As Single
        Dim progstep As Single
        Dim entid As Integer
        Dim adjrect As rect
        Dim ptname As POINTAPI
        Dim retrect As rect
        Dim newrect As rect
        Dim j, m As Integer
        Dim txthgt, strID, txtX As Integer
        Dim entX As Integer
        Dim PrevRect As LogRECT
        Dim ts As String
        Dim tm As TEXTMETRIC
        Dim drawfacesize As Integer
        Dim wv As Single
        Dim stang1 As Single
        Dim endang1 As Single

        ' Setup the required variables
        PrevRect = VP

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        If PrintToWMF Then
            hWndInt = DrawingSurface.hwnd
            DCInt = GetDC(hWndInt)

            GetClientRect(hWndInt, WinRect)
            ngDrawingSurfaceWidth = WinRect.right_Renamed - WinRect.left_Renamed
            ngDrawingSurfaceHeight = WinRect.bottom - WinRect.Top
            'Release the DC or the heap will be eaten and the app will crash on exit
            If VerNum <> 143851525 And VerNum <> 170393861 And VerNum <> 393281542 And VerNum <> 498073862 And VerNum <> 498139398 And VerNum <> 602931718 Then
                RetVal = ReleaseDC(hWndInt, DCInt)
            End If
            DCInt = PrintToWMF
        Else
            If printtoprinter Then
                Printer.Print("", 0)    ' align it at least a little bit

                DCInt = SurfaceDC
                RetVal = GetTextMetrics(SurfaceDC, tm)
                drawfacesize = tm.tmHeight + tm.tmExternalLeading
                ngDrawingSurfaceWidth = GetDeviceCaps(SurfaceDC, 8) - 10
                ngDrawingSurfaceHeight = GetDeviceCaps(SurfaceDC, 10) - 2 * drawfacesize
            Else
                hWndInt = DrawingSurface.hwnd
                SurfaceDC = DrawingSurface.hdc
                DCInt = SurfaceDC
                ngDrawingSurfaceWidth = DrawingSurface.ScaleWidth
                ngDrawingSurfaceHeight = DrawingSurface.ScaleHeight
            End If

        End If

        Dim dx As Single
        Dim dY As Single
        dx = System.Math.Abs(PrevRect.right_Renamed - PrevRect.left_Renamed)
        dY = System.Math.Abs(PrevRect.Top - PrevRect.bottom)
        If dx = 0 Then
            MsgBox(convertstring("The drawing Extents were not read in correctly. The redrawing cannot continue.", Param.lang), MsgBoxStyle.Critical, convertstring("Viewport error in routine nZoom", Param.lang))
            nZoom = 0
            Exit Function
        End If
        AspectRatio = dx / dY

        'DrawingSurfaces aspect
        ngDrawingSurfaceAspect = ngDrawingSurfaceWidth / ngDrawingSurfaceHeight

        If autofit = 1 Then
            'Same window width
            dY = dx / ngDrawingSurfaceAspect
            PrevRect.Top = PrevRect.bottom + dY
        Else
            If ngDrawingSurfaceAspect >= AspectRatio Then
                'Same window height
                dx = ngDrawingSurfaceAspect * dY
                PrevRect.right_Renamed = PrevRect.left_Renamed + dx
            Else
                'Same window width
                dY = dx / ngDrawingSurfaceAspect
                PrevRect.Top = PrevRect.bottom + dY
            End If
        End If

        gCurrZoom = PrevRect

        'This is in pixels per logical point
        ngsScaler = ngDrawingSurfaceWidth / dx
        'Initialise sets the global scaler variables used for scaling
        RetVal = DXFEngine.Initialize(ngDrawingSurfaceHeight, PrevRect.left_Renamed, PrevRect.bottom, ngsScaler, hWndInt)

        'We create a clipping region and then use the graphical
        'boolean operations to see if the entity is in the clip
        'region
        nhRgn = DXFEngine.CreateRectRgn(0, 0, ngDrawingSurfaceWidth, ngDrawingSurfaceHeight)

        'Display all primitives in the sequence order

        progstep = 50000 / nSeqID
        f = progstep

        For i = 1 To nSeqID

            pct = 100 * (i / nSeqID)
            If pct > f Then
                f = f + progstep
                DrawingSurface.Refresh()
            End If
            'see if you want to cancel processing
            If GetAsyncKeyState(System.Windows.Forms.Keys.Escape) < 0 Then
                somefunc.printstatus("<Cancel>", -1)
                cancel_flag = True
                DXFEngine.DeleteObject(nhRgn)
                nhRgn = 0
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Function
            End If
            entid = nSequence(i).EntityID

            'Actually draw the entities in the appropriate colours and rects

            Select Case nSequence(i).EntityType
                Case 1  'nline
                    If layeron(nlines(entid).LayerID) Then
                        retrect.left_Renamed = DXFEngine.CvtX(nlines(entid).EndPts.left_Renamed)
                        retrect.Top = DXFEngine.CvtY(nlines(entid).EndPts.Top)
                        retrect.right_Renamed = DXFEngine.CvtX(nlines(entid).EndPts.right_Renamed)
                        retrect.bottom = DXFEngine.CvtY(nlines(entid).EndPts.bottom)
                        j = nlines(entid).Linetype
                        txthgt = MapColor(nlines(entid).LayerID, nlines(entid).EntityColor, printtoprinter)
                        RetVal = MakeTestRect(retrect, newrect)
                        If DXFEngine.RectInRegion(nhRgn, newrect) Then
                            m = 1
                            RetVal = DXFEngine.DrawLine(DCInt, retrect, m, txthgt, nlines(entid).Linetype)
                        End If
                    End If

                Case 2  'polynline
                    If layeron(nPolynlines(entid).LayerID) Then
                        retrect.left_Renamed = DXFEngine.CvtX(nPolynlines(entid).EndPts.left_Renamed)
                        retrect.Top = DXFEngine.CvtY(nPolynlines(entid).EndPts.Top)
                        retrect.right_Renamed = DXFEngine.CvtX(nPolynlines(entid).EndPts.right_Renamed)
                        retrect.bottom = DXFEngine.CvtY(nPolynlines(entid).EndPts.bottom)
                        m = CShort(ngsScaler * nPolynlines(entid).Linewidth)
                        If m < 1 Then m = 1
                        txthgt = MapColor(nPolynlines(entid).LayerID, nPolynlines(entid).EntityColor, printtoprinter)
                        RetVal = MakeTestRect(retrect, newrect)

                        If DXFEngine.RectInRegion(nhRgn, newrect) Then
                            j = 0
                            RetVal = DXFEngine.DrawLine(DCInt, retrect, m, txthgt, j)
                        End If
                    End If
                Case 4  'circle
                    If layeron(nCircles(entid).LayerID) Then
                        wv = nCircles(entid).CentrePt.x - nCircles(entid).radius
                        retrect.left_Renamed = DXFEngine.CvtX(wv)
                        'Remember ellipses fit into their bounding rects
                        wv = nCircles(entid).CentrePt.y + (nCircles(entid).radius)
                        retrect.Top = DXFEngine.CvtY(wv)
                        wv = nCircles(entid).CentrePt.x + (nCircles(entid).radius)
                        retrect.right_Renamed = DXFEngine.CvtX(wv)
                        wv = nCircles(entid).CentrePt.y - (nCircles(entid).radius)
                        retrect.bottom = DXFEngine.CvtY(wv)

                        j = MapColor(nCircles(entid).LayerID, nCircles(entid).EntityColor, printtoprinter)
                        RetVal = MakeTestRect(retrect, newrect)
                        If nCircles(entid).StartAngle = nCircles(entid).EndAngle Then
                            If DXFEngine.RectInRegion(nhRgn, newrect) Then
                                RetVal = DXFEngine.DrawEllipse(DCInt, retrect, j, nCircles(entid).Linetype)
                            End If
                        Else
                            stang1 = nCircles(entid).StartAngle * 2 * 3.14159265359 / 360       ' in radians
                            endang1 = nCircles(entid).EndAngle * 2 * 3.14159265359 / 360       ' in radians
                            wv = nCircles(entid).CentrePt.x + nCircles(entid).radius * Math.Cos(stang1)
                            adjrect.left_Renamed = DXFEngine.CvtX(wv)
                            wv = nCircles(entid).CentrePt.y + nCircles(entid).radius * Math.Sin(stang1)
                            adjrect.bottom = DXFEngine.CvtY(wv)

                            wv = nCircles(entid).CentrePt.x + nCircles(entid).radius * Math.Cos(endang1)
                            adjrect.right_Renamed = DXFEngine.CvtX(wv)
                            wv = nCircles(entid).CentrePt.y + nCircles(entid).radius * Math.Sin(endang1)
                            adjrect.Top = DXFEngine.CvtY(wv)

                            'Arcs whose end points fall on the same pixel are not drawn
                            If (Math.Abs(adjrect.left_Renamed - adjrect.right_Renamed) < 1) And (Math.Abs(adjrect.bottom - adjrect.Top) < 1) Then

                            Else
                                If DXFEngine.RectInRegion(nhRgn, newrect) Then
                                    RetVal = DXFEngine.DrawArc(DCInt, retrect, adjrect, j, nCircles(entid).Linetype)
                                End If
                            End If
                        End If
                    End If
                Case 3  'nstring
                    If layeron(nStrings(entid).LayerID) Then
                        strID = DXFEngine.CvtTxtHt(nStrings(entid).height, nStrings(entid).FontScale)

                        If strID = 50000 Or strID < 2 Then Exit Select

                        retrect.left_Renamed = DXFEngine.CvtX(nStrings(entid).LowLeftPt.x)
                        retrect.bottom = DXFEngine.CvtY(nStrings(entid).LowLeftPt.y)

                        ts = Trim(New String(nStrings(entid).txt))
                        txtX = DXFEngine.CalcTxtWidth(SurfaceDC, ts)
                        retrect.right_Renamed = retrect.left_Renamed + txtX
                        ts = Trim(New String(nStrings(entid).txt))
                        txtX = DXFEngine.CalcTxtHeight(SurfaceDC, ts)
                        retrect.Top = retrect.bottom + txtX
                        entX = MapColor(nStrings(entid).LayerID, nStrings(entid).EntityColor, printtoprinter)
                        RetVal = MakeTestRect(retrect, newrect)

                        If DXFEngine.RectInRegion(nhRgn, newrect) Then
                            RetVal = DXFEngine.DrawText(DCInt, Trim(New String(nStrings(entid).txt)), retrect.left_Renamed, retrect.bottom, strID, nStrings(entid).Rotation, nStrings(entid).HorzAlign, entX, Trim(New String(nStrings(entid).FontName)))
                        End If

                    End If

                Case 7 ' nAttributes
                    If layeron(nAttribs(entid).LayerID) And (ngDispAttribs <> 0) Then
                        strID = DXFEngine.CvtTxtHt(nAttribs(entid).height, nAttribs(entid).FontScale)

                        If strID = 50000 Or strID < 2 Then Exit Select

                        retrect.left_Renamed = DXFEngine.CvtX(nAttribs(entid).LowLeftPt.x)
                        retrect.bottom = DXFEngine.CvtY(nAttribs(entid).LowLeftPt.y)

                        ts = Trim(New String(nAttribs(entid).txt))
                        txtX = DXFEngine.CalcTxtWidth(SurfaceDC, ts)
                        retrect.right_Renamed = retrect.left_Renamed + txtX
                        ts = Trim(New String(nAttribs(entid).txt))
                        txtX = DXFEngine.CalcTxtHeight(SurfaceDC, ts)
                        retrect.Top = retrect.bottom + txtX
                        entX = MapColor(nAttribs(entid).LayerID, nAttribs(entid).EntityColor, printtoprinter)
                        RetVal = MakeTestRect(retrect, newrect)

                        If DXFEngine.RectInRegion(nhRgn, newrect) Then
                            RetVal = DXFEngine.DrawText(DCInt, Trim(New String(nAttribs(entid).txt)), retrect.left_Renamed, retrect.bottom, strID, nAttribs(entid).Rotation, nAttribs(entid).HorzAlign, entX, Trim(New String(nAttribs(entid).FontName)))
                        End If
                    End If

                Case 5 'solids
                    If layeron(nSolids(entid).LayerID) Then
                        nPA.x1 = DXFEngine.CvtX(nSolids(entid).x1)
                        nPA.y1 = DXFEngine.CvtY(nSolids(entid).y1)
                        nPA.x2 = DXFEngine.CvtX(nSolids(entid).x2)
                        nPA.y2 = DXFEngine.CvtY(nSolids(entid).y2)
                        nPA.x3 = DXFEngine.CvtX(nSolids(entid).x3)
                        nPA.y3 = DXFEngine.CvtY(nSolids(entid).y3)
                        nPA.x4 = DXFEngine.CvtX(nSolids(entid).x4)
                        nPA.y4 = DXFEngine.CvtY(nSolids(entid).y4)
                        m = MapColor(nSolids(entid).LayerID, nSolids(entid).EntityColor, printtoprinter)
                        RetVal = DXFEngine.DrawSolid(DCInt, nPA, m)
                    End If
                    'points
                Case 6
                    ptname.x = DXFEngine.CvtX(npoints(entid).CentrePt.x)
                    ptname.y = DXFEngine.CvtY(npoints(entid).CentrePt.y)
                    j = MapColor(npoints(entid).LayerID, npoints(entid).EntityColor, printtoprinter)
                    If layeron(npoints(entid).LayerID) Then
                        RetVal = DXFEngine.DrawPoint(DCInt, ptname, j)
                    End If
            End Select
        Next i

        'We delete the region object for smaller memory handles
        DXFEngine.DeleteObject(nhRgn)
        nhRgn = 0
        If PrintToWMF Then
            RetVal = CloseMetaFile(PrintToWMF)
        Else
            If VerNum <> 143851525 And VerNum <> 170393861 And VerNum <> 393281542 And VerNum <> 498073862 And VerNum <> 498139398 And VerNum <> 602931718 Then
                RetVal = ReleaseDC(hWndInt, DCInt)
            End If

        End If
        DrawingSurface.Refresh()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        nZoom = True
        Exit Function
lerror:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        nZoom = 0
        If nhRgn <> 0 Then DXFEngine.DeleteObject(nhRgn) : nhRgn = 0
        Select Case Err.Number
            Case 6
                nZoom = 0
            Case 9
                'This is the return value for a zoom which has been done too often -
                'less than 2 array subscripts.
                nZoom = 0 : Exit Function
            Case Else
                MsgBox("Error " & Err.Number & " performing this action.  " & ErrorToString(Err.Number) & ".", MsgBoxStyle.Exclamation, "nZoom Error Message")
                nZoom = 0
        End Select
        Exit Function

    End Function

End Module
