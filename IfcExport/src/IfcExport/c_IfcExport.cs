/*
 * A WinForms control that shows a tree with Surfaces and Pipelines and exports the checked entries
 * to IFC or LandXML. Init stores the database base path, and ReloadDb builds the tree from the
 * ".pip" file, listing items under Sewage, Drainage, Water supply and Cables. The check state of
 * each node is held in its StateImageKey ("Chk-True.png", "Chk-False.png" or "Chk-Half.png").
 * Clicks on the state image, double clicks and the space bar toggle it through
 * UpdateCheckBoxState, which pushes the state down to children and recomputes it up through the
 * parents. ExportToIfc and ExportToLandXML read these keys, ask for a target file and pass the
 * checked items and the base path to SDIfcLibrary.
 */
namespace IfcExport
{
	using System;
	using System.IO;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Drawing;
	using System.Windows.Forms;
	using System.Windows.Forms.Design;

	using IfcDabaBase;

	#region GUI Controls

	/// <summary>
	/// Summary description for ctlIfcExport.
	/// </summary>
	public class ctlIfcExport : System.Windows.Forms.UserControl
	{
		#region Diplomski Kod

		/// <summary>
		/// Base path without an extension; ".pip", ".cor", ".tri" and ".tco" are added to it to
		/// find the database files.
		/// </summary>
		private string dbFilePath;
		/// <summary>
		/// Set by ReloadDb only when the ".pip" file exists; it is searched by name in
		/// FindPipeLineItemByName.
		/// </summary>
		private List<PipelineItem> pipelinesItems;
		/// <summary>
		/// Created in ReloadDb and cleared and refilled by GetCheckedPipeLineItems, so ReloadDb
		/// (through Init) has to run before any export.
		/// </summary>
		private List<PipelineItem> checkedPipeLinesItems;
		private IfcDBItems ifcDBItem;

		/// <summary>
		/// Set in ReloadDb. Empty category nodes are detached from the tree there, but these fields
		/// still hold them, with no children.
		/// </summary>
		private System.Windows.Forms.TreeNode nodeRootSurfaces; 
		private System.Windows.Forms.TreeNode nodeTopo;
		private System.Windows.Forms.TreeNode nodeDesign;
		private System.Windows.Forms.TreeNode nodeRootPipes;
		private System.Windows.Forms.TreeNode nodeSewage;
		private System.Windows.Forms.TreeNode nodeDrainage;
		private System.Windows.Forms.TreeNode nodeWaterSupply;
		private System.Windows.Forms.TreeNode nodeCables;

