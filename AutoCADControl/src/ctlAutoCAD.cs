/*
 * Hosts a CAD drawing view in a WinForms user control, where a picture box fills the whole
 * control, and holds the state for the connected CAD application, its document and its process
 * ids. The constructor builds the designer layout first and then registers the control with
 * CoRegisterMessageFilter as the COM message filter for the calling thread. It then fills two
 * lookup tables that map version keys to display names, application names and registry names.
 */
using log4net;
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Windows.Forms;

namespace AutoCADControl
{
    public partial class ctlAutoCAD : UserControl, IMessageFilter
    {
        private bool isAcadVersion;
        private bool isBricscadVersion;
        private bool isZwcadVersion;
        private const string IcadVer = "acad3018";
        private string launchAcadVersion;

        private uint acadMainProcessId;
        private uint acadPipesProcessId;
        private object mActiveLayer;

        public dynamic IcadApp;
        public dynamic IcadDoc;
        public object AcadDoc;
        public int Acad_Handle;
        public int tempAcadHandler;

        /// <summary>
        /// Keyed by release year; for example "2021" maps to application name
        /// "AutoCAD.Application.24" and registry name "R24.0", so a year key yields both strings
        /// from one lookup.
        /// </summary>
        public Dictionary<string, AcadVersionsNames> autocadVersionDictionary =
                new Dictionary<string, AcadVersionsNames>();

        /// <summary>
        /// Keys are 4 followed by the last three digits of the year, so "4024" maps to ZWCAD 2024,
        /// whose application name ends in 2024 and whose registry name is "2024".
        /// </summary>
        public Dictionary<string, AcadVersionsNames> zwcadDVersionDictionary =
                new Dictionary<string, AcadVersionsNames>();

        public bool result = true;

        public ctlAutoCAD()
        {
            // Must run first so acadPicture exists and is docked before anything else touches the
            // control.
            InitializeComponent();

            IMessageFilter lMessageFilter;
            // The previously registered filter comes back in lMessageFilter, and the constructor
            // does not keep it.
            CoRegisterMessageFilter(this, out lMessageFilter);

            // Dictionary.Add throws ArgumentException on a repeated key, so every key added here
            // must stay unique or construction fails.
            autocadVersionDictionary.Add("2024",
                new AcadVersionsNames { DisplayName = "AutoCAD 2024",
                            ApplicationName = "AutoCAD.Application.24.3", RegistryName = "R24.3" });
            autocadVersionDictionary.Add("2023",
                new AcadVersionsNames { DisplayName = "AutoCAD 2023",
                            ApplicationName = "AutoCAD.Application.24.2", RegistryName = "R24.2" });
            autocadVersionDictionary.Add("2022",
                new AcadVersionsNames { DisplayName = "AutoCAD 2022",
                            ApplicationName = "AutoCAD.Application.24.1", RegistryName = "R24.1" });
            autocadVersionDictionary.Add("2021",
                new AcadVersionsNames { DisplayName = "AutoCAD 2021",
                            ApplicationName = "AutoCAD.Application.24", RegistryName = "R24.0" });
            autocadVersionDictionary.Add("2020",
                new AcadVersionsNames { DisplayName = "AutoCAD 2020",
                            ApplicationName = "AutoCAD.Application.23.1", RegistryName = "R23.1" });
            autocadVersionDictionary.Add("2019",
                new AcadVersionsNames { DisplayName = "AutoCAD 2019",
                            ApplicationName = "AutoCAD.Application.23", RegistryName = "R23.0" });
            autocadVersionDictionary.Add("2018",
                new AcadVersionsNames { DisplayName = "AutoCAD 2018",
                            ApplicationName = "AutoCAD.Application.22", RegistryName = "R22.0" });
            autocadVersionDictionary.Add("2017",
                new AcadVersionsNames { DisplayName = "AutoCAD 2017",
                            ApplicationName = "AutoCAD.Application.21", RegistryName = "R21.0" });

            zwcadDVersionDictionary.Add("4024",
                new AcadVersionsNames
                {
                    DisplayName = "ZWCAD 2024",
                    ApplicationName = "ZWCAD.Application.2024",
                    RegistryName = "2024"
                });
            zwcadDVersionDictionary.Add("4023",
                new AcadVersionsNames
                {
                    DisplayName = "ZWCAD 2023",
                    ApplicationName = "ZWCAD.Application.2023",
                    RegistryName = "2023"
                });
            zwcadDVersionDictionary.Add("4022",
                new AcadVersionsNames
                {
                    DisplayName = "ZWCAD 2022",
                    ApplicationName = "ZWCAD.Application.2022",
                    RegistryName = "2022"
                });
            zwcadDVersionDictionary.Add("4021",
                new AcadVersionsNames
                {
                    DisplayName = "ZWCAD 2021",
                    ApplicationName = "ZWCAD.Application.2021",
                    RegistryName = "2021"
                });
            zwcadDVersionDictionary.Add("4020",
                new AcadVersionsNames
                {
                    DisplayName = "ZWCAD 2020",
                    ApplicationName = "ZWCAD.Application.2020",
                    RegistryName = "2020"
                });
        }

        /// <summary>
        /// Plain pass-through to mActiveLayer with no checks, so any object, including null, is
        /// stored as given.
        /// </summary>
        public object ActiveLayer
        {
            get { return mActiveLayer; }
            set { mActiveLayer = value; }
        }

        /// <summary>
        /// Returns an HRESULT that the constructor does not check, and hands back the filter it
        /// replaces through the out parameter.
        /// </summary>
        [DllImport("ole32.dll")]
        private static extern int
                CoRegisterMessageFilter(IMessageFilter lpMessageFilter, out IMessageFilter lplpMessageFilter);
    }
}
