/*
 * Adds a named layout to the active drawing through late-bound calls on AcadApp, sets its paper
 * units and makes it the active layout, returning it through the ref parameter. Most failing steps
 * are retried once and logged with a progress flag, and no exception leaves the method.
 */
using System;
using System.Windows.Forms;
using Exception = System.Exception;

namespace AutoCADControl
{
    public partial class ctlAutoCAD : UserControl, IMessageFilter
    {
        public void AddLayout(string lname , ref dynamic Layout)
        {
            // Progress marker put into error logs: 0 before Add, 1 after it, 2 before activation,
            // 3 and 4 around the assignment, 5 after a retried assignment.
            int flag = -1;
            try
            {
                flag = 0;
                Layout = AcadApp.ActiveDocument.Layouts.Add(lname);
                flag = 1;
                if (Layout == null)
                {
                    Logger.LogError("Layout = NULL");
                    Layout = AcadApp.ActiveDocument.Layouts.Add(lname);
                }

                try
                {
                    Layout.PaperUnits = 1; // 1 = millimetres
                }

                catch (Exception)
                {
                    Logger.LogError("PaperUnits = NULL");
                    Layout.PaperUnits = 1; 
                    Logger.LogError("PaperUnits = " + Layout.PaperUnits.ToString());

                }

                flag = 2;
                // Activation is skipped when either the current active layout or the new layout is
                // null.
                if (AcadApp.ActiveDocument.ActiveLayout != null && Layout != null)
                {

                    try
                    {

                        flag = 3;
                        AcadApp.ActiveDocument.ActiveLayout = Layout;

                        flag = 4;
                    }
                    catch (Exception e)
                    {
                        Logger.LogError("AddLayout error 0 =" + e.Message + "Layout name is: " + lname + " and flag= " + flag);
                        AcadApp.ActiveDocument.ActiveLayout = Layout;
                        flag = 5;
                    }
                }

            }
            catch (Exception e)
            {
                // If Add threw, Layout still holds the caller's value, so this retry assigns that
                // value.
                Logger.LogError("AddLayout error 1 =" + e.Message + "Layout name is: " + lname + " and flag= " + flag);
                try
                {
                    // try set it 
                    AcadApp.ActiveDocument.ActiveLayout = Layout;
                    // help to debug
                    Logger.LogError("ActiveLayout 2 = " + AcadApp.ActiveDocument.ActiveLayout.Name);
                    Logger.LogError("Layout Name 2 = " + lname);
                }
                catch (Exception)
                {
                    // Logs the outer exception's message, not the one thrown by the retry.
                    Logger.LogError("AddLayout error 2 =" + e.Message + "Layout name is: " + lname + " and flag= " + flag);
                }
            }
        }




    }
}