		/// <summary>
		/// Returns false, with no dialog, when nothing is selected. Surfaces count as selected
		/// through the root key, and pipelines count when any item under any category is checked.
		/// </summary>
		public bool ExportToIfc(ref ResultMessageId resultMessageId )
		{
			bool exported = false;

			bool saveSurfaces = false;
			if(this.nodeRootSurfaces.StateImageKey == "Chk-True.png")
			{
				saveSurfaces = true;
			}

			bool savePipelines = false;
			if(this.nodeRootPipes != null)
			{
				if (this.nodeWaterSupply != null)
				{		
					for (int i = 0; i < nodeWaterSupply.Nodes.Count; i++)
					{
						if(this.nodeWaterSupply.Nodes[i].StateImageKey == "Chk-True.png")
						{
							savePipelines = true;
						}
					}
				}
				if (this.nodeCables != null)
				{
					for (int i = 0; i < nodeCables.Nodes.Count; i++)
					{
						if(this.nodeCables.Nodes[i].StateImageKey == "Chk-True.png")
						{
							savePipelines = true;
						}
					}
				}
				if (this.nodeDrainage != null)
				{
					for (int i = 0; i < nodeDrainage.Nodes.Count; i++)
					{
						if(this.nodeDrainage.Nodes[i].StateImageKey == "Chk-True.png")
						{
							savePipelines = true;
						}
					}
				}
				if (this.nodeSewage != null)
				{						
					for (int i = 0; i < nodeSewage.Nodes.Count; i++)
					{
						if(this.nodeSewage.Nodes[i].StateImageKey == "Chk-True.png")
						{
							savePipelines = true;
						}
					}
				}
			}


			// Nothing selected, so there is nothing to export.
			if(!saveSurfaces && !savePipelines)
			{
				return false;
			}
			// Gives up only when surfaces are the sole selection and their files are not usable.
			// If pipelines are also selected, the export still goes ahead.
			if (saveSurfaces &&
				!this.allowSavingSurfaces(ref resultMessageId) &&
				!savePipelines)
			{
				return false;
			}

			DialogResult dlgRes = DialogResult.No;
			bool exportedToIFC = false;	
		
			string var_File = "";
			// The filter set in the designer (IFC and LandXML) is replaced here with IFC only.
			saveFileDialogIfcLandXml.FileName = var_File;
			saveFileDialogIfcLandXml.Filter = "IFC (Industry Foundation Classes)|*.ifc";		
		
			dlgRes = saveFileDialogIfcLandXml.ShowDialog();
			// A cancelled dialog leaves exported false.
			if (dlgRes == DialogResult.OK)
			{
				var_File = saveFileDialogIfcLandXml.FileName;					
				
				// Export TCO, TRI, COR to IFC
				exportedToIFC = this.ExportPipTriCorTcoToIfc(this.dbFilePath, var_File, ref resultMessageId);
				exported = exportedToIFC;
			}

			return exported;
		}
		/// <summary>
		/// Surface files must be usable (see allowSavingSurfaces), and the Surfaces root must be
		/// checked. When Surfaces is unchecked it returns false and leaves resultMessageId as it
		/// is.
		/// </summary>
		public bool ExportToLandXML(ref ResultMessageId resultMessageId)
		{
			bool exported = false;
			if(this.allowSavingSurfaces(ref resultMessageId))
			{
				if (nodeRootSurfaces.StateImageKey == "Chk-True.png")
				{
					DialogResult dlgRes = DialogResult.No;		
		
					string var_File = "";
					saveFileDialogIfcLandXml.FileName = var_File;
					saveFileDialogIfcLandXml.Filter = "LandXML|*.xml";		
		
					dlgRes = saveFileDialogIfcLandXml.ShowDialog();
					if (dlgRes == DialogResult.OK)
					{
						var_File = saveFileDialogIfcLandXml.FileName;					
						
						// Export TRI, COR, TCO to LandXML
						string var_Cor = this.dbFilePath + ".cor";
						string var_Tri = this.dbFilePath + ".tri";
						string var_Tco = this.dbFilePath + ".tco";
						exported = this.TriCorSurfacesToLandXML(var_Cor, var_Tri, var_Tco, var_File, ref resultMessageId);
					}
				}
			}
			else
			{
				resultMessageId = ResultMessageId.SurfaceFilesDontExist;
			}
			return exported;
			
		}


		/// <summary>
		/// Returns true once the library call returns; the outcome of the export itself is only
		/// reported through resultMessageId.
		/// </summary>
		private bool ExportPipTriCorTcoToIfc(string dbFilePath, string newIFCfilname, ref ResultMessageId resultMessageId)
		{
			SDIfcLibrary ifcLibrary = new SDIfcLibrary();
			// All of those fields add to checkedPipeLineItems
			this.checkedPipeLinesItems = this.GetCheckedPipeLineItems();
			
			// The surfaces flag comes from the root key alone, even when allowSavingSurfaces
			// failed in ExportToIfc.
			bool saveTIN = false;
			if(this.nodeRootSurfaces.StateImageKey == "Chk-True.png")
			{
				saveTIN = true;
			}
			
			ifcLibrary.ExportPipTriCorTcoToIFC(this.checkedPipeLinesItems, dbFilePath, saveTIN, newIFCfilname, ref resultMessageId);
			return true;
		}
		private bool TriCorSurfacesToLandXML(string corFile, string triFile, string tcoFile, string landXmlFilePath, ref ResultMessageId resultMessageId)
		{
			SDIfcLibrary ifcLibrary = new SDIfcLibrary();
			return ifcLibrary.TriCorSurfacesToLandXML(corFile, triFile, tcoFile, landXmlFilePath, ref resultMessageId);
		}

