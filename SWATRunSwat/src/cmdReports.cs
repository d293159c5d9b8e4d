/*
 * Provides the "Sensitivity/Calibration Reports" command, which opens the reports form modally.
 * Enabled scans each scenario folder except "Default" under the project's Scenarios directory and
 * records two shared flags in mRunSwat_Variables: bSwatAutoCal when a TxtInOut\AutoCal folder
 * exists and bSensitivity when a TxtInOut\Sensitivity folder exists. The command is on when either
 * flag is set. Both flags are overwritten on every poll, and bSwatAutoCal is also rewritten by
 * cmdReRunSwat's Enabled, so their values depend on which getter ran last.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using ESRI.ArcGIS.Framework;
using ESRI.ArcGIS.SystemUI;
using ESRI.ArcGIS.ADF.CATIDs;
using Scripting;
using Microsoft.VisualBasic;

namespace SWAT_RunSwat
{
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("E473DAD2-3C71-4D9E-9A49-5B9DAB342202")]
    [ProgId("SWAT_RunSWAT.cmdReports")]
    [ComClass("E473DAD2-3C71-4D9E-9A49-5B9DAB342202", "EF527C88-4EBB-4896-8FC5-A32615C2657F", "669E1659-307C-4E3D-81A1-54119AF100C7")]
    public class cmdReports : ICommand
    {

        #region "ESRI Class Help"
        /// <summary>
        /// COM registration hooks that add or remove this class under the ArcMap commands category.
        /// </summary>
        [ComRegisterFunction()]
        public static void Reg(string regKey)
        {
            MxCommands.Register(regKey);
        }

        [ComUnregisterFunction()]
        public static void Unreg(string regKey)
        {
            MxCommands.Unregister(regKey);
        }
        #endregion

        public cmdReports()
        {
        }

        public int Bitmap
        {
            get
            {
                int Bitmap = default;
                return Bitmap;
            }
        }

        public string Caption
        {
            get
            {
                string Caption = "Sensitivity/Calibration Reports";
                return Caption;
            }
        }

        public string Category
        {
            get
            {
                string Category = "SWAT Tools";
                return Category;
            }
        }

        public bool Checked
        {
            get
            {
                bool Checked = default;
                return Checked;
            }
        }

        public bool Enabled
        {
            get
            {
                // Both flags start false on each poll so that folders deleted since the previous
                // poll no longer count.
                mRunSwat_Variables.bSwatAutoCal = false;
                mRunSwat_Variables.bSensitivity = false;
                Scripting.FileSystemObject fso = new Scripting.FileSystemObject();
                // Without a known project path neither flag is set and the command stays disabled.
                if (mRunSwat_Variables.m_wsnProject != null)
                {
                    Scripting.Folder currentDir = fso.GetFolder(mRunSwat_Variables.m_wsnProject + @"\Scenarios\");
                    Scripting.Folders scenFolders = currentDir.SubFolders;
                    mRunSwat_Variables.bSwatAutoCal = false;
                    foreach (Scripting.Folder scenFolder in scenFolders)
                    {
                        // Each scenario other than the exact-case "Default" is tested for both
                        // folders independently, so one scenario may set both flags.
                        if (string.Compare(scenFolder.Name, "Default", false) != 0)
                        {
                            if (fso.FolderExists(mRunSwat_Variables.m_wsnProject + @"\Scenarios\" + scenFolder.Name + @"\TxtInOut\AutoCal"))
                            {
                                mRunSwat_Variables.bSwatAutoCal = true;
                            }
                            if (fso.FolderExists(mRunSwat_Variables.m_wsnProject + @"\Scenarios\" + scenFolder.Name + @"\TxtInOut\Sensitivity"))
                            {
                                mRunSwat_Variables.bSensitivity = true;
                            }
                        }
                    }
                }

                bool Enabled;
                // The non-short-circuit | evaluates both flags with the same outcome as ||.
                // Example: Sim1 has only TxtInOut\Sensitivity, so bSensitivity is true,
                // bSwatAutoCal is false, and the command is enabled.
                if (mRunSwat_Variables.bSwatAutoCal | mRunSwat_Variables.bSensitivity)
                    Enabled = true;
                else
                    Enabled = false;

                return Enabled;
            }
        }

        public int HelpContextID
        {
            get
            {
                int HelpContextID = default;
                return HelpContextID;
            }
        }

        public string HelpFile
        {
            get
            {
                string HelpFile = default;
                return HelpFile;
            }
        }

        public string Message
        {
            get
            {
                string Message = default;
                return Message;
            }
        }

        public string Name
        {
            get
            {
                string Name = "Sensitivity/Calibration Reports";
                return Name;
            }
        }

        public void OnClick()
        {
            // The form is recreated on each click and kept in frmReportsForm while it is shown
            // modally.
            mRunSwat_Variables.frmReportsForm = new frmReports();
            mRunSwat_Variables.frmReportsForm.ShowDialog();
        }

        /// <summary>
        /// Keeps the host application in the shared m_pApp, the same field the other SWAT commands
        /// write.
        /// </summary>
        public void OnCreate(object hook)
        {
            // Set hook reference
            mRunSwat_Variables.m_pApp = (IApplication)hook;
        }

        public string Tooltip
        {
            get
            {
                string Tooltip = default;
                return Tooltip;
            }
        }

    }
}
