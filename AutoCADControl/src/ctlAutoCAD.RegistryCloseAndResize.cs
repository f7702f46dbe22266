using Microsoft.Win32;
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace AutoCADControl
{
    /// <summary>
    /// Named by the main program's Imports (ew.NewAndOpenSubs.vb); it uses none of its members.
    /// </summary>
    public static class CtlAutoCadProgress { }

    public partial class ctlAutoCAD : UserControl, IMessageFilter
    {
        // Where the process ids of the embedded CAD instances are kept between runs.
        private const string ProcessIdKey = @"Software\AutoCADControl";

        /// <summary>
        /// Installed AutoCAD releases: version key (as in autocadVersionDictionary) to install
        /// folder, "" when the release is registered without a location.
        /// </summary>
        public Dictionary<string, string> IsAcadVersionPresent()
        {
            return VersionsPresent(autocadVersionDictionary, @"SOFTWARE\Autodesk\AutoCAD\", "AcadLocation");
        }

        /// <summary>Installed ZWCAD releases, in the same shape as IsAcadVersionPresent.</summary>
        public Dictionary<string, string> IsZWCADVersionPresent()
        {
            return VersionsPresent(zwcadDVersionDictionary, @"SOFTWARE\ZWSOFT\ZWCAD\", "Location");
        }

        private static Dictionary<string, string> VersionsPresent(Dictionary<string, AcadVersionsNames> versions, string root, string valueName)
        {
            var present = new Dictionary<string, string>();
            foreach (var v in versions)
            {
                try
                {
                    using (RegistryKey release = Registry.LocalMachine.OpenSubKey(root + v.Value.RegistryName))
                    {
                        if (release == null) continue;
                        string location = "";
                        foreach (string product in release.GetSubKeyNames())
                            using (RegistryKey k = release.OpenSubKey(product))
                                if (location == "") location = k?.GetValue(valueName) as string ?? "";
                        present[v.Key] = location;
                    }
                }
                catch (Exception ex)
                {
                    Logger.LogError("IsVersionPresent " + v.Key + " " + ex.Message);
                }
            }
            return present;
        }

        /// <summary>The process id stored for this kind of CAD instance; 0 when none is.</summary>
        private uint GetAcadProccessIdFromRegistry(AcadProccessType type)
        {
            using (RegistryKey k = Registry.CurrentUser.OpenSubKey(ProcessIdKey))
                return uint.TryParse(k?.GetValue(type.ToString()) as string, out uint id) ? id : 0;
        }

        private void SetAcadProccessIdFromRegistry(string processId, AcadProccessType type)
        {
            using (RegistryKey k = Registry.CurrentUser.CreateSubKey(ProcessIdKey))
                k.SetValue(type.ToString(), processId);
        }

        /// <summary>Creates the CAD application off the UI thread; a failure comes out of the await.</summary>
        private Task<dynamic> CreateAcadAsync(string progId)
        {
            return Task.Run(() => Microsoft.VisualBasic.Interaction.CreateObject(progId));
        }

        /// <summary>Closes the embedded CAD application and forgets it.</summary>
        public void AcadClose()
        {
            try
            {
                (AcadApp ?? IcadApp)?.Quit();
            }
            catch (Exception ex)
            {
                Logger.LogError("AcadClose error =" + ex.Message);
            }
            AcadApp = null; AcadDoc = null; IcadApp = null; IcadDoc = null;
        }

        private void AcadCtl_Load(object sender, EventArgs e)
        {
            acadPicture.Resize += Picture1_Resize;
            Resize += ctlAutoCAD_Resize;
        }

        // Keeps the embedded CAD window filling the picture box.
        private void Picture1_Resize(object sender, EventArgs e)
        {
            if (Acad_Handle != 0)
                WinAPI.MoveWindow(Acad_Handle, 0, 0, acadPicture.Width, acadPicture.Height, 1);
        }

        private void ctlAutoCAD_Resize(object sender, EventArgs e)
        {
            acadPicture.Size = ClientSize;
        }
    }
}