		/// <summary>
		/// Must run before any export, because it creates the tree and the checked-items list.
		/// </summary>
		public void Init(string dbFile)
		{
			this.dbFilePath = dbFile;
			this.ReloadDb(this.dbFilePath);
		}
		#endregion
		
		protected internal System.Windows.Forms.ImageList imageList3StatesCheckBoxes;
		protected internal System.Windows.Forms.ImageList imageListIFC;

		public ctlIfcExport()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

			// Dark background to go with the Gainsboro text color set in the designer.
			treeView1.BackColor = Color.FromArgb(45, 45, 48);
		}
		/// <summary>
		/// Linear search that returns the first item with that name, so duplicate names resolve to
		/// the first one; returns null when no item matches.
		/// </summary>
		private PipelineItem FindPipeLineItemByName(string pipeName)
		{
			for (int i = 0; i < this.pipelinesItems.Count; i++)
			{
				if(this.pipelinesItems[i].Name == pipeName)
				{
					return this.pipelinesItems[i];
				}
			}
			return null;
		}
		/// <summary>
		/// Reuses the field list and returns it, so the caller's assignment points at the same
		/// list. Items are collected in the order Sewage, Drainage, Water supply, Cables.
		/// </summary>
		private List<PipelineItem> GetCheckedPipeLineItems()
		{
			this.checkedPipeLinesItems.Clear();

			for (int i = 0; i < nodeSewage.Nodes.Count; i++)
			{
				TreeNode nodeTemp = nodeSewage.Nodes[i];
				if(nodeTemp.StateImageKey == "Chk-True.png")
				{
					PipelineItem pipelineItem = FindPipeLineItemByName(nodeTemp.Text);
					this.checkedPipeLinesItems.Add(pipelineItem);
				}
			}
			for (int i = 0; i < nodeDrainage.Nodes.Count; i++)
			{
				TreeNode nodeTemp = nodeDrainage.Nodes[i];
				if(nodeTemp.StateImageKey == "Chk-True.png")
				{
					PipelineItem pipelineItem = FindPipeLineItemByName(nodeTemp.Text);
					this.checkedPipeLinesItems.Add(pipelineItem);
				}
			}
			for (int i = 0; i < nodeWaterSupply.Nodes.Count; i++)
			{
				TreeNode nodeTemp = nodeWaterSupply.Nodes[i];
				if(nodeTemp.StateImageKey == "Chk-True.png")
				{
					PipelineItem pipelineItem = FindPipeLineItemByName(nodeTemp.Text);
					this.checkedPipeLinesItems.Add(pipelineItem);
				}
			}
			for (int i = 0; i < nodeCables.Nodes.Count; i++)
			{
				TreeNode nodeTemp = nodeCables.Nodes[i];
				if(nodeTemp.StateImageKey == "Chk-True.png")
				{
					PipelineItem pipelineItem = FindPipeLineItemByName(nodeTemp.Text);
					this.checkedPipeLinesItems.Add(pipelineItem);
				}
			}

			return this.checkedPipeLinesItems;
		}

		/// <summary>
		/// Any exception from collecting the items or from the library is turned into false.
		/// </summary>
		private bool ExportPipToIfc()
		{
			try
			{
				// All of those fields add to checkedPipeLineItems
				this.checkedPipeLinesItems = this.GetCheckedPipeLineItems();	

				SDIfcLibrary ifcLibrary = new SDIfcLibrary();
				return ifcLibrary.ExportPipToIFC(this.checkedPipeLinesItems);
			}
			catch (Exception)
			{
				return false;
			}
		}
		private bool ExportTriCorSurfacesToIFC(string dbFilePath, ref ResultMessageId resultMessageId)
		{
			SDIfcLibrary ifcLibrary = new SDIfcLibrary();
			return ifcLibrary.TriCorSurfacesToIFC(dbFilePath, ref resultMessageId);
		}

