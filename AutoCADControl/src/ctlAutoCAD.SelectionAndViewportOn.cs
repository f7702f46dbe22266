/*
 * Drives the hosted AutoCAD application's active document through late-bound COM calls: it prompts
 * for a point, lets the user pick entities on screen, selects entities by layer, and switches a
 * viewport on or off. Each method swallows any exception it hits. Both selection methods use the
 * set name "Test1" and delete any existing set of that name before adding a new one, so each call
 * starts fresh.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using AutoCADControl;

namespace AutoCADControl
{
    public partial class ctlAutoCAD : UserControl, IMessageFilter
    {

        public void UtilityGetPoint()
        {
            Double[] pt0 = new double[3];
            try
            {
                // A null base point draws no rubber-band line; cancelling the prompt throws, which
                // is ignored.
                AcadApp.ActiveDocument.Utility.GetPoint(null,"Line: from point/(Esc)nd:");
            }
            catch (Exception)
            {
            }
           
        }

        public void GetEntitySelection()
        {
            //'関数（GetSelection）					測定エリアを選択
            dynamic Sset = AcadApp.ActiveDocument.SelectionSets;
            dynamic Objset = null;

            try
            {
                // Item throws when no "Test1" set exists, leaving Objset null.
                Objset = Sset.Item("Test1");
            }
            catch 
            {

            }
            if (Objset != null)
            {
                Objset.Delete();
            }
            Objset = AcadApp.ActiveDocument.SelectionSets.Add("Test1");

            Objset.SelectOnScreen();
            try
            {
                // Item throws when nothing was picked on screen.
                Objset.Item(0);
            }
            catch
            {

            }
            // Deleting afterwards frees the name for the next call.
            Objset.Delete();
        }

        public void SelectLayer()
        {
            dynamic Sset = AcadApp.ActiveDocument.SelectionSets;
            dynamic Objset = null;
            try
            {
                try
                {
                    Sset.Item("Test1").Delete();
                }
                catch
                {

                }
                Objset = AcadApp.ActiveDocument.SelectionSets.Add("Test1");
                Int32[] filterType = new Int32[1];
                // DXF group code 8 filters on layer name, so with "0" only layer 0 entities match.
                filterType[0] = 8;
                Double[] pt1 = new double[2];
                Double[] pt2 = new double[2];
                Object[] filterData = new Object[1];
                filterData[0] = "0";
                // Mode 5 selects from the whole drawing, so the two points are not used.
                Objset.select(
                    5,
                    pt1,
                    pt2,
                    filterType,
                    filterData);
            }
            catch (Exception)
            {
            }
          


        }
        public void ViewPortOn(dynamic pview, bool flag)
        {
			//flag = True:ViewPortOn,flag = False:ViewPortOff
			try
			{
                // True shows the viewport's contents, false hides them.
                pview.ViewportOn = flag;
			} catch (Exception)
			{
			}
			
        }
    }
}
