/*
 * Starts a CAD application over COM and embeds its main window in the acadPicture control, taking
 * the AutoCAD, Bricscad or ZWCAD branch by the version string. For AutoCAD and ZWCAD it first
 * kills processes whose ids an earlier start saved, if they still carry the expected name. It then
 * creates the COM object, or launches the executable and polls until creation succeeds. The window
 * is reparented, its owning process id saved for the next start, and the handle returned through
 * the ref parameter.
 */
using Microsoft.Win32;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;

namespace AutoCADControl
{
	public partial class ctlAutoCAD : UserControl, IMessageFilter {
       /// <summary>
       /// Returns true only once a window has been reparented, and only the AutoCAD and ZWCAD
       /// branches write the handle back to Acad_HandleRef; any false return leaves it unchanged.
       /// The three retry counters below bound each stage: attempts run from 0 through the limit
       /// inclusive, so a limit of 3 allows four attempts.
       /// </summary>
       public bool StartAutoCAD(string launchACAD_ver, ref int Acad_HandleRef)
        {
            string ApplicationPath = string.Empty;
            string acad_app = null;
            string acad_application;
            int exstyle = 0;
            int numberOfRetyForFindWindow = 3;
            int numberOfRetyForSetParent = 3;
            int numberOfRetyForGetActiveObject = 50;
            if (autocadVersionDictionary.ContainsKey(launchACAD_ver))
            {
                // Keeps the caller's incoming handle value before any branch can overwrite
                // Acad_HandleRef.
                tempAcadHandler = Acad_HandleRef;
                isAcadVersion = true;
                // Placeholder ProgID; it is replaced from autocadVersionDictionary once the
                // version to launch is settled.
                acad_app = "AutoCAD.Application";
                Dictionary<string, string> AcadVer = IsAcadVersionPresent();
                //Check if Host AutoCad Same version with Autocad Version else Replace AutoCad Version With Host AutoCad Version 

                if (!AcadVer.ContainsKey(launchACAD_ver))
                {
                    // to get host acad Version
                    foreach (KeyValuePair<string, string> kp in AcadVer)
                    {
                        // Takes the first entry with a non-empty install path, so a missing
                        // requested version silently switches to another installed one. The later
                        // launch and ProgID lookup both use that swapped version.
                        if (kp.Value != "")
                        {
                            launchACAD_ver = kp.Key;
                            ApplicationPath = kp.Value;
                            break;
                        }
                    }
                }
                else
                {
                    // To get Acad Version Path
                    ApplicationPath = AcadVer[launchACAD_ver];
                }

                acad_app = autocadVersionDictionary[launchACAD_ver].ApplicationName;
                // Records the version actually used, which may differ from the one requested after
                // the fallback above.
                launchAcadVersion = launchACAD_ver;
                try
                {

                    Logger.LogInfo("Start AutoCAD CreateInstance");

                    try
                    {
                        // The main id is the one stored by SetAcadProccessIdFromRegistry further
                        // down on a previous successful start. Killing it first keeps a leftover
                        // instance from being picked up in place of a fresh one.
                        acadMainProcessId = GetAcadProccessIdFromRegistry(AcadProccessType.Main);
                        if (acadMainProcessId != 0)
                            KillIfNamed(acadMainProcessId, "acad");
                    }
                    catch (Exception)
                    {
                        Logger.LogError("StartAutoCAD Error in Kill Acad Main Proccess");
                    }
                    try
                    {
                        // Each kill has its own try, so a stale main id that no longer exists does
                        // not stop the pipes kill from being attempted.
                        acadPipesProcessId = GetAcadProccessIdFromRegistry(AcadProccessType.Pipes);
                        if (acadPipesProcessId != 0)
                            KillIfNamed(acadPipesProcessId, "acad");
                    }
                    catch (Exception)
                    {
                        Logger.LogError("StartAutoCAD Error in Kill Acad Pipes Proccess");
                    }

                    AcadApp = Microsoft.VisualBasic.Interaction.CreateObject(acad_app);

                    Logger.LogInfo("Finish AutoCAD CreateInstance");
                }
                catch (Exception ex)
                {
                    Logger.LogError("Error ACAD CreateInstance = " + ex.Message);
                    // Fallback when COM creation fails: start acad.exe from the install folder
                    // found above, then keep retrying creation while the program loads.
                    Process.Start(ApplicationPath + @"\acad.exe");

                    System.Threading.Thread.Sleep(1000);
                    // Runs 51 attempts (0 to 50) at one-second pauses, so it gives up after
                    // roughly 51 seconds of failures plus the initial second.
                    for (int RetyForGetActive = 0; RetyForGetActive <= numberOfRetyForGetActiveObject; RetyForGetActive++)
                    {
                        try
                        {
                            AcadApp = Microsoft.VisualBasic.Interaction.CreateObject(acad_app);
                            break;
                        }
                        catch (Exception e)
                        {
                            Logger.LogError("Error GetActiveObject " + RetyForGetActive.ToString() + "  " + e.Message);
                            Thread.Sleep(1000);
                            if (RetyForGetActive >= numberOfRetyForGetActiveObject)
                                return false;
                        }
                    }
                }
                // AcadApp stays null here if creation never ran to completion, and the method then
                // ends with false.
                if (AcadApp != null)
                {
                    for (int tryIndex = 0; tryIndex <= numberOfRetyForFindWindow; tryIndex++)
                    {
                        try
                        {
                            // Up to four attempts at the embedding steps, one second apart. Any
                            // exception in them, including the SDI setting, restarts the whole
                            // sequence from reading HWND.
                            for (int TryNum = 0; TryNum <= numberOfRetyForSetParent; TryNum++)
                            {
                                try
                                {
                                    Acad_Handle = (int)AcadApp.HWND;
                                    Logger.LogInfo("Acad_Handle = " + Acad_Handle.ToString());
                                    // Looks up the process that owns the CAD window so its id can
                                    // be saved and killed on the next start.
                                    WinAPI.GetWindowThreadProcessId(Acad_Handle, out acadMainProcessId);
                                    SetAcadProccessIdFromRegistry(acadMainProcessId.ToString(), AcadProccessType.Main);
                                    // Makes the CAD main window a child of acadPicture; the window
                                    // handle is narrowed to int to fit the WinAPI wrapper
                                    // signature.
                                    WinAPI.SetParent(Acad_Handle, (int)acadPicture.Handle.ToInt64());
                                    AcadApp.Visible = true;
                                    AcadDoc = AcadApp.ActiveDocument;
                                    if (AcadDoc == null)
                                        Logger.LogError("AcadDoc == NULL");
                                    // SDI 1 keeps AutoCAD in single-document mode, so
                                    // ActiveDocument stays the one drawing shown in the embedded
                                    // window.
                                    AcadApp.ActiveDocument.SetVariable("SDI", 1);
                                    // A failure to set PROXYNOTICE is only logged, so it cannot
                                    // undo an embedding that already succeeded.
                                    try
                                    {
                                        AcadApp.ActiveDocument.SetVariable("PROXYNOTICE", 0);
                                    }
                                    catch (Exception)
                                    {
                                        Logger.LogError("Error StartAutoCAD_PROXYNOTIC");
                                    }

                                    Acad_HandleRef = Acad_Handle;
                                    return true;
                                }
                                catch (Exception ex)
                                {
                                    Logger.LogError("Error SetParent " + TryNum.ToString() + "  " + ex.Message);
                                    System.Threading.Thread.Sleep(1000);
                                    if (TryNum >= numberOfRetyForSetParent)
                                        return false;
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            Logger.LogError("Error FindWindow " + tryIndex.ToString() + "  " + ex.Message);
                            System.Threading.Thread.Sleep(1000);
                            if (tryIndex >= numberOfRetyForFindWindow)
                                return false;
                        }
                    }
                }
                return false;
            }
            else if (launchACAD_ver == IcadVer)
            {
                try
                {
                    isBricscadVersion = true;
                    // Bricscad has a single fixed ProgID here, with no version lookup, no
                    // install-path fallback and no killing of earlier processes.
                    acad_application = "BricscadApp.AcadApplication";
                    IcadApp = Microsoft.VisualBasic.Interaction.CreateObject(acad_application);
                    IcadDoc = IcadApp.ActiveDocument;
                    IcadApp.Preferences.Display.CursorSize = 5;
                    // TILEMODE 1 switches the drawing to model space.
                    IcadDoc.SetVariable("tilemode", 1);
                    // The window is found by class name rather than through the COM object's HWND,
                    // so a found window is not checked against the new instance.
                    Acad_Handle = WinAPI.FindWindow("BricscadMainWindow", null);
                    exstyle = WinAPI.GetWindowLong(Acad_Handle, WinAPI.GWL_STYLE);
                    // XOR flips the WS_TILEDWINDOW bits in the style: bits that were set are
                    // cleared and any that were clear become set. This changes the window frame
                    // before it is reparented.
                    exstyle = exstyle ^ WinAPI.WS_TILEDWINDOW;
                    WinAPI.SetWindowLong(Acad_Handle, WinAPI.GWL_STYLE, exstyle);
                    WinAPI.SetParent(Acad_Handle, (int)acadPicture.Handle.ToInt64());
                    IcadApp.Visible = true;
                    return true;
                }
                catch (Exception)
                {
                    // Any failure returns false but leaves isBricscadVersion set and IcadApp as
                    // far as it got.
                    return false;
                }
            }
            else if (zwcadDVersionDictionary.ContainsKey(launchACAD_ver))
            {
                try
                {
                    
                    isZwcadVersion = true;
                    Dictionary<string, string> Zwcad = IsZWCADVersionPresent();
                    // Same fallback as the AutoCAD branch: the first installed ZWCAD version with
                    // a non-empty path replaces a requested one that is not installed.
                    if (!Zwcad.ContainsKey(launchACAD_ver))
                    {

                        foreach (KeyValuePair<string, string> kp in Zwcad)
                        {
                            if (kp.Value != "")
                            {
                                launchACAD_ver = kp.Key;
                                ApplicationPath = kp.Value;
                                break;
                            }
                        }
                    }
                    else
                    {
                        ApplicationPath = Zwcad[launchACAD_ver];
                    }
                    acad_app = zwcadDVersionDictionary[launchACAD_ver].ApplicationName;
                    Logger.LogInfo("ZwcadVer Before instance created acad_app = " + acad_app);
                    try
                    {
                        acadMainProcessId = GetAcadProccessIdFromRegistry(AcadProccessType.Main);
                        if (acadMainProcessId != 0)
                            KillIfNamed(acadMainProcessId, "ZWCAD");
                    }
                    catch (Exception)
                    {
                        Logger.LogError("StartAutoCAD Error in Kill Acad Main Proccess");
                    }
                    try
                    {
                        acadPipesProcessId = GetAcadProccessIdFromRegistry(AcadProccessType.Pipes);
                        if (acadPipesProcessId != 0)
                            KillIfNamed(acadPipesProcessId, "ZWCAD");
                    }
                    catch (Exception)
                    {
                        Logger.LogError("StartAutoCAD Error in Kill Acad Pipes Proccess");
                    }
                    try
                    {
                        AcadApp = Microsoft.VisualBasic.Interaction.CreateObject(acad_app);
                        Logger.LogInfo("ZwcadVer instance created");
                    }
                    catch (Exception ex)
                    {
                        Logger.LogError("Error ZwcadVer CreateInstance = " + ex.Message);
                        // Launches ZWCAD.exe from the resolved folder and polls COM creation with
                        // the same 51-attempt, one-second schedule as the AutoCAD branch.
                        Process.Start(ApplicationPath + @"\ZWCAD.exe");
                        Thread.Sleep(1000);

                        for (int RetyForGetActive = 0; RetyForGetActive <= numberOfRetyForGetActiveObject; RetyForGetActive++)
                        {
                            try
                            {
                                AcadApp = Microsoft.VisualBasic.Interaction.CreateObject(acad_app);
                                break;
                            }
                            catch (Exception e)
                            {
                                Logger.LogError("Error GetActiveObject " + RetyForGetActive.ToString() + "  " + e.Message);
                                Thread.Sleep(1000);
                                if (RetyForGetActive >= numberOfRetyForGetActiveObject)
                                    return false;
                            }
                        }
                    }
                    // Unlike the AutoCAD branch there is no retry here; any exception from this
                    // point on is caught by the outer handler and turns into false.
                    Acad_Handle = (int)AcadApp.HWND;
                    // A handle of -1 is treated as no window, and nothing is reparented or saved.
                    if (Acad_Handle != -1)
                    {
                        WinAPI.GetWindowThreadProcessId(Acad_Handle, out acadMainProcessId);
                        SetAcadProccessIdFromRegistry(acadMainProcessId.ToString(), AcadProccessType.Main);
                        WinAPI.SetParent(Acad_Handle, (int)acadPicture.Handle.ToInt64());
                        AcadApp.Visible = true;
                        Logger.LogInfo("ZwcadVer before SDI ");
                        AcadApp.ActiveDocument.SetVariable("SDI", 1);
                        AcadApp.ActiveDocument.SetVariable("PROXYNOTICE", 0);
                        Logger.LogInfo("ZwcadVer after SDI ");
                        Acad_HandleRef = Acad_Handle;
                        return true;
                    }
                    else
                        return false;


                }
                catch (Exception ex)
                {
                    Logger.LogError("ZwcadVer - Error" + ex.Message);
                    return false;
                }
            }
            // A version found in neither dictionary and not equal to IcadVer ends here without any
            // field having been changed.
            return false;
        }

        // Kills the process of that id only while it still runs the named program: an id stored by
        // an earlier run may belong to another process by now (after a reboot, or once it ended).
        private static void KillIfNamed(uint processId, string processName)
        {
            // GetProcessById throws when no process has that id; the callers catch and log this,
            // so a stale id only costs a log line.
            using (Process process = Process.GetProcessById((int)processId))
            {
                // ProcessName has no .exe extension and is compared case-insensitively, so "acad"
                // matches a process named ACAD.
                if (string.Equals(process.ProcessName, processName, StringComparison.OrdinalIgnoreCase))
                    process.Kill();
            }
        }
    }
}