		private void ctlIfcExport_Load(object sender, EventArgs e)
		{
		}
		/// <summary>
		/// Sets the native Checked flag at every depth. Each set raises AfterCheck with Action
		/// Unknown, so the handler does not recurse again.
		/// </summary>
		private void CheckAllChildNodes ( TreeNode treeNode, bool nodeChecked )
		{
			foreach ( TreeNode tn in treeNode.Nodes )
			{
				tn.Checked = nodeChecked;
				if ( tn.Nodes.Count > 0 )
				{
					this.CheckAllChildNodes(tn, nodeChecked);
				}
			}
 
		
		}

		#region TreeViewEvents
		/// <summary>
		/// Works on the native Checked flag, which is separate from the StateImageKey state that
		/// the exports read.
		/// </summary>
		private void treeView1_AfterCheck_1(object sender, TreeViewEventArgs e)
		{
			// Only user actions spread downward; programmatic sets come back with Action Unknown
			// and stop here.
			if( e.Action != TreeViewAction.Unknown)
			{
				if(e.Node.Nodes.Count > 0)
				{
					this.CheckAllChildNodes(e.Node, e.Node.Checked);
				}
			}

			// The parent is updated only when all children agree; with mixed children it keeps its
			// current state. Setting it raises AfterCheck again, which can then update the root.
			if(e.Node.Level == 1 || e.Node.Level == 2)
			{
				// check Surface 
				TreeNode nodeParent = e.Node.Parent;
				int allChildren = nodeParent.Nodes.Count;
				int unchecked_Children = 0;
				int checked_Children = 0;

				for (int i = 0; i < nodeParent.Nodes.Count; i++)
				{
					if(!nodeParent.Nodes[i].Checked)
					{
						unchecked_Children++;
					}
					else
					{
						checked_Children++;
					}
				}
				if(unchecked_Children == allChildren) 
				{
					nodeParent.Checked = false;
				}

				if(checked_Children == allChildren)
				{
					nodeParent.Checked = true;
				}
			}
		}
		private void treeView1_BeforeCheck(object sender, TreeViewCancelEventArgs e)
		{

		}
		private void treeView1_AfterCheck(object sender, TreeViewEventArgs e)
		{
		}

		#endregion
		/// <summary>
		/// Returns true only when the ".tri" file exists and has at least 3 lines. A missing ".cor"
		/// or ".tco" only sets the message, so the result can be true while resultMessageId says
		/// SurfaceFilesDontExist.
		/// </summary>
		private bool allowSavingSurfaces(ref ResultMessageId resultMessageId)
		{
			bool allowSaving = false;
			
			string var_Cor = this.dbFilePath + ".cor";
			string var_Tri = this.dbFilePath + ".tri";
			string var_Tco = this.dbFilePath + ".tco";
			bool expCor = false;
			bool expTri = false;
			bool expTco = false;			

			// check if the COR file exists
			if(File.Exists(var_Cor))
			{
				expCor = true;				
			}
			else
			{
				resultMessageId = ResultMessageId.SurfaceFilesDontExist;
			}

			// check if the TRI file exists
			if(File.Exists(var_Tri))
			{
				expTri = true;
			}
			else
			{
				resultMessageId = ResultMessageId.SurfaceFilesDontExist;
			}		

			// check if the TCO file exists
			if(File.Exists(var_Tco))
			{
				expTco = true;
			}
			else
			{
				resultMessageId = ResultMessageId.SurfaceFilesDontExist;
			}

			if(!expCor && !expTri && !expTco)
			{
				allowSaving = false;
				resultMessageId = ResultMessageId.SurfaceFilesDontExist;
			}
			
			// tri file is a doorway
			if(!expTri)
			{
				allowSaving = false;
			}
			else
			{
				string[] var_TempFileLines = File.ReadAllLines(var_Tri);
				List<Triangle> trisTemp = new List<Triangle>();
				// E.g. a ".tri" file with 2 lines gives false even when all three files exist, and
				// the message is left unchanged.
				if(var_TempFileLines.Length < 3)
				{
					allowSaving = false;
				}
				else
				{
					allowSaving = true;
				}				
			}

			return allowSaving;
		}

