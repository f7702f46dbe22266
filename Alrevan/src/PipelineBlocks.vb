''' <summary>
''' The templates are "group code;value" pairs separated by semicolons. x1..y4 are placeholders that
''' must be replaced before the pairs are written out. Flag 70 = 1 closes the rectangle polyline,
''' and groups 40/41 give it a width of 0.2. Both templates name their block MANHOLESBLOCK.
''' </summary>
Module PipelineBlocks
    ' Dictionary for quick template lookup by MH shape
    Public manholeRectangleBlockDictionary As New Dictionary(Of String, String)

    'Template which is used to draw MH section
    'Double row should be used as connector for actual 1:2 scale is expected - for downscale MH, use single row
    'Should atleast contain 4 points to generate rectangle
    Public Const ManholeRectangleBlockTemplate As String = _
                        "0;BLOCK;2;MANHOLESBLOCK;70;2;10;0;20;0;30;0;" _
                        & "0;ATTDEF;5;1F;8;0;10;0.002;20;-0.004;30;0.0;40;0.002;1; ;3; ;2;NAME;70;1;" _
                        & "0;POLYLINE;5;B8;8;0;66;1;10;0.0;20;0.0;30;0.0;70;1;40;0.2;41;0.2;" _
                        & "0;VERTEX;5;10E;8;0;10;x1;20;y1;30;0.0;" _
                        & "0;VERTEX;5;10F;8;0;10;x2;20;y2;30;0.0;" _
                        & "0;VERTEX;5;110;8;0;10;x3;20;y3;30;0.0;" _
                        & "0;VERTEX;5;111;8;0;10;x4;20;y4;30;0.0;" _
                        & "0;SEQEND;5;112;8;0;" _
                        & "0;ENDBLK"


    'Template which is used to draw MH connector crossing each other
    'Round connector is expected when connector is being drawn, call this function twice for each connector to draw crossing each other in correct way
    Public Const ManholeCircleBlock As String = "0;BLOCK;2;MANHOLESBLOCK;70;2;10;0;20;0;30;0;" _
                        & "0;ATTDEF;5;1F;8;0;10;0.002;20;-0.004;30;0.0;40;0.002;1; ;3; ;2;Name;70;1;" _
                        & "0;CIRCLE;5;254;8;0;10;-0.004;20;-0.006;30;0.0;40;0.5;" _
                        & "0;ENDBLK"
End Module
