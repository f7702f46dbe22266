Partial Class RoadSection
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The last designer part: the rest of TpDes, the existing-ground grid Exist, the containers that
    ''' parts 1-5 create but place nowhere (put on the form; the code moves and shows them at run time),
    ''' and the form itself.
    ''' </summary>
    Private Sub InitializeComponentPart6()
        Me.TpDes.FormatString = "<            |<Offset           |<dH                   |<Slope%    |<Cover    ||<Layer"
        Me.TpDes.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.TpDes.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.TpDes.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.TpDes.isDelete = True
        Me.TpDes.isDeleteRowRaiseEvent = True
        Me.TpDes.isInsertRowRaiseEvent = True
        Me.TpDes.Language = SDFGrid.SDFlexGrid.LangFormat.Eng
        Me.TpDes.Location = New System.Drawing.Point(2646, 310)
        Me.TpDes.Name = "TpDes"
        Me.TpDes.Rows = 82
        Me.TpDes.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarVertical
        Me.TpDes.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
        Me.TpDes.Size = New System.Drawing.Size(518, 254)
        Me.TpDes.Visible = False
        '
        'Exist
        '
        Me.Exist.AddRow = True
        Me.Exist.Cols = 3
        Me.Exist.FixedCols = 0
        Me.Exist.FixedRows = 1
        Me.Exist.FormatString = "<            |<Offset                    |<Elevation                    "
        Me.Exist.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.Exist.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.Exist.isDelete = True
        Me.Exist.isDeleteRowRaiseEvent = True
        Me.Exist.isInsertRowRaiseEvent = True
        Me.Exist.Language = SDFGrid.SDFlexGrid.LangFormat.Eng
        Me.Exist.Location = New System.Drawing.Point(1852, 40)
        Me.Exist.Name = "Exist"
        Me.Exist.Rows = 82
        Me.Exist.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarVertical
        Me.Exist.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
        Me.Exist.Size = New System.Drawing.Size(478, 254)
        '
        'RoadSection
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1000, 1120)
        Me.KeyPreview = True
        Me.Name = "RoadSection"
        Me.Text = "Cross sections"
        Me.Controls.Add(Me.Modedx)
        Me.Controls.Add(Me.Elevation1)
        Me.Controls.Add(Me.FrGuard)
        Me.Controls.Add(Me.FrCloseR)
        Me.Controls.Add(Me.FrClose)
        Me.Controls.Add(Me.Strlay)
        Me.Controls.Add(Me.ChbFl)
        Me.Controls.Add(Me.ChbFr)
        Me.Controls.Add(Me.cmbLayersName)
        Me.Controls.Add(Me.cmbUtil)
        Me.Controls.Add(Me.ExistLayerSLR)
        Me.Controls.Add(Me.ExistLayerSRR)
        Me.Controls.Add(Me.ExistLayerSR)
        Me.Controls.Add(Me.ExistLayerSL)
        Me.Controls.Add(Me.Ti5)
        Me.Controls.Add(Me.Ti3)
        Me.Controls.Add(Me.FrBarrier)
        Me.Controls.Add(Me.TYRIGHT1)
        Me.Controls.Add(Me.TYLEFT1)
        Me.Controls.Add(Me.Extract1)
        Me.Controls.Add(Me.LeftT)
        Me.Controls.Add(Me.RightT)
        Me.Controls.Add(Me.CoordCrossFrame)
        Me.Controls.Add(Me.RoadSectionsList1)
        Me.Controls.Add(Me.CostT)
        Me.Controls.Add(Me.TYRIGHT)
        Me.Controls.Add(Me.TYLEFT)
        Me.Controls.Add(Me.Co)
        Me.Controls.Add(Me.Cost)
        Me.Controls.Add(Me.Co1)
        Me.Controls.Add(Me.CoSt1)
        Me.Controls.Add(Me.RightSl2)
        Me.Controls.Add(Me.LeftSl2)
        Me.Controls.Add(Me.HScroll1)
        Me.Controls.Add(Me.VScroll1)
        Me.Controls.Add(Me.CornerBoxPicture)
        Me.Controls.Add(Me.LeftSl1)
        Me.Controls.Add(Me.RightSl1)
        Me.Controls.Add(Me.Buttons1)
        Me.Controls.Add(Me.frame1)
        Me.Controls.Add(Me.Buttons2)
        Me.Controls.Add(Me.ToolFrame)
        Me.Controls.Add(Me.Right55)
        Me.Controls.Add(Me.Name2)
        Me.Controls.Add(Me.station3)
        Me.Controls.Add(Me.Label40)
        Me.Controls.Add(Me.Max5)
        Me.Controls.Add(Me.Left55)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Name1)
        Me.Controls.Add(Me.CurrentRow)
        Me.Controls.Add(Me.station2)
        Me.Controls.Add(Me.PanelColors)
        Me.Controls.Add(Me.BwR)
        Me.Controls.Add(Me.BwL)
        Me.Controls.Add(Me.cmbInsertLayersL)
        Me.Controls.Add(Me.cmbInsertLayersR)
        Me.Controls.Add(Me.ColorLayerL)
        Me.Controls.Add(Me.ColorLayerR)
        Me.Controls.Add(Me.Left8)
        Me.Controls.Add(Me.Right8)
        Me.Controls.Add(Me.imlToolbarIcons4)
        Me.Controls.Add(Me.Pavement)
        Me.Controls.Add(Me.DesInsertR)
        Me.Controls.Add(Me.ExistInsertR)
        Me.Controls.Add(Me.StructInsertR)
        Me.Controls.Add(Me.StructInsert)
        Me.Controls.Add(Me.Structure_Renamed)
        Me.Controls.Add(Me.DesInsert)
        Me.Controls.Add(Me.ExistInsert)
        Me.Controls.Add(Me.Util)
        Me.Controls.Add(Me.Beside1)
        Me.Controls.Add(Me.EdgeSlopes)
        Me.Controls.Add(Me.TpStruc)
        Me.Controls.Add(Me.SideSlope)
        Me.Controls.Add(Me.Berma1)
        Me.Controls.Add(Me.Basin)
        Me.Controls.Add(Me.Pic)
        Me.Controls.Add(Me.Land)
        Me.Controls.Add(Me.TpDes)
        Me.Controls.Add(Me.Exist)
        CType(Me.CornerBoxPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CommandBars1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnColorClose, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColorLayerL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColorLayerR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imlToolbarIcons4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FrGuard.ResumeLayout(False)
        Me.ToolbarGuardrails.ResumeLayout(False)
        Me.FrCloseR.ResumeLayout(False)
        Me.FrClose.ResumeLayout(False)
        Me.ExistLayerSLR.ResumeLayout(False)
        Me.ExistLayerSRR.ResumeLayout(False)
        Me.ExistLayerSR.ResumeLayout(False)
        Me.ExistLayerSL.ResumeLayout(False)
        Me.Ti5.ResumeLayout(False)
        Me.Ti3.ResumeLayout(False)
        Me.FrBarrier.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.TYRIGHT1.ResumeLayout(False)
        Me.TYLEFT1.ResumeLayout(False)
        Me.Extract1.ResumeLayout(False)
        Me.ToolStrip3.ResumeLayout(False)
        Me.Picture3.ResumeLayout(False)
        Me.Toolbar3.ResumeLayout(False)
        Me.CoordCrossFrame.ResumeLayout(False)
        Me.RoadSectionsList1.ResumeLayout(False)
        Me.Toolbar6.ResumeLayout(False)
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.panelAppyCloseButtons.ResumeLayout(False)
        Me.Toolbar5.ResumeLayout(False)
        Me.TYRIGHT.ResumeLayout(False)
        Me.TYLEFT.ResumeLayout(False)
        Me.RightSl2.ResumeLayout(False)
        Me.LeftSl2.ResumeLayout(False)
        Me.LeftSl1.ResumeLayout(False)
        Me.RightSl1.ResumeLayout(False)
        Me.Buttons1.ResumeLayout(False)
        Me.Toolbar1.ResumeLayout(False)
        Me.frame1.ResumeLayout(False)
        Me.Buttons2.ResumeLayout(False)
        Me.Toolbar2.ResumeLayout(False)
        Me.ToolFrame.ResumeLayout(False)
        Me.PanelColors.ResumeLayout(False)
        Me.BwR.ResumeLayout(False)
        Me.Picture6.ResumeLayout(False)
        Me.Picture5.ResumeLayout(False)
        Me.Picture4.ResumeLayout(False)
        Me.BwL.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class

