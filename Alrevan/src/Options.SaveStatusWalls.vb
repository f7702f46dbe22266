' Copies the wall settings from the options page controls into the shared general parameters,
' reading the current set first so that other fields are kept, then writing it back.
Option Strict Off
Option Explicit On

Imports log4net

Partial Public Class Options
	Inherits System.Windows.Forms.Form


    Private Sub Save_Status_Walls()
		Dim param As GeneralParameters.Parameters

        GlobalParams.generalParam.readparameters(param)

        ' SelectedIndex is -1 when nothing is selected, and that value is stored as is.
        param.FormatWall = CShort(pageOptionsWalls.cmbFormatWall.SelectedIndex)
		param.ScaWalls = pageOptionsWalls.cmbWallScale.SelectedIndex
		
		If Not IsNumeric(pageOptionsWalls.rtxtRoadWallMaxDist.Text) Then
			' Text that is not numeric, including empty text, falls back to 35.
			param.MaxRoadWallDist = 35
		Else
            param.MaxRoadWallDist = CSng(pageOptionsWalls.rtxtRoadWallMaxDist.Text)
		End If

        If (pageOptionsWalls.chbAutoIncPrefix.CheckState = CheckState.Checked) Then
            param.Wall2AutoPrefix = True
        Else
            param.Wall2AutoPrefix = False
        End If

        If pageOptionsWalls.optRoadlevelSection.Checked Then
            param.RoadLevelWall = 0
        Else
            param.RoadLevelWall = 1
        End If

        GlobalParams.generalParam.writeparameters(param)
	End Sub
	
End Class