		/// <summary>
		/// Rebuilds the whole tree. Every node starts checked, then empty categories are removed
		/// and Pipelines and Surfaces are unchecked when they have nothing to export.
		/// </summary>
		private void ReloadDb(string dbFilePath)
		{
			// A new list is made so that GetCheckedPipeLineItems has one to clear.
			this.checkedPipeLinesItems = new List<PipelineItem>();
			
			this.treeView1.Nodes.Clear();
			
			// create TreeNodes
			this.nodeRootSurfaces = this.treeView1.Nodes.Add("Surfaces");
			this.nodeRootSurfaces.ImageKey = "surface.png";
			this.nodeRootSurfaces.SelectedImageKey = "surface.png";

			this.nodeRootPipes = this.treeView1.Nodes.Add("Pipelines");
			this.nodeRootPipes.ImageKey = "pip.png";
			this.nodeRootPipes.SelectedImageKey = "pip.png";

			this.nodeSewage = this.nodeRootPipes.Nodes.Add("Sewage");
			this.nodeSewage.ImageKey = "pip-sewage.png";
			this.nodeSewage.SelectedImageKey = "pip-sewage.png";

			this.nodeDrainage = this.nodeRootPipes.Nodes.Add("Drainage");
			this.nodeDrainage.ImageKey = "pip-drainage.png";
			this.nodeDrainage.SelectedImageKey = "pip-drainage.png";

			this.nodeWaterSupply = this.nodeRootPipes.Nodes.Add("Water supply");
			this.nodeWaterSupply.ImageKey = "pip-water.png";
			this.nodeWaterSupply.SelectedImageKey = "pip-water.png";

			this.nodeCables = this.nodeRootPipes.Nodes.Add("Cables");
			this.nodeCables.ImageKey = "pip-cables.png";
			this.nodeCables.SelectedImageKey = "pip-cables.png";

			this.nodeRootSurfaces.StateImageKey = "Chk-True.png";
			this.nodeRootPipes.StateImageKey = "Chk-True.png";
			this.nodeSewage.StateImageKey = "Chk-True.png";
			this.nodeDrainage.StateImageKey = "Chk-True.png";
			this.nodeWaterSupply.StateImageKey = "Chk-True.png";
			this.nodeCables.StateImageKey = "Chk-True.png";

			// Any exception is swallowed, so the tree can be left partly built.
			try
			{
				this.ifcDBItem = new IfcDBItems();
				
				string dbPipFilePath = dbFilePath + ".pip";

				if (File.Exists(dbPipFilePath))
				{
					this.pipelinesItems = this.ifcDBItem.GetPipelineItems(dbPipFilePath);
					if(this.pipelinesItems != null)
					{
						for (int i = 0; i < this.pipelinesItems.Count; i++)
						{
							// Matches the type by its ToString name; items of any other type get
							// no node.
							if(this.pipelinesItems[i].Type.ToString() == "Sewage")
							{
								TreeNode nodeTemp = this.nodeSewage.Nodes.Add(this.pipelinesItems[i].Name);
								nodeTemp.ImageKey = "pip-sewage.png";
								nodeTemp.SelectedImageKey = "pip-sewage.png";
								nodeTemp.StateImageKey = "Chk-True.png";
							}
							else if(this.pipelinesItems[i].Type.ToString() == "Drainage")
							{
								TreeNode nodeTemp = this.nodeDrainage.Nodes.Add(this.pipelinesItems[i].Name);
								nodeTemp.ImageKey = "pip-drainage.png";
								nodeTemp.SelectedImageKey = "pip-drainage.png";
								nodeTemp.StateImageKey = "Chk-True.png";
							}
							else if(this.pipelinesItems[i].Type.ToString() == "WaterSupply")
							{
								TreeNode nodeTemp = this.nodeWaterSupply.Nodes.Add(this.pipelinesItems[i].Name);
								nodeTemp.ImageKey = "pip-water.png";
								nodeTemp.SelectedImageKey = "pip-water.png";
								nodeTemp.StateImageKey = "Chk-True.png";
							}
							else if(this.pipelinesItems[i].Type.ToString() == "Cables")
							{
								TreeNode nodeTemp = this.nodeCables.Nodes.Add(this.pipelinesItems[i].Name);
								nodeTemp.ImageKey = "pip-cables.png";
								nodeTemp.SelectedImageKey = "pip-cables.png";
								nodeTemp.StateImageKey = "Chk-True.png";
							}
						}
					}			
					
				}

				// Removing empty categories keeps them out of the tree; the category loops in
				// ExportToIfc then find no children in them.
				if(this.nodeSewage.Nodes.Count == 0)
					this.nodeSewage.Remove();
				if(this.nodeDrainage.Nodes.Count == 0)
					this.nodeDrainage.Remove();
				if(this.nodeWaterSupply.Nodes.Count == 0)
					this.nodeWaterSupply.Remove();
				if(this.nodeCables.Nodes.Count == 0)
					this.nodeCables.Remove();

				// With no categories left, the Pipelines root starts unchecked.
				if(this.nodeRootPipes.Nodes.Count == 0)
					this.nodeRootPipes.StateImageKey = "Chk-False.png";

				ResultMessageId resultMessageId = ResultMessageId.None;
				// Surfaces starts unchecked when the ".tri" file is missing or too short.
				if(!this.allowSavingSurfaces(ref resultMessageId))
				{
					this.nodeRootSurfaces.StateImageKey = "Chk-False.png";
				}

				this.treeView1.ExpandAll();
			}
			catch (Exception)
			{
			}
		}

