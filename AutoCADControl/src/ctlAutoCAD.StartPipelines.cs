/*
 * Starts a new CAD application instance through COM and embeds its main window inside this
 * control's picture box, returning true only once the window is reparented and its document
 * variables are set. The requested version key picks one of two branches, each backed by its own
 * version dictionary. Either branch can fall back to another installed version, and kills a
 * process whose id was stored by an earlier start. It stores the new instance's process id for the
 * next call to find. Both branches share the AcadApp, Acad_Handle and acadPipesProcessId fields
 * with the rest of the partial class.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Diagnostics;
using System.Threading;

namespace AutoCADControl
{

    public partial class ctlAutoCAD : UserControl, IMessageFilter
    {
        /// <summary>
        /// mainAcadHandler is a window handle that the new instance must not have, so an existing
        /// instance already shown elsewhere is never taken for this pipeline. The method returns
        /// false when the version key matches neither dictionary.
        /// </summary>
        public async Task<bool> StartAutoCADPipelines(string launchACAD_ver, int mainAcadHandler)
        {
            string acadAppPath = string.Empty;
            // maxTries, maxTries1 and maxTries2 are compared after an increment or with a strict
            // less-than, so each allows one attempt more than its value: 4, 4 and 51 tries.
            int maxTries = 3;
            int maxTries1 = 3;
            int maxTries2 = 50;
            if (autocadVersionDictionary.ContainsKey(launchACAD_ver))
            {
                isAcadVersion = true;
                var activeAcadVersonList = IsAcadVersionPresent();
                // If the requested version is not installed, the first installed entry with a
                // non-empty path in enumeration order replaces it. If there is no such entry, the
                // original key is kept, which is still valid for the dictionary lookup below.
                if (!activeAcadVersonList.ContainsKey(launchACAD_ver))
                {
                    foreach (KeyValuePair<string, string> acadVer in activeAcadVersonList)
                    {
                        if (acadVer.Value != "")
                        {
                            launchACAD_ver = acadVer.Key;
                            acadAppPath = acadVer.Value;
                            break;
                        }
                    }
                }
                else
                {
                    acadAppPath = activeAcadVersonList[launchACAD_ver];
                }
                string acad_app = autocadVersionDictionary[launchACAD_ver].ApplicationName;
                launchAcadVersion = launchACAD_ver;
                try
                {
                    // A non-zero id stored from an earlier run is killed before a new instance is
                    // created, if that process is still AutoCAD, so each control owns at most one
                    // helper process. A process that has already exited throws, and that is only
                    // logged.
                    acadPipesProcessId = GetAcadProccessIdFromRegistry(AcadProccessType.Pipes);
                    // Zero means no id was stored, so nothing is killed.
                    if (acadPipesProcessId != 0)
                    {
                        KillIfNamed(acadPipesProcessId, "acad");
                    }
                }
                catch (Exception ex)
                {
                    Logger.LogError($"StartAutoCAD Error in Kill Acad Pipes Proccess");
                }
                try
                {
                    Logger.LogInfo("Start AutoCAD StartAutoCADPipelines");
                    AcadApp = await CreateAcadAsync(acad_app);
                    int count = 0;
                    Acad_Handle = (int)AcadApp.HWND;
                    // A COM create can hand back the instance the caller already shows. In that
                    // case its handle equals mainAcadHandler, and a new instance is requested.
                    // After four more matches, for example handles equal on counts 1 to 4, the
                    // method gives up with false.
                    while (AcadApp != null && Acad_Handle == mainAcadHandler)
                    {
                        AcadApp = null;
                        Logger.LogInfo($"Wrond AutoCAD Instance");
                        AcadApp = await CreateAcadAsync(acad_app);
                        Acad_Handle = (int)AcadApp.HWND;
                        count++;
                        Logger.LogInfo($"Wrond AutoCAD Instance Acad_Handle= {Acad_Handle}");
                        if (count > maxTries)
                        {
                            return false;
                        }
                    }
                    Logger.LogInfo($"Finish AutoCAD StartAutoCADPipelines");
                }
                catch (Exception ex)
                {
                    Logger.LogError($"Error ACAD StartAutoCADPipelines = {ex.Message}");
                    result = false;
                    return false;
                }
                if (AcadApp!=null)
                {
                    int count = 0;
                    // A failure reading HWND or the process id, as can happen while the new
                    // instance is still starting, waits one second and retries up to four times in
                    // total.
                    while (true)
                    {
                        try
                        {
                            Acad_Handle = (int)AcadApp.HWND;
                            // The window's owning process id is saved so the next start can kill
                            // this instance through GetAcadProccessIdFromRegistry.
                            WinAPI.GetWindowThreadProcessId(Acad_Handle, out acadPipesProcessId);
                            SetAcadProccessIdFromRegistry(acadPipesProcessId.ToString(), AcadProccessType.Pipes);
                            if (Acad_Handle != -1)
                            {
                                int tryCount = 0;
                                while (true)
                                {
                                    try
                                    {
                                        Logger.LogInfo($"WinAPI.SetParent Acad_Handle = { Acad_Handle}");
                                        // Reparenting the window into acadPicture embeds it in the
                                        // control. Visibility and the document settings are
                                        // applied only after that step, and a failure in any of
                                        // them repeats the whole block up to four times.
                                        WinAPI.SetParent(Acad_Handle, (int)acadPicture.Handle.ToInt64());
                                        AcadApp.Visible = true;
                                        AcadDoc = AcadApp.ActiveDocument;
                                        // SDI 1 puts the instance in single-document mode.
                                        // PROXYNOTICE is set on its own, so an error there is only
                                        // logged and the start still succeeds.
                                        AcadApp.ActiveDocument.SetVariable("SDI", 1);
                                        try
                                        {
                                            AcadApp.ActiveDocument.SetVariable("PROXYNOTICE", 0);
                                        }
                                        catch (Exception ex)
                                        {
                                            Logger.LogError($"Error StartAutoCAD_PROXYNOTIC");
                                        }
                                        return true;
                                    }
                                    catch (Exception ex)
                                    {
                                        if (tryCount < maxTries1)
                                        {
                                            tryCount++;
                                            continue;

                                        }
                                        return false;
                                    }
                                }

                            }
                            else
                            {
                                return false;
                            }

                        }
                        catch (Exception ex)
                        {
                            Thread.Sleep(1000);
                            if (count < maxTries)
                            {
                                count++;
                                continue;
                            }
                            return false;
                        }
                    }
                }
                return false;
            }
            else if(zwcadDVersionDictionary.ContainsKey(launchACAD_ver))
            {
                try 
                {
                    isZwcadVersion = true;
                    var activeTripleZwcadVersonList = IsZWCADVersionPresent();
                    if (!activeTripleZwcadVersonList.ContainsKey(launchACAD_ver))
                    {
                        foreach (KeyValuePair<string, string> acadVer in activeTripleZwcadVersonList)
                        {
                            if (acadVer.Value != "")
                            {
                                launchACAD_ver = acadVer.Key;
                                acadAppPath = acadVer.Value;
                                break;
                            }
                        }
                    }
                    else
                    {
                        acadAppPath = activeTripleZwcadVersonList[launchACAD_ver];
                    }
                    string acad_app = zwcadDVersionDictionary[launchACAD_ver].ApplicationName;
                    try
                    {
                        acadPipesProcessId = GetAcadProccessIdFromRegistry(AcadProccessType.Pipes);
                        if (acadPipesProcessId != 0)
                        {
                            // The process is killed only when its name matches this branch's
                            // executable. This keeps an unrelated process that reused the id
                            // alive.
                            KillIfNamed(acadPipesProcessId, "ZWCAD");
                        }
                    }
                    catch (Exception ex)
                    {
                        Logger.LogError($"StartAutoCAD Error in Kill Acad Pipes Proccess");
                    }
                    try
                    {
                        AcadApp = await CreateAcadAsync(acad_app);
                    }
                    catch (Exception ex)
                    {
                        // When the COM create fails, the executable in the resolved install folder
                        // is started directly, and COM creation is polled once a second. It stops
                        // at the first success or after 51 attempts, about 51 seconds, then
                        // returns false.
                        Logger.LogError($"Error ZwcadVer CreateInstance = {ex.Message}");
                        Process.Start($"{acadAppPath}\\ZWCAD.exe");
                        Thread.Sleep(1000);
                        int count = 0;
                        while (true)
                        {
                            try
                            {
                                AcadApp = Microsoft.VisualBasic.Interaction.CreateObject(acad_app);
                                break;
                            }
                            catch (Exception ex1)
                            {
                                Logger.LogError($"Error GetActiveObject {count.ToString()}  {ex1.Message}");
                                Thread.Sleep(1000);
                                if (count < maxTries2)
                                {
                                    count++;
                                    continue;
                                }
                                else
                                 return false;
                            }
                        }
                    }
                    // Unlike the first branch, the handle is read once with no retry, and an error
                    // here falls to the outer catch.
                    Acad_Handle = (int)AcadApp.HWND;
                    WinAPI.GetWindowThreadProcessId(Acad_Handle, out acadPipesProcessId);
                    SetAcadProccessIdFromRegistry(acadPipesProcessId.ToString(), AcadProccessType.Pipes);
                    if (Acad_Handle != -1)
                    {
                        WinAPI.SetParent(Acad_Handle, (int)acadPicture.Handle.ToInt64());
                        AcadApp.Visible = true;
                        Logger.LogInfo("ZwcadVer before SDI ");
                        AcadApp.ActiveDocument.SetVariable("SDI", 1);
                        // Here a PROXYNOTICE failure is not tolerated separately and makes the
                        // whole start return false.
                        AcadApp.ActiveDocument.SetVariable("PROXYNOTICE", 0);
                        Logger.LogInfo("ZwcadVer after SDI ");
                        return true;
                    }
                    return false;
                }
                catch (Exception ex)
                {
                    Logger.LogError("ZwcadVer - Error" + ex.Message);
                    return false;
                }
            }
            // Reached only for a version key found in neither dictionary.
            return false;
        }

    }
}
