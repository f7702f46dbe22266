Imports SDFGrid
Imports SDFGrid.SDFlexGrid
Partial Class RoadSection
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RoadSection))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Okbutton1 = New System.Windows.Forms.Button()
        Me.block = New System.Windows.Forms.CheckBox()
        Me.Modedx = New System.Windows.Forms.ListBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Elevation2 = New System.Windows.Forms.Label()
        Me.Elevation1 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ShapeContainer4 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.Line4 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.FrGuard = New System.Windows.Forms.Panel()
        Me.ToolbarGuardrails = New ExtensionsUI.ToolStripEx()
        Me.Eraseg = New System.Windows.Forms.ToolStripButton()
        Me.Copyg = New System.Windows.Forms.ToolStripButton()
        Me.Pasteg = New System.Windows.Forms.ToolStripButton()
        Me.Openg = New System.Windows.Forms.ToolStripButton()
        Me.Saveg = New System.Windows.Forms.ToolStripButton()
        Me.Defaultg = New System.Windows.Forms.ToolStripButton()
        Me.FrCloseR = New System.Windows.Forms.Panel()
        Me.ClosureR = New System.Windows.Forms.CheckBox()
        Me.FrClose = New System.Windows.Forms.Panel()
        Me.Closure = New System.Windows.Forms.CheckBox()
        Me.Strlay = New System.Windows.Forms.ComboBox()
        Me.ChbFl = New System.Windows.Forms.CheckBox()
        Me.ChbFr = New System.Windows.Forms.CheckBox()
        Me.cmbLayersName = New System.Windows.Forms.ComboBox()
        Me.cmbUtil = New System.Windows.Forms.ComboBox()
        Me.ExistLayerSLR = New System.Windows.Forms.Panel()
        Me.txtCLR = New ExtensionsUI.TextBoxEx()
        Me.txtFLR = New ExtensionsUI.TextBoxEx()
        Me.lblLFR = New System.Windows.Forms.Label()
        Me.lblExistSLR = New System.Windows.Forms.Label()
        Me.ExistLayerSRR = New System.Windows.Forms.Panel()
        Me.txtRFR = New ExtensionsUI.TextBoxEx()
        Me.txtRCR = New ExtensionsUI.TextBoxEx()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.ExistLayerSR = New System.Windows.Forms.Panel()
        Me.txtRF = New ExtensionsUI.TextBoxEx()
        Me.txtRC = New ExtensionsUI.TextBoxEx()
        Me.lblExitSR = New System.Windows.Forms.Label()
        Me.lblRF = New System.Windows.Forms.Label()
        Me.ExistLayerSL = New System.Windows.Forms.Panel()
        Me.txtCL = New ExtensionsUI.TextBoxEx()
        Me.txtFL = New ExtensionsUI.TextBoxEx()
        Me.lblLF = New System.Windows.Forms.Label()
        Me.lblExitSL = New System.Windows.Forms.Label()
        Me.Ti5 = New System.Windows.Forms.Panel()
        Me.Ti55 = New System.Windows.Forms.Label()
        Me.Ti3 = New System.Windows.Forms.Panel()
        Me.Ti33 = New System.Windows.Forms.Label()
        Me.FrBarrier = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.According = New System.Windows.Forms.RadioButton()
        Me.Always = New System.Windows.Forms.RadioButton()
        Me.Wwidth = New SDFGrid.SDFlexGrid()
        Me.SdFlexGrid1 = New SDFGrid.SDFlexGrid()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.TYRIGHT1 = New System.Windows.Forms.Panel()
        Me.TYRFILL1 = New ExtensionsUI.TextBoxEx()
        Me.TYRCUT1 = New ExtensionsUI.TextBoxEx()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.TYLEFT1 = New System.Windows.Forms.Panel()
        Me.TYLFIL1 = New ExtensionsUI.TextBoxEx()
        Me.TYLCUT1 = New ExtensionsUI.TextBoxEx()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Extract1 = New System.Windows.Forms.Panel()
        Me.Panel17 = New System.Windows.Forms.Panel()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.ToolStrip3 = New ExtensionsUI.ToolStripEx()
        Me.Extractb = New System.Windows.Forms.ToolStripButton()
        Me.layoutb = New System.Windows.Forms.ToolStripButton()
        Me.Statusb = New System.Windows.Forms.ToolStripButton()
        Me.Picture3 = New System.Windows.Forms.Panel()
        Me.Exitbutton1 = New System.Windows.Forms.Button()
        Me.type1 = New System.Windows.Forms.ListBox()
        Me.Toolbar3 = New ExtensionsUI.ToolStripEx()
        Me.openb = New System.Windows.Forms.ToolStripButton()
        Me.Saveb = New System.Windows.Forms.ToolStripButton()
        Me.Eraseb = New System.Windows.Forms.ToolStripButton()
        Me.EraseAll = New System.Windows.Forms.ToolStripButton()
        Me.SuperEleb = New System.Windows.Forms.ToolStripButton()
        Me.Copyb = New System.Windows.Forms.ToolStripButton()
        Me.Paste = New System.Windows.Forms.ToolStripButton()
        Me.ModeboxEx = New System.Windows.Forms.ListBox()
        Me.lc = New System.Windows.Forms.ListBox()
        Me.Roadselect1 = New System.Windows.Forms.ComboBox()
        Me.TypicalList = New SDFGrid.SDFlexGrid()
        Me.dist2 = New System.Windows.Forms.Label()
        Me.Label777 = New System.Windows.Forms.Label()
        Me.Label333 = New System.Windows.Forms.Label()
        Me.CAP = New System.Windows.Forms.Label()
        Me.Label111 = New System.Windows.Forms.Label()
        Me.LENRO = New System.Windows.Forms.Label()
        Me.LeftT = New System.Windows.Forms.ComboBox()
        Me.RightT = New System.Windows.Forms.ComboBox()
        Me.CoordCrossFrame = New System.Windows.Forms.Panel()
        Me.ProgressBarRoadSections = New System.Windows.Forms.ProgressBar()
        Me.CoordCross = New System.Windows.Forms.Label()
        Me.RoadSectionsList1 = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.Toolbar6 = New ExtensionsUI.ToolStripEx()
        Me.Copy_All = New System.Windows.Forms.ToolStripButton()
        Me.Paste_All = New System.Windows.Forms.ToolStripButton()
        Me.GetAll = New System.Windows.Forms.ToolStripButton()
        Me.GetDall = New System.Windows.Forms.ToolStripButton()
        Me.TopoClearall = New System.Windows.Forms.ToolStripButton()
        Me.ramp = New System.Windows.Forms.ToolStripButton()
        Me.DhCMD = New System.Windows.Forms.ToolStripButton()
        Me.ToolStrip2 = New ExtensionsUI.ToolStripEx()
        Me.QuickSect = New System.Windows.Forms.ToolStripButton()
        Me.attachditch = New System.Windows.Forms.ToolStripButton()
        Me.ToolStrip1 = New ExtensionsUI.ToolStripEx()
        Me.SuperEle = New System.Windows.Forms.ToolStripButton()
        Me.InterP = New System.Windows.Forms.ToolStripButton()
        Me.UTIL5 = New System.Windows.Forms.ToolStripButton()
        Me.AttachLine = New System.Windows.Forms.ToolStripButton()
        Me.Statusbutton = New System.Windows.Forms.ToolStripButton()
        Me.Layersb = New System.Windows.Forms.ToolStripButton()
        Me.UpdateDesign = New System.Windows.Forms.ToolStripButton()
        Me.HideIntermediate = New System.Windows.Forms.CheckBox()
        Me.panelAppyCloseButtons = New System.Windows.Forms.Panel()
        Me.Exitbutton = New System.Windows.Forms.Button()
        Me.okbutton = New System.Windows.Forms.Button()
        Me.SectionsList = New SDFGrid.SDFlexGrid()
        Me.Roadselect = New System.Windows.Forms.ComboBox()
        Me.Frame9 = New System.Windows.Forms.Panel()
        Me.Toolbar5 = New ExtensionsUI.ToolStripEx()
        Me.News = New System.Windows.Forms.ToolStripButton()
        Me.Loadfrom_button = New System.Windows.Forms.ToolStripButton()
        Me.Saveas_button = New System.Windows.Forms.ToolStripButton()
        Me.Erase_button = New System.Windows.Forms.ToolStripButton()
        Me.TopoClear1 = New System.Windows.Forms.ToolStripButton()
        Me.layout = New System.Windows.Forms.ToolStripButton()
        Me.Find = New System.Windows.Forms.ToolStripButton()
        Me.Lab7 = New System.Windows.Forms.Label()
        Me.Lef1 = New System.Windows.Forms.Label()
        Me.Righ1 = New System.Windows.Forms.Label()
        Me.Left5 = New System.Windows.Forms.Label()
        Me.Right5 = New System.Windows.Forms.Label()
        Me.Lab1 = New System.Windows.Forms.Label()
        Me.dist1 = New System.Windows.Forms.Label()
        Me.CostT = New System.Windows.Forms.ComboBox()
        Me.TYRIGHT = New System.Windows.Forms.Panel()
        Me.TYRFILL = New ExtensionsUI.TextBoxEx()
        Me.TYRCUT = New ExtensionsUI.TextBoxEx()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.TYLEFT = New System.Windows.Forms.Panel()
        Me.TYLFIL = New ExtensionsUI.TextBoxEx()
        Me.TYLCUT = New ExtensionsUI.TextBoxEx()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Co = New System.Windows.Forms.ComboBox()
        Me.Cost = New System.Windows.Forms.ComboBox()
        Me.Co1 = New System.Windows.Forms.ListBox()
        Me.CoSt1 = New System.Windows.Forms.ListBox()
        Me.RightSl2 = New System.Windows.Forms.Panel()
        Me.FillRight2 = New ExtensionsUI.TextBoxEx()
        Me.CutRight2 = New ExtensionsUI.TextBoxEx()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LeftSl2 = New System.Windows.Forms.Panel()
        Me.CutLeft2 = New ExtensionsUI.TextBoxEx()
        Me.FillLeft2 = New ExtensionsUI.TextBoxEx()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.HScroll1 = New System.Windows.Forms.HScrollBar()
        Me.VScroll1 = New System.Windows.Forms.VScrollBar()
        Me.CornerBoxPicture = New System.Windows.Forms.PictureBox()
        Me.LeftSl1 = New System.Windows.Forms.Panel()
        Me.FillLeft1 = New ExtensionsUI.TextBoxEx()
        Me.CutLeft1 = New ExtensionsUI.TextBoxEx()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.RightSl1 = New System.Windows.Forms.Panel()
        Me.FillRight1 = New ExtensionsUI.TextBoxEx()
        Me.CutRight1 = New ExtensionsUI.TextBoxEx()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Buttons1 = New System.Windows.Forms.Panel()
        Me.Toolbar1 = New ExtensionsUI.ToolStripEx()
        Me.TopoClear = New System.Windows.Forms.ToolStripButton()
        Me.Get1 = New System.Windows.Forms.ToolStripButton()
        Me.Get2 = New System.Windows.Forms.ToolStripButton()
        Me.Copy_button1 = New System.Windows.Forms.ToolStripButton()
        Me.Paste_button = New System.Windows.Forms.ToolStripButton()
        Me.Slopes = New System.Windows.Forms.ToolStripButton()
        Me.frame1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Buttons2 = New System.Windows.Forms.Panel()
        Me.Toolbar2 = New ExtensionsUI.ToolStripEx()
        Me.DesClear = New System.Windows.Forms.ToolStripButton()
        Me.Get3 = New System.Windows.Forms.ToolStripButton()
        Me.Get4 = New System.Windows.Forms.ToolStripButton()
        Me.Copy_button2 = New System.Windows.Forms.ToolStripButton()
        Me.Paste_button2 = New System.Windows.Forms.ToolStripButton()
        Me.Slopes2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolFrame = New System.Windows.Forms.Panel()
        Me.CommandBars1 = New AxXtremeCommandBars.AxCommandBars()
        Me.Right55 = New System.Windows.Forms.Label()
        Me.Name2 = New System.Windows.Forms.Label()
        Me.station3 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Max5 = New System.Windows.Forms.Label()
        Me.Left55 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Name1 = New System.Windows.Forms.Label()
        Me.CurrentRow = New System.Windows.Forms.Label()
        Me.station2 = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.PanelColors = New System.Windows.Forms.Panel()
        Me.btnColorClose = New System.Windows.Forms.PictureBox()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.btnColorStructure = New System.Windows.Forms.Button()
        Me.btnColorDesign = New System.Windows.Forms.Button()
        Me.btnColorExisting = New System.Windows.Forms.Button()
        Me.BwR = New System.Windows.Forms.Panel()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.Panel19 = New System.Windows.Forms.Panel()
        Me.Panel23 = New System.Windows.Forms.Panel()
        Me.Panel21 = New System.Windows.Forms.Panel()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.OffsR = New ExtensionsUI.TextBoxEx()
        Me.Picture6 = New System.Windows.Forms.Panel()
        Me.OptAtStR = New System.Windows.Forms.RadioButton()
        Me.OptAtDesR = New System.Windows.Forms.RadioButton()
        Me.Picture5 = New System.Windows.Forms.Panel()
        Me.OptFrDesR = New System.Windows.Forms.RadioButton()
        Me.OptFrStR = New System.Windows.Forms.RadioButton()
        Me.Picture4 = New System.Windows.Forms.Panel()
        Me.OptEdgeR = New System.Windows.Forms.RadioButton()
        Me.OptSideR = New System.Windows.Forms.RadioButton()
        Me.SrRF = New ExtensionsUI.TextBoxEx()
        Me.SlRF = New ExtensionsUI.TextBoxEx()
        Me.DRF = New ExtensionsUI.TextBoxEx()
        Me.DhR = New ExtensionsUI.TextBoxEx()
        Me.ChGrR = New System.Windows.Forms.CheckBox()
        Me.SrRC = New ExtensionsUI.TextBoxEx()
        Me.SlRC = New ExtensionsUI.TextBoxEx()
        Me.CmbShouldR = New System.Windows.Forms.ComboBox()
        Me.DepthRF = New ExtensionsUI.TextBoxEx()
        Me.DepthRC = New ExtensionsUI.TextBoxEx()
        Me.FrSecEdR = New ExtensionsUI.TextBoxEx()
        Me.DisR = New ExtensionsUI.TextBoxEx()
        Me.DisR1 = New ExtensionsUI.TextBoxEx()
        Me.DisRF = New ExtensionsUI.TextBoxEx()
        Me.WidR = New ExtensionsUI.TextBoxEx()
        Me.RR = New ExtensionsUI.TextBoxEx()
        Me.RL = New ExtensionsUI.TextBoxEx()
        Me.ThickR = New ExtensionsUI.TextBoxEx()
        Me.HR = New ExtensionsUI.TextBoxEx()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.BwL = New System.Windows.Forms.Panel()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.Panel18 = New System.Windows.Forms.Panel()
        Me.Panel22 = New System.Windows.Forms.Panel()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.OffsL = New ExtensionsUI.TextBoxEx()
        Me.ChGrL = New System.Windows.Forms.CheckBox()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.OptAtDesL = New System.Windows.Forms.RadioButton()
        Me.OptAtStL = New System.Windows.Forms.RadioButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.OptFrStL = New System.Windows.Forms.RadioButton()
        Me.OptFrDesL = New System.Windows.Forms.RadioButton()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.OptEdgeL = New System.Windows.Forms.RadioButton()
        Me.OptSideL = New System.Windows.Forms.RadioButton()
        Me.DhL = New ExtensionsUI.TextBoxEx()
        Me.CmbShouldL = New System.Windows.Forms.ComboBox()
        Me.SrLF = New ExtensionsUI.TextBoxEx()
        Me.DisLF = New ExtensionsUI.TextBoxEx()
        Me.SlLF = New ExtensionsUI.TextBoxEx()
        Me.DLF = New ExtensionsUI.TextBoxEx()
        Me.SrLC = New ExtensionsUI.TextBoxEx()
        Me.DisL1 = New ExtensionsUI.TextBoxEx()
        Me.SlLC = New ExtensionsUI.TextBoxEx()
        Me.DisL = New ExtensionsUI.TextBoxEx()
        Me.DepthLF = New ExtensionsUI.TextBoxEx()
        Me.DepthLC = New ExtensionsUI.TextBoxEx()
        Me.FrSecEdL = New ExtensionsUI.TextBoxEx()
        Me.WidL = New ExtensionsUI.TextBoxEx()
        Me.LR = New ExtensionsUI.TextBoxEx()
        Me.LL = New ExtensionsUI.TextBoxEx()
        Me.ThickL = New ExtensionsUI.TextBoxEx()
        Me.HL = New ExtensionsUI.TextBoxEx()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.cmbInsertLayersL = New System.Windows.Forms.ComboBox()
        Me.cmbInsertLayersR = New System.Windows.Forms.ComboBox()
        Me.ColorLayerL = New System.Windows.Forms.PictureBox()
        Me.ColorLayerR = New System.Windows.Forms.PictureBox()
        Me.Left8 = New System.Windows.Forms.Label()
        Me.Right8 = New System.Windows.Forms.Label()
        Me.imlToolbarIcons4 = New AxXtremeCommandBars.AxImageManager()
        Me.Pavement = New SDFGrid.SDFlexGrid()
        Me.DesInsertR = New SDFGrid.SDFlexGrid()
        Me.ExistInsertR = New SDFGrid.SDFlexGrid()
        Me.StructInsertR = New SDFGrid.SDFlexGrid()
        Me.StructInsert = New SDFGrid.SDFlexGrid()
        Me.Structure_Renamed = New SDFGrid.SDFlexGrid()
        Me.DesInsert = New SDFGrid.SDFlexGrid()
        Me.ExistInsert = New SDFGrid.SDFlexGrid()
        Me.Util = New SDFGrid.SDFlexGrid()
        Me.Beside1 = New SDFGrid.SDFlexGrid()
        Me.EdgeSlopes = New SDFGrid.SDFlexGrid()
        Me.TpStruc = New SDFGrid.SDFlexGrid()
        Me.SideSlope = New SDFGrid.SDFlexGrid()
        Me.Berma1 = New SDFGrid.SDFlexGrid()
        Me.Basin = New SDFGrid.SDFlexGrid()
        Me.Pic = New AxDXFINPro51.AxDXF()
        Me.Land = New SDFGrid.SDFlexGrid()
        Me.TpDes = New SDFGrid.SDFlexGrid()
        Me.Exist = New SDFGrid.SDFlexGrid()
        Me.FrGuard.SuspendLayout()
        Me.ToolbarGuardrails.SuspendLayout()
        Me.FrCloseR.SuspendLayout()
        Me.FrClose.SuspendLayout()
        Me.ExistLayerSLR.SuspendLayout()
        Me.ExistLayerSRR.SuspendLayout()
        Me.ExistLayerSR.SuspendLayout()
        Me.ExistLayerSL.SuspendLayout()
        Me.Ti5.SuspendLayout()
        Me.Ti3.SuspendLayout()
        Me.FrBarrier.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.TYRIGHT1.SuspendLayout()
        Me.TYLEFT1.SuspendLayout()
        Me.Extract1.SuspendLayout()
        Me.ToolStrip3.SuspendLayout()
        Me.Picture3.SuspendLayout()
        Me.Toolbar3.SuspendLayout()
        Me.CoordCrossFrame.SuspendLayout()
        Me.RoadSectionsList1.SuspendLayout()
        Me.Toolbar6.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.panelAppyCloseButtons.SuspendLayout()
        Me.Toolbar5.SuspendLayout()
        Me.TYRIGHT.SuspendLayout()
        Me.TYLEFT.SuspendLayout()
        Me.RightSl2.SuspendLayout()
        Me.LeftSl2.SuspendLayout()
        CType(Me.CornerBoxPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LeftSl1.SuspendLayout()
        Me.RightSl1.SuspendLayout()
        Me.Buttons1.SuspendLayout()
        Me.Toolbar1.SuspendLayout()
        Me.frame1.SuspendLayout()
        Me.Buttons2.SuspendLayout()
        Me.Toolbar2.SuspendLayout()
        Me.ToolFrame.SuspendLayout()
        CType(Me.CommandBars1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelColors.SuspendLayout()
        CType(Me.btnColorClose, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BwR.SuspendLayout()
        Me.Picture6.SuspendLayout()
        Me.Picture5.SuspendLayout()
        Me.Picture4.SuspendLayout()
        Me.BwL.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.ColorLayerL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColorLayerR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imlToolbarIcons4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label48.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label48.ForeColor = System.Drawing.Color.White
        Me.Label48.Location = New System.Drawing.Point(219, 8)
        Me.Label48.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label48.Name = "Label48"
        Me.Label48.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label48.Size = New System.Drawing.Size(63, 25)
        Me.Label48.TabIndex = 4
        Me.Label48.Text = "Fill 1 :"
        Me.ToolTip1.SetToolTip(Me.Label48, "Slope left")
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label47.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label47.ForeColor = System.Drawing.Color.White
        Me.Label47.Location = New System.Drawing.Point(88, 8)
        Me.Label47.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label47.Name = "Label47"
        Me.Label47.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label47.Size = New System.Drawing.Size(70, 25)
        Me.Label47.TabIndex = 2
        Me.Label47.Text = "Cut 1 :"
        Me.ToolTip1.SetToolTip(Me.Label47, "Slope left")
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label46.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label46.ForeColor = System.Drawing.Color.White
        Me.Label46.Location = New System.Drawing.Point(219, 8)
        Me.Label46.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label46.Name = "Label46"
        Me.Label46.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label46.Size = New System.Drawing.Size(63, 25)
        Me.Label46.TabIndex = 4
        Me.Label46.Text = "Fill 1 :"
        Me.ToolTip1.SetToolTip(Me.Label46, "Slope left")
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label44.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label44.ForeColor = System.Drawing.Color.White
        Me.Label44.Location = New System.Drawing.Point(88, 8)
        Me.Label44.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label44.Name = "Label44"
        Me.Label44.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label44.Size = New System.Drawing.Size(70, 25)
        Me.Label44.TabIndex = 2
        Me.Label44.Text = "Cut 1 :"
        Me.ToolTip1.SetToolTip(Me.Label44, "Slope left")
        '
        'Okbutton1
        '
        Me.Okbutton1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Okbutton1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Okbutton1.Font = New System.Drawing.Font("Tahoma", 7.8!)
        Me.Okbutton1.ForeColor = System.Drawing.Color.White
        Me.Okbutton1.Location = New System.Drawing.Point(0, 0)
        Me.Okbutton1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Okbutton1.Name = "Okbutton1"
        Me.Okbutton1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Okbutton1.Size = New System.Drawing.Size(122, 39)
        Me.Okbutton1.TabIndex = 0
        Me.Okbutton1.Text = "Apply"
        Me.ToolTip1.SetToolTip(Me.Okbutton1, "Show Typical")
        Me.Okbutton1.UseVisualStyleBackColor = False
        '
        'block
        '
        Me.block.BackColor = System.Drawing.SystemColors.Control
        Me.block.Cursor = System.Windows.Forms.Cursors.Default
        Me.block.ForeColor = System.Drawing.SystemColors.ControlText
        Me.block.Location = New System.Drawing.Point(815, 429)
        Me.block.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.block.Name = "block"
        Me.block.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.block.Size = New System.Drawing.Size(32, 32)
        Me.block.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.block, "Block for Erase current,GetTall ,Clearall,Print,DXF")
        Me.block.UseVisualStyleBackColor = False
        Me.block.Visible = False
        '
        'Modedx
        '
        Me.Modedx.BackColor = System.Drawing.SystemColors.Window
        Me.Modedx.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Modedx.Cursor = System.Windows.Forms.Cursors.Default
        Me.Modedx.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Modedx.ItemHeight = 24
        Me.Modedx.Items.AddRange(New Object() {"Normal ", "Typical "})
        Me.Modedx.Location = New System.Drawing.Point(760, 39)
        Me.Modedx.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Modedx.Name = "Modedx"
        Me.Modedx.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Modedx.Size = New System.Drawing.Size(79, 26)
        Me.Modedx.TabIndex = 1
        Me.Modedx.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Modedx, "show normal or typical sections")
        Me.Modedx.Visible = False
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label38.ForeColor = System.Drawing.Color.White
        Me.Label38.Location = New System.Drawing.Point(88, 8)
        Me.Label38.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label38.Name = "Label38"
        Me.Label38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label38.Size = New System.Drawing.Size(70, 25)
        Me.Label38.TabIndex = 2
        Me.Label38.Text = "Cut 1 :"
        Me.ToolTip1.SetToolTip(Me.Label38, "Slope right")
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label37.ForeColor = System.Drawing.Color.White
        Me.Label37.Location = New System.Drawing.Point(219, 8)
        Me.Label37.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label37.Name = "Label37"
        Me.Label37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label37.Size = New System.Drawing.Size(63, 25)
        Me.Label37.TabIndex = 4
        Me.Label37.Text = "Fill 1 :"
        Me.ToolTip1.SetToolTip(Me.Label37, "Slope right")
        '
        'Label34
        '
        Me.Label34.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label34.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label34.ForeColor = System.Drawing.Color.White
        Me.Label34.Location = New System.Drawing.Point(88, 8)
        Me.Label34.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label34.Name = "Label34"
        Me.Label34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label34.Size = New System.Drawing.Size(67, 32)
        Me.Label34.TabIndex = 3
        Me.Label34.Text = "Cut 1 :"
        Me.ToolTip1.SetToolTip(Me.Label34, "Slope left")
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label35.ForeColor = System.Drawing.Color.White
        Me.Label35.Location = New System.Drawing.Point(219, 8)
        Me.Label35.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label35.Name = "Label35"
        Me.Label35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label35.Size = New System.Drawing.Size(63, 25)
        Me.Label35.TabIndex = 4
        Me.Label35.Text = "Fill 1 :"
        Me.ToolTip1.SetToolTip(Me.Label35, "Slope left")
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(219, 8)
        Me.Label10.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(63, 25)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "Fill 1 :"
        Me.ToolTip1.SetToolTip(Me.Label10, "Slope right")
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.White
        Me.Label12.Location = New System.Drawing.Point(88, 8)
        Me.Label12.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(70, 25)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "Cut 1 :"
        Me.ToolTip1.SetToolTip(Me.Label12, "Slope right")
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(88, 8)
        Me.Label9.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(70, 25)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "Cut 1 :"
        Me.ToolTip1.SetToolTip(Me.Label9, "Slope left")
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.White
        Me.Label13.Location = New System.Drawing.Point(219, 8)
        Me.Label13.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(63, 25)
        Me.Label13.TabIndex = 4
        Me.Label13.Text = "Fill 1 :"
        Me.ToolTip1.SetToolTip(Me.Label13, "Slope left")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(88, 8)
        Me.Label3.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(70, 25)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Cut 1 :"
        Me.ToolTip1.SetToolTip(Me.Label3, "Slope left")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(219, 8)
        Me.Label4.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(63, 25)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Fill 1 :"
        Me.ToolTip1.SetToolTip(Me.Label4, "Slope left")
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(88, 8)
        Me.Label7.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(70, 25)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Cut 1 :"
        Me.ToolTip1.SetToolTip(Me.Label7, "Slope right")
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.White
        Me.Label11.Location = New System.Drawing.Point(219, 8)
        Me.Label11.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(63, 25)
        Me.Label11.TabIndex = 4
        Me.Label11.Text = "Fill 1 :"
        Me.ToolTip1.SetToolTip(Me.Label11, "Slope right")
        '
        'Elevation2
        '
        Me.Elevation2.BackColor = System.Drawing.SystemColors.Control
        Me.Elevation2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Elevation2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Elevation2.Location = New System.Drawing.Point(249, 0)
        Me.Elevation2.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Elevation2.Name = "Elevation2"
        Me.Elevation2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Elevation2.Size = New System.Drawing.Size(120, 32)
        Me.Elevation2.TabIndex = 1
        Me.Elevation2.Text = "Elevation:"
        Me.ToolTip1.SetToolTip(Me.Elevation2, "Designed C.L. elevation")
        Me.Elevation2.Visible = False
        '
        'Elevation1
        '
        Me.Elevation1.BackColor = System.Drawing.SystemColors.Control
        Me.Elevation1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Elevation1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Elevation1.Location = New System.Drawing.Point(381, 310)
        Me.Elevation1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Elevation1.Name = "Elevation1"
        Me.Elevation1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Elevation1.Size = New System.Drawing.Size(120, 32)
        Me.Elevation1.TabIndex = 16
        Me.ToolTip1.SetToolTip(Me.Elevation1, "Designed C.L. elevation")
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label31.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label31.ForeColor = System.Drawing.Color.White
        Me.Label31.Location = New System.Drawing.Point(231, 18)
        Me.Label31.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label31.Name = "Label31"
        Me.Label31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label31.Size = New System.Drawing.Size(108, 25)
        Me.Label31.TabIndex = 1
        Me.Label31.Text = "Slope R  1:"
        Me.ToolTip1.SetToolTip(Me.Label31, "Slope right")
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label32.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label32.ForeColor = System.Drawing.Color.White
        Me.Label32.Location = New System.Drawing.Point(72, 18)
        Me.Label32.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label32.Name = "Label32"
        Me.Label32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label32.Size = New System.Drawing.Size(111, 25)
        Me.Label32.TabIndex = 0
        Me.Label32.Text = "Slope L   1:"
        Me.ToolTip1.SetToolTip(Me.Label32, "Slope left")
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.White
        Me.Label18.Location = New System.Drawing.Point(231, 18)
        Me.Label18.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(108, 25)
        Me.Label18.TabIndex = 1
        Me.Label18.Text = "Slope R  1:"
        Me.ToolTip1.SetToolTip(Me.Label18, "Slope right")
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.ForeColor = System.Drawing.Color.White
        Me.Label17.Location = New System.Drawing.Point(72, 18)
        Me.Label17.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(111, 25)
        Me.Label17.TabIndex = 0
        Me.Label17.Text = "Slope L   1:"
        Me.ToolTip1.SetToolTip(Me.Label17, "Slope left")
        '
        'ShapeContainer4
        '
        Me.ShapeContainer4.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer4.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer4.Name = "ShapeContainer4"
        Me.ShapeContainer4.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line4})
        Me.ShapeContainer4.Size = New System.Drawing.Size(813, 69)
        Me.ShapeContainer4.TabIndex = 1
        Me.ShapeContainer4.TabStop = False
        '
        'Line4
        '
        Me.Line4.BorderColor = System.Drawing.SystemColors.WindowText
        Me.Line4.BorderWidth = 2
        Me.Line4.Name = "Line4"
        Me.Line4.X1 = 154
        Me.Line4.X2 = 154
        Me.Line4.Y1 = 6
        Me.Line4.Y2 = 446
        '
        'FrGuard
        '
        Me.FrGuard.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.FrGuard.Controls.Add(Me.ToolbarGuardrails)
        Me.FrGuard.Cursor = System.Windows.Forms.Cursors.Default
        Me.FrGuard.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FrGuard.Location = New System.Drawing.Point(1056, 192)
        Me.FrGuard.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.FrGuard.Name = "FrGuard"
        Me.FrGuard.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrGuard.Size = New System.Drawing.Size(45, 338)
        Me.FrGuard.TabIndex = 20
        Me.FrGuard.Visible = False
        '
        'ToolbarGuardrails
        '
        Me.ToolbarGuardrails.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ToolbarGuardrails.Dock = System.Windows.Forms.DockStyle.Right
        Me.ToolbarGuardrails.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolbarGuardrails.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolbarGuardrails.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Eraseg, Me.Copyg, Me.Pasteg, Me.Openg, Me.Saveg, Me.Defaultg})
        Me.ToolbarGuardrails.Location = New System.Drawing.Point(2, 0)
        Me.ToolbarGuardrails.Name = "ToolbarGuardrails"
        Me.ToolbarGuardrails.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.ToolbarGuardrails.Size = New System.Drawing.Size(43, 338)
        Me.ToolbarGuardrails.TabIndex = 0
        '
        'Eraseg
        '
        Me.Eraseg.Image = CType(resources.GetObject("Eraseg.Image"), System.Drawing.Image)
        Me.Eraseg.Name = "Eraseg"
        Me.Eraseg.Size = New System.Drawing.Size(36, 24)
        Me.Eraseg.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Eraseg.ToolTipText = "Erase current section"
        '
        'Copyg
        '
        Me.Copyg.Image = CType(resources.GetObject("Copyg.Image"), System.Drawing.Image)
        Me.Copyg.Name = "Copyg"
        Me.Copyg.Size = New System.Drawing.Size(36, 24)
        Me.Copyg.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Copyg.ToolTipText = "Copy to clipboard"
        '
        'Pasteg
        '
        Me.Pasteg.Image = CType(resources.GetObject("Pasteg.Image"), System.Drawing.Image)
        Me.Pasteg.Name = "Pasteg"
        Me.Pasteg.Size = New System.Drawing.Size(36, 24)
        Me.Pasteg.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Pasteg.ToolTipText = "Paste from clipboard"
        '
        'Openg
        '
        Me.Openg.Image = CType(resources.GetObject("Openg.Image"), System.Drawing.Image)
        Me.Openg.Name = "Openg"
        Me.Openg.Size = New System.Drawing.Size(36, 24)
        Me.Openg.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Openg.ToolTipText = "Open .txt file"
        '
        'Saveg
        '
        Me.Saveg.Image = CType(resources.GetObject("Saveg.Image"), System.Drawing.Image)
        Me.Saveg.Name = "Saveg"
        Me.Saveg.Size = New System.Drawing.Size(36, 24)
        Me.Saveg.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Saveg.ToolTipText = "Save as .txt file"
        '
        'Defaultg
        '
        Me.Defaultg.Image = CType(resources.GetObject("Defaultg.Image"), System.Drawing.Image)
        Me.Defaultg.Name = "Defaultg"
        Me.Defaultg.Size = New System.Drawing.Size(36, 24)
        Me.Defaultg.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Defaultg.ToolTipText = "Set default values"
        '
        'FrCloseR
        '
        Me.FrCloseR.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.FrCloseR.Controls.Add(Me.ClosureR)
        Me.FrCloseR.Cursor = System.Windows.Forms.Cursors.Default
        Me.FrCloseR.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FrCloseR.Location = New System.Drawing.Point(1173, 296)
        Me.FrCloseR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.FrCloseR.Name = "FrCloseR"
        Me.FrCloseR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrCloseR.Size = New System.Drawing.Size(275, 33)
        Me.FrCloseR.TabIndex = 21
        Me.FrCloseR.Visible = False
        '
        'ClosureR
        '
        Me.ClosureR.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClosureR.Cursor = System.Windows.Forms.Cursors.Default
        Me.ClosureR.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ClosureR.ForeColor = System.Drawing.Color.White
        Me.ClosureR.Location = New System.Drawing.Point(0, 0)
        Me.ClosureR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.ClosureR.Name = "ClosureR"
        Me.ClosureR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ClosureR.Size = New System.Drawing.Size(202, 32)
        Me.ClosureR.TabIndex = 0
        Me.ClosureR.Text = "Close to existing"
        Me.ClosureR.UseVisualStyleBackColor = False
        '
        'FrClose
        '
        Me.FrClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.FrClose.Controls.Add(Me.Closure)
        Me.FrClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.FrClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FrClose.Location = New System.Drawing.Point(1173, 369)
        Me.FrClose.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.FrClose.Name = "FrClose"
        Me.FrClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrClose.Size = New System.Drawing.Size(275, 33)
        Me.FrClose.TabIndex = 22
        Me.FrClose.Visible = False
        '
        'Closure
        '
        Me.Closure.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Closure.Cursor = System.Windows.Forms.Cursors.Default
        Me.Closure.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Closure.ForeColor = System.Drawing.Color.White
        Me.Closure.Location = New System.Drawing.Point(0, 0)
        Me.Closure.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Closure.Name = "Closure"
        Me.Closure.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Closure.Size = New System.Drawing.Size(202, 32)
        Me.Closure.TabIndex = 0
        Me.Closure.Text = "Close to existing"
        Me.Closure.UseVisualStyleBackColor = False
        '
        'Strlay
        '
        Me.Strlay.BackColor = System.Drawing.SystemColors.Window
        Me.Strlay.Cursor = System.Windows.Forms.Cursors.Default
        Me.Strlay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Strlay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Strlay.Location = New System.Drawing.Point(1008, 454)
        Me.Strlay.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Strlay.Name = "Strlay"
        Me.Strlay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Strlay.Size = New System.Drawing.Size(130, 32)
        Me.Strlay.TabIndex = 18
        Me.Strlay.Visible = False
        '
        'ChbFl
        '
        Me.ChbFl.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ChbFl.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChbFl.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ChbFl.ForeColor = System.Drawing.Color.White
        Me.ChbFl.Location = New System.Drawing.Point(1335, 606)
        Me.ChbFl.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.ChbFl.Name = "ChbFl"
        Me.ChbFl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChbFl.Size = New System.Drawing.Size(180, 40)
        Me.ChbFl.TabIndex = 40
        Me.ChbFl.Text = "Freeze ditch"
        Me.ChbFl.UseVisualStyleBackColor = False
        Me.ChbFl.Visible = False
        '
        'ChbFr
        '
        Me.ChbFr.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ChbFr.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChbFr.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ChbFr.ForeColor = System.Drawing.Color.White
        Me.ChbFr.Location = New System.Drawing.Point(1129, 606)
        Me.ChbFr.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.ChbFr.Name = "ChbFr"
        Me.ChbFr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChbFr.Size = New System.Drawing.Size(220, 40)
        Me.ChbFr.TabIndex = 39
        Me.ChbFr.Text = "Freeze ditch"
        Me.ChbFr.UseVisualStyleBackColor = False
        Me.ChbFr.Visible = False
        '
        'cmbLayersName
        '
        Me.cmbLayersName.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmbLayersName.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLayersName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLayersName.Location = New System.Drawing.Point(1001, 568)
        Me.cmbLayersName.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.cmbLayersName.Name = "cmbLayersName"
        Me.cmbLayersName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLayersName.Size = New System.Drawing.Size(86, 32)
        Me.cmbLayersName.Sorted = True
        Me.cmbLayersName.TabIndex = 36
        Me.cmbLayersName.Text = "CostLayer"
        Me.cmbLayersName.Visible = False
        '
        'cmbUtil
        '
        Me.cmbUtil.BackColor = System.Drawing.SystemColors.Window
        Me.cmbUtil.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbUtil.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUtil.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbUtil.Items.AddRange(New Object() {"0-None", "1-Block", "2-Break", "3-Edges", "4-Ed. attachment"})
        Me.cmbUtil.Location = New System.Drawing.Point(1115, 472)
        Me.cmbUtil.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.cmbUtil.Name = "cmbUtil"
        Me.cmbUtil.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbUtil.Size = New System.Drawing.Size(130, 32)
        Me.cmbUtil.TabIndex = 23
        Me.cmbUtil.Visible = False
        '
        'ExistLayerSLR
        '
        Me.ExistLayerSLR.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ExistLayerSLR.Controls.Add(Me.txtCLR)
        Me.ExistLayerSLR.Controls.Add(Me.txtFLR)
        Me.ExistLayerSLR.Controls.Add(Me.lblLFR)
        Me.ExistLayerSLR.Controls.Add(Me.lblExistSLR)
        Me.ExistLayerSLR.Cursor = System.Windows.Forms.Cursors.Default
        Me.ExistLayerSLR.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ExistLayerSLR.Location = New System.Drawing.Point(22, 1161)
        Me.ExistLayerSLR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.ExistLayerSLR.Name = "ExistLayerSLR"
        Me.ExistLayerSLR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ExistLayerSLR.Size = New System.Drawing.Size(337, 40)
        Me.ExistLayerSLR.TabIndex = 74
        Me.ExistLayerSLR.Visible = False
        '
        'txtCLR
        '
        Me.txtCLR.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txtCLR.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCLR.Location = New System.Drawing.Point(147, 2)
        Me.txtCLR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.txtCLR.Name = "txtCLR"
        Me.txtCLR.Size = New System.Drawing.Size(61, 29)
        Me.txtCLR.TabIndex = 0
        '
        'txtFLR
        '
        Me.txtFLR.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txtFLR.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFLR.Location = New System.Drawing.Point(270, 2)
        Me.txtFLR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.txtFLR.Name = "txtFLR"
        Me.txtFLR.Size = New System.Drawing.Size(61, 29)
        Me.txtFLR.TabIndex = 2
        '
        'lblLFR
        '
        Me.lblLFR.AutoSize = True
        Me.lblLFR.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.lblLFR.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLFR.ForeColor = System.Drawing.Color.White
        Me.lblLFR.Location = New System.Drawing.Point(210, 8)
        Me.lblLFR.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblLFR.Name = "lblLFR"
        Me.lblLFR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLFR.Size = New System.Drawing.Size(63, 25)
        Me.lblLFR.TabIndex = 3
        Me.lblLFR.Text = "Fill 1 :"
        '
        'lblExistSLR
        '
        Me.lblExistSLR.AutoSize = True
        Me.lblExistSLR.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.lblExistSLR.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblExistSLR.ForeColor = System.Drawing.Color.White
        Me.lblExistSLR.Location = New System.Drawing.Point(0, 6)
        Me.lblExistSLR.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblExistSLR.Name = "lblExistSLR"
        Me.lblExistSLR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblExistSLR.Size = New System.Drawing.Size(155, 25)
        Me.lblExistSLR.TabIndex = 1
        Me.lblExistSLR.Text = "Slp. left:   Cut 1 :"
        '
        'ExistLayerSRR
        '
        Me.ExistLayerSRR.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ExistLayerSRR.Controls.Add(Me.txtRFR)
        Me.ExistLayerSRR.Controls.Add(Me.txtRCR)
        Me.ExistLayerSRR.Controls.Add(Me.Label51)
        Me.ExistLayerSRR.Controls.Add(Me.Label52)
        Me.ExistLayerSRR.Cursor = System.Windows.Forms.Cursors.Default
        Me.ExistLayerSRR.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ExistLayerSRR.Location = New System.Drawing.Point(22, 1110)
        Me.ExistLayerSRR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.ExistLayerSRR.Name = "ExistLayerSRR"
        Me.ExistLayerSRR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ExistLayerSRR.Size = New System.Drawing.Size(337, 40)
        Me.ExistLayerSRR.TabIndex = 72
        Me.ExistLayerSRR.Visible = False
        '
        'txtRFR
        '
        Me.txtRFR.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txtRFR.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRFR.Location = New System.Drawing.Point(270, 2)
        Me.txtRFR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.txtRFR.Name = "txtRFR"
        Me.txtRFR.Size = New System.Drawing.Size(61, 29)
        Me.txtRFR.TabIndex = 2
        '
        'txtRCR
        '
        Me.txtRCR.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txtRCR.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRCR.Location = New System.Drawing.Point(147, 2)
        Me.txtRCR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.txtRCR.Name = "txtRCR"
        Me.txtRCR.Size = New System.Drawing.Size(61, 29)
        Me.txtRCR.TabIndex = 0
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label51.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label51.ForeColor = System.Drawing.Color.White
        Me.Label51.Location = New System.Drawing.Point(0, 6)
        Me.Label51.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label51.Name = "Label51"
        Me.Label51.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label51.Size = New System.Drawing.Size(157, 25)
        Me.Label51.TabIndex = 1
        Me.Label51.Text = "Slp. right: Cut 1 :"
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label52.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label52.ForeColor = System.Drawing.Color.White
        Me.Label52.Location = New System.Drawing.Point(210, 8)
        Me.Label52.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label52.Name = "Label52"
        Me.Label52.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label52.Size = New System.Drawing.Size(63, 25)
        Me.Label52.TabIndex = 3
        Me.Label52.Text = "Fill 1 :"
        '
        'ExistLayerSR
        '
        Me.ExistLayerSR.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ExistLayerSR.Controls.Add(Me.txtRF)
        Me.ExistLayerSR.Controls.Add(Me.txtRC)
        Me.ExistLayerSR.Controls.Add(Me.lblExitSR)
        Me.ExistLayerSR.Controls.Add(Me.lblRF)
        Me.ExistLayerSR.Cursor = System.Windows.Forms.Cursors.Default
        Me.ExistLayerSR.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ExistLayerSR.Location = New System.Drawing.Point(28, 1198)
        Me.ExistLayerSR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.ExistLayerSR.Name = "ExistLayerSR"
        Me.ExistLayerSR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ExistLayerSR.Size = New System.Drawing.Size(337, 40)
        Me.ExistLayerSR.TabIndex = 77
        Me.ExistLayerSR.Visible = False
        '
        'txtRF
        '
        Me.txtRF.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txtRF.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRF.Location = New System.Drawing.Point(270, 2)
        Me.txtRF.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.txtRF.Name = "txtRF"
        Me.txtRF.Size = New System.Drawing.Size(61, 29)
        Me.txtRF.TabIndex = 2
        '
        'txtRC
        '
        Me.txtRC.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txtRC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRC.Location = New System.Drawing.Point(147, 2)
        Me.txtRC.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.txtRC.Name = "txtRC"
        Me.txtRC.Size = New System.Drawing.Size(61, 29)
        Me.txtRC.TabIndex = 0
        '
        'lblExitSR
        '
        Me.lblExitSR.AutoSize = True
        Me.lblExitSR.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.lblExitSR.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblExitSR.ForeColor = System.Drawing.Color.White
        Me.lblExitSR.Location = New System.Drawing.Point(0, 6)
        Me.lblExitSR.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblExitSR.Name = "lblExitSR"
        Me.lblExitSR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblExitSR.Size = New System.Drawing.Size(157, 25)
        Me.lblExitSR.TabIndex = 1
        Me.lblExitSR.Text = "Slp. right: Cut 1 :"
        '
        'lblRF
        '
        Me.lblRF.AutoSize = True
        Me.lblRF.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.lblRF.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRF.ForeColor = System.Drawing.Color.White
        Me.lblRF.Location = New System.Drawing.Point(210, 8)
        Me.lblRF.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblRF.Name = "lblRF"
        Me.lblRF.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRF.Size = New System.Drawing.Size(63, 25)
        Me.lblRF.TabIndex = 3
        Me.lblRF.Text = "Fill 1 :"
        Call InitializeComponentPart2()
        Call InitializeComponentPart3()
        Call InitializeComponentPart4()
        Call InitializeComponentPart5()
        Call InitializeComponentPart6()

    End Sub
#End Region

End Class