		private void reloadDBToolStripMenuItem_Click(object sender, EventArgs e)
		{
		}
		private void saveToIFCOrLandXML()
		{
		}	

		private void saveToIFCOrLandXMLToolStripMenuItem_Click(object sender, EventArgs e)
		{				
		}

		private void menuStrip1_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
		{

		}
		/// <summary>
		/// Blocks the native check on Surfaces when its files are not usable, and on level-1 nodes
		/// with no children. Nodes are matched by their text.
		/// </summary>
		private void treeView1_BeforeCheck_1(object sender, TreeViewCancelEventArgs e)
		{
			if(e.Node.Text == this.nodeRootSurfaces.Text)
			{
				ResultMessageId resultMessageId = ResultMessageId.None;
				if(!this.allowSavingSurfaces(ref resultMessageId))
				{	
					e.Cancel = true;
				}
			}
			if(e.Node.Level == 1 && e.Node.Nodes.Count == 0)
			{
				e.Cancel = true;
			}
		}

		private void treeView1_NodeMouseDoubleClick(object sender, TreeNodeMouseClickEventArgs e)
		{
			this.TryUpdateTreeViewCheckBoxState(e);
		}

		/// <summary>
		/// Only a hit on the state image toggles the node; clicks on the plus/minus box are
		/// ignored.
		/// </summary>
		private void TryUpdateTreeViewCheckBoxState(TreeNodeMouseClickEventArgs e)
		{
			TreeViewHitTestInfo info = treeView1.HitTest(e.Location);

			if(info.Location != TreeViewHitTestLocations.PlusMinus)
			{
				if(info.Location == TreeViewHitTestLocations.StateImage)
				{
					this.UpdateCheckBoxState(e.Node);
				}
			}
		}
		private void treeView1_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
		{
			this.TryUpdateTreeViewCheckBoxState(e);
		}

