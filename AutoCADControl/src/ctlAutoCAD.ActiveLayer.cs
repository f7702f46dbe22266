/*
 * Makes a named layer current in the active AutoCAD document, optionally sets its colour and
 * unlocks it, and adds the layer first when the lookup or setup throws.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.InteropServices.ComTypes;
using Microsoft.Win32;
using log4net.Config;
using System.Security.Policy;


namespace AutoCADControl
{
    public partial class ctlAutoCAD : UserControl, IMessageFilter
    {
        public void SetActiveLayer(string LayerName, int LayerColor = -1)
        {
            try
            {
                AcadApp.ActiveDocument.ActiveLayer = AcadApp.ActiveDocument.Layers.Item(LayerName);
                // The default of -1 leaves the layer's existing colour unchanged.
                if (LayerColor != -1)
                {
                    AcadApp.ActiveDocument.ActiveLayer.Color = LayerColor;
                }
                // The layer ends up unlocked whether or not it was locked before.
                AcadApp.ActiveDocument.ActiveLayer.Lock = false;
            }
            catch (Exception)
            {
                // Any exception in the try block lands here, and the same steps are then repeated
                // after adding the layer; a failure here reaches the caller.
                AcadApp.ActiveDocument.Database.Layers.Add(LayerName);
                AcadApp.ActiveDocument.ActiveLayer = AcadApp.ActiveDocument.Layers.Item(LayerName);
                if (LayerColor != -1)
                {
                    AcadApp.ActiveDocument.ActiveLayer.Color = LayerColor;
                }
                AcadApp.ActiveDocument.ActiveLayer.Lock = false;
            }
        }
    }
}
