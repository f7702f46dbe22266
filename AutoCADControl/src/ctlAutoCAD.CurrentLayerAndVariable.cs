/*
 * Makes a named layer current in the active AutoCAD drawing and sets its colour, creating the
 * layer if fetching it fails; also sets drawing system variables, logging failures instead of
 * throwing.
 */
using System;
using System.Windows.Forms;
using log4net;

namespace AutoCADControl
{
    public partial class ctlAutoCAD : UserControl, IMessageFilter
    {
        // Called to Set AutoCAD Current Layer
        public void SetCurrentLayer(string LayerName, int LayerColor)
        {
            // Define AutoCAD Layer
            string strLayerName = LayerName;
            try
            {
                // Any exception here, from the lookup or from the colour assignment, sends control
                // to the catch block.
                AcadApp.ActiveDocument.ActiveLayer = AcadApp.ActiveDocument.Layers.Item(strLayerName);
                AcadApp.ActiveDocument.ActiveLayer.color = LayerColor;
            }
            catch (System.Exception)
            {
                // Exceptions inside this fallback are not caught and reach the caller.
                dynamic objDocument = AcadApp.ActiveDocument.Database;
                objDocument.Layers.Add(strLayerName);
                AcadApp.ActiveDocument.ActiveLayer = AcadApp.ActiveDocument.Layers.Item(strLayerName);
                AcadApp.ActiveDocument.ActiveLayer.color = LayerColor;
            }


        }
        // Sets a System Variable in AutoCAD
        public void SetVariable(string par1, short par2)
        {
            try
            {
                AcadApp.ActiveDocument.SetVariable(par1, par2);
            }
            catch (System.Exception e)
            {
                // Only the message is logged, and the caller gets no sign that the variable was
                // not set.
                Logger.LogError("SetVariable error =" + e.Message);
            }
        }
    }
}