		/// <summary>
		/// Toggles by StateImageKey: True becomes False, and False or Half becomes True. The new
		/// state is copied to children and grandchildren, which covers root, category and item, and
		/// then the parents are recomputed. Nodes are identified by their text.
		/// </summary>
		private void UpdateCheckBoxState(TreeNode treeNode)
		{	
			// A Pipelines root with no categories can't be toggled.
			if(treeNode.Text == "Pipelines" && treeNode.Nodes.Count == 0)
			{
				return;
			}
			ResultMessageId resultMessageId = ResultMessageId.None;
			// Reads the surface files from disk on every toggle, whichever node is clicked.
			bool allowSaveNodeSurfaces = this.allowSavingSurfaces(ref resultMessageId);
			if(treeNode.Text == "Surfaces")
			{
				if(!allowSaveNodeSurfaces)
				{
					return;
				}
			}
			
			if(treeNode.StateImageKey == "Chk-True.png")
			{
				treeNode.StateImageKey = "Chk-False.png";
				
				for (int i = 0; i < treeNode.Nodes.Count; i++)
				{
					TreeNode tempChildNode = treeNode.Nodes[i];
					tempChildNode.StateImageKey = "Chk-False.png";
					for (int j = 0; j < tempChildNode.Nodes.Count; j++)
					{
						tempChildNode.Nodes[j].StateImageKey = "Chk-False.png";
					}
				}

				if(treeNode.Parent != null)
				{
					TreeNode parent = treeNode.Parent;
					this.UpdateParentStateImageKey(parent);
				}
			}
			else if(treeNode.StateImageKey == "Chk-False.png" || treeNode.StateImageKey == "Chk-Half.png")
			{
				treeNode.StateImageKey = "Chk-True.png";

				for (int i = 0; i < treeNode.Nodes.Count; i++)
				{
					TreeNode tempChildNode = treeNode.Nodes[i];
					tempChildNode.StateImageKey = "Chk-True.png";
					for (int j = 0; j < tempChildNode.Nodes.Count; j++)
					{
						tempChildNode.Nodes[j].StateImageKey = "Chk-True.png";
					}
				}
				
				if(treeNode.Parent != null)
				{
					TreeNode parent = treeNode.Parent;
					this.UpdateParentStateImageKey(parent);
				}
			}
		}
		/// <summary>
		/// All children True gives True, all False gives False, and anything else gives Half; then
		/// it repeats for the next parent up. E.g. a category with items (True, False, True)
		/// becomes Half, and a root with categories (Half, True) also becomes Half.
		/// </summary>
		private void UpdateParentStateImageKey(TreeNode parent)
		{
			int allChildren = parent.Nodes.Count;
			int currChildrenHalfChecked = 0;
			int currChildrenUnchecked = 0;
			int currChildrenChecked = 0;

			for (int i = 0; i < parent.Nodes.Count; i++)
			{
				TreeNode tempChildNode = parent.Nodes[i];
				if(tempChildNode.StateImageKey == "Chk-False.png")
				{
					currChildrenUnchecked++;
				}
				else if(tempChildNode.StateImageKey == "Chk-Half.png")
				{
					currChildrenHalfChecked++;
				}
				else if(tempChildNode.StateImageKey == "Chk-True.png")
				{
					currChildrenChecked++;
				}			
			}
			
			if(currChildrenChecked == allChildren)
			{
				parent.StateImageKey = "Chk-True.png";
			}
			else if(currChildrenUnchecked == allChildren)
			{
				parent.StateImageKey = "Chk-False.png";
			}
			else
			{
				parent.StateImageKey = "Chk-Half.png";
			}
			if(parent.Parent != null)
			{
				TreeNode parentParent = parent.Parent;
				this.UpdateParentStateImageKey(parentParent);
			}
		}
		private void treeView1_KeyPress(object sender, KeyPressEventArgs e)
		{
			// 32 is the space key; it toggles the selected node like a click on its state image.
			if(e.KeyChar == 32)
			{
				if(treeView1.SelectedNode != null)
				{
					this.UpdateCheckBoxState(treeView1.SelectedNode);
				}
			}
		}
		private void treeView1_Click(object sender, EventArgs e)
		{
		}

