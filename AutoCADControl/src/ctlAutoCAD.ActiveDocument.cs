/*
 * Forwards document calls to the late-bound application object in AcadApp, always through its
 * ActiveDocument. Most methods swallow failures or return a default, while OpenAcadDoc logs and
 * rethrows.
 */
using System;
using System.Windows.Forms;

namespace AutoCADControl
{
    public partial class ctlAutoCAD : UserControl, IMessageFilter
    {
        /// <summary>
        /// Bound at run time, so member errors surface only as exceptions inside each method's try
        /// block; it must be assigned before any call.
        /// </summary>
        public dynamic AcadApp;

        public void NewDocument(string docname)
        {
            try{AcadApp.ActiveDocument.New(docname);}catch (Exception ex){}
        }
        public void OpenAcadDoc(string docname)
        {
            try
            {
               AcadApp.ActiveDocument.Open(docname);
            }
            catch (Exception ex)
            {
                // Unlike its sibling methods, the failure is logged and then propagated to the
                // caller.
                Logger.LogError("OpenAcadDoc error =" + ex.Message);
                throw ex;
            }
            
        }
        public string ActiveDocumentWindowTitle()
        {
            string strTitle = string.Empty;
            try {
                strTitle = AcadApp.ActiveDocument.WindowTitle;
                return strTitle;
            }
            catch(Exception ex) {
                Logger.LogError("WindowTitle error =" + ex.Message);
                // Any failure yields the initial empty string, not null.
                return strTitle;
                
            }
        }
        public void InializeUserInput(int bits, string keyword = "")
        {
            try { AcadApp.ActiveDocument.Utility.InitializeUserInput(bits, keyword); }
            catch (Exception ex) { }
        }
        public object GetPoint(object point = null, string prompt = "")
        {
            try {
               // A null point passes Type.Missing, so the optional base point is omitted rather
               // than sent as null; any failure returns null.
               return point == null ? AcadApp.ActiveDocument.Utility.GetPoint(System.Type.Missing, prompt) : AcadApp.ActiveDocument.Utility.GetPoint(point, prompt);
            }
            catch (Exception ex) { return null; }
        }

        public void CheckMSpace()
        {
            try
            {
                if (AcadApp.ActiveDocument.MSpace = true) AcadApp.ActiveDocument.MSpace = false;
            }
            catch (Exception ex) { }
           
        }
    }
}
