Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

''' <summary>
''' The DXF reader's shared records and state under their plain names, beside nDXFINVB which
''' holds the reader itself (and its n-prefixed line and polyline records). l is the text of the
''' current DXF group; ENTITY holds the values of the current entity by group code.
''' </summary>
Module DXFINVB
    Public l As String
    Public ENTITY(1100) As String

    Public glBlockMode As Integer
    Public glParent As Integer
    Public gsScaler As Single
    Public gDrawingSurfaceHeight As Integer
    Public gCurrZoom As LogRECT
    ' Entity types of the drawing sequence (nDXFINVB.nSequence): 1 line, 2 polyline.
    Public Const LineType As Integer = 1
    Public Const Polyline As Integer = 2

    Public Structure LogRECT
        Dim left_Renamed As Single
        Dim Top As Single
        Dim right_Renamed As Single
        Dim bottom As Single
        Dim h1 As Single
        Dim h2 As Single
    End Structure

    Public Structure LogPOINT
        Dim x As Single
        Dim y As Single
    End Structure

    Public Structure LayerRecord
        Dim LayerName As String
        Dim layercolor As Integer
        Dim layeron As Integer
    End Structure

    Public Structure PointRecord
        Dim CentrePt As LogPOINT
        Dim LayerID As Integer
        Dim EntityColor As Integer
    End Structure

    Public Structure CircleRecord
        Dim CentrePt As LogPOINT
        Dim radius As Single
        Dim StartAngle As Single
        Dim EndAngle As Single
        Dim LayerID As Integer
        Dim EntityColor As Integer
        Dim Linetype As Short
    End Structure

    Public Structure SolidRecord
        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim x3 As Single
        Dim y3 As Single
        Dim x4 As Single
        Dim y4 As Single
        Dim LayerID As Integer
        Dim EntityColor As Integer
    End Structure

    Public Structure StringRecord
        Dim LowLeftPt As LogPOINT
        Dim txt As String
        Dim height As Single
        Dim HorzAlign As Short
        Dim LayerID As Integer
        Dim EntityColor As Integer
        Dim Rotation As Single
        Dim FontName As String
        Dim FontScale As Single
        Dim Underline As Short
    End Structure

    Public Structure AttribRecord
        Dim LowLeftPt As LogPOINT
        Dim BlockID As Integer
        Dim txt As String
        Dim height As Single
        Dim HorzAlign As Short
        Dim LayerID As Integer
        Dim EntityColor As Integer
        Dim Rotation As Single
        Dim FontName As String
        Dim FontScale As Single
    End Structure

    Public Structure BlockRecord
        Dim blockname As String
        Dim InsertPt As LogPOINT
        Dim TmpFileName As String
    End Structure

    Public Structure SequenceRecord
        Dim EntityType As Short
        Dim EntityID As Integer
    End Structure

    Public Structure FwdRefBlkRec
        Dim HostBlockName As String
        Dim InsertBlockName As String
        Dim BlockLayerID As Integer
        Dim XOffSet As Single
        Dim YOffSet As Single
        Dim Rotation As Single
        Dim XScale As Single
        Dim YScale As Single
    End Structure

    ''' <summary>
    ''' One point-code row of a label set (Codes\set\set.set, 96-byte random records): the point
    ''' code, the block drawn for it, its layer and colour, the block's file, and whether it is used.
    ''' </summary>
    Public Structure BlockType
        <VBFixedString(12)> Dim Code As String
        <VBFixedString(20)> Dim block As String
        <VBFixedString(20)> Dim Layer As String
        <VBFixedString(40)> Dim FileN As String
        Dim color As Short
        Dim CodeUsed As Short
    End Structure

    ''' <summary>RGB (OLE order) of a DXF colour number; 7 and unknown numbers are white.</summary>
    Public Function ColorMap(ByVal DxfColor As Integer) As Integer
        Select Case Math.Abs(DxfColor)
            Case 1 : Return RGB(255, 0, 0)
            Case 2 : Return RGB(255, 255, 0)
            Case 3 : Return RGB(0, 255, 0)
            Case 4 : Return RGB(0, 255, 255)
            Case 5 : Return RGB(0, 0, 255)
            Case 6 : Return RGB(255, 0, 255)
            Case 8 : Return RGB(128, 128, 128)
            Case 9 : Return RGB(192, 192, 192)
            Case Else : Return RGB(255, 255, 255)
        End Select
    End Function

    ''' <summary>Logs a drawing-engine error and tells the user; returns the error number.</summary>
    Public Function DisplayError(ByVal FunctionName As String, ByVal ModuleName As String, ByVal ErrorMsg As String, ByVal ErrNumber As Integer) As Short
        Logger.LogError(ModuleName & " " & FunctionName & ": " & ErrorMsg)
        MsgBox("Error " & ErrNumber & " in " & FunctionName & ": " & ErrorMsg, MsgBoxStyle.Exclamation, ModuleName)
        Return CShort(ErrNumber Mod 32768)
    End Function
End Module