		#region Component Designer generated code

		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;
		/// <summary>
		/// The check boxes are drawn from imageList3StatesCheckBoxes through StateImageKey.
		/// </summary>
		private NoClickTree treeView1;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
		private System.Windows.Forms.SaveFileDialog saveFileDialogIfcLandXml;
		
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ctlIfcExport));
			this.saveFileDialogIfcLandXml = new System.Windows.Forms.SaveFileDialog();
			this.treeView1 = new IfcExport.NoClickTree();
			this.imageListIFC = new System.Windows.Forms.ImageList(this.components);
			this.imageList3StatesCheckBoxes = new System.Windows.Forms.ImageList(this.components);
			this.SuspendLayout();
			// 
			// saveFileDialogIfcLandXml
			// 
			this.saveFileDialogIfcLandXml.Filter = "IFC (Industry Foundation Classes)|*.ifc|LandXML|*.xml";
			// 
			// treeView1
			// 
			this.treeView1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.treeView1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
			this.treeView1.ForeColor = System.Drawing.Color.Gainsboro;
			this.treeView1.HideSelection = false;
			this.treeView1.ImageIndex = 1;
			this.treeView1.ImageList = this.imageListIFC;
			this.treeView1.Location = new System.Drawing.Point(0, 0);
			this.treeView1.Margin = new System.Windows.Forms.Padding(2);
			this.treeView1.Name = "treeView1";
			this.treeView1.SelectedImageIndex = 1;
			this.treeView1.Size = new System.Drawing.Size(507, 396);
			this.treeView1.StateImageList = this.imageList3StatesCheckBoxes;
			this.treeView1.TabIndex = 0;
			this.treeView1.BeforeCheck += new System.Windows.Forms.TreeViewCancelEventHandler(this.treeView1_BeforeCheck_1);
			this.treeView1.AfterCheck += new System.Windows.Forms.TreeViewEventHandler(this.treeView1_AfterCheck_1);
			this.treeView1.NodeMouseClick += new System.Windows.Forms.TreeNodeMouseClickEventHandler(this.treeView1_NodeMouseClick);
			this.treeView1.NodeMouseDoubleClick += new System.Windows.Forms.TreeNodeMouseClickEventHandler(this.treeView1_NodeMouseDoubleClick);
			this.treeView1.Click += new System.EventHandler(this.treeView1_Click);
			this.treeView1.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.treeView1_KeyPress);
			// 
			// imageListIFC
			// 
			this.imageListIFC.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListIFC.ImageStream")));
			this.imageListIFC.TransparentColor = System.Drawing.Color.Transparent;
			this.imageListIFC.Images.SetKeyName(0, "pip-cables.png");
			this.imageListIFC.Images.SetKeyName(1, "pip-sewage.png");
			this.imageListIFC.Images.SetKeyName(2, "pip-drainage.png");
			this.imageListIFC.Images.SetKeyName(3, "pip-water.png");
			this.imageListIFC.Images.SetKeyName(4, "surface.png");
			this.imageListIFC.Images.SetKeyName(5, "pip.png");
			// 
			// imageList3StatesCheckBoxes
			// 
			this.imageList3StatesCheckBoxes.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList3StatesCheckBoxes.ImageStream")));
			this.imageList3StatesCheckBoxes.TransparentColor = System.Drawing.Color.Transparent;
			this.imageList3StatesCheckBoxes.Images.SetKeyName(0, "Chk-False.png");
			this.imageList3StatesCheckBoxes.Images.SetKeyName(1, "Chk-True.png");
			this.imageList3StatesCheckBoxes.Images.SetKeyName(2, "Chk-Half.png");
			// 
			// ctlIfcExport
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.treeView1);
			this.Margin = new System.Windows.Forms.Padding(2);
			this.Name = "ctlIfcExport";
			this.Size = new System.Drawing.Size(507, 396);
			this.Load += new System.EventHandler(this.ctlIfcExport_Load);
			this.ResumeLayout(false);

		}
		#endregion


	}
	
	#endregion

	#region NoClickTree 
	/// <summary>
	/// Tree view to leave the checkbox control.
	/// </summary>
	public class NoClickTree : TreeView
	{
		/// <summary>
		/// Every message is passed on to the base TreeView unchanged; the parsed number is not
		/// used.
		/// </summary>
		[System.Security.Permissions.SecurityPermission(
			 System.Security.Permissions.SecurityAction.LinkDemand, Flags=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)]

		protected override void WndProc(ref Message m)
		{
			int.Parse("203", System.Globalization.NumberStyles.HexNumber);				
			base.WndProc(ref m);
		}
	}
	#endregion


}
