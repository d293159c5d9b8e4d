/*
 * Provides an ArcGIS command in the "SWAT Tools" category that opens the auto calibration and
 * uncertainty analysis form as a modal dialog. The host polls Enabled, which counts the subfolders
 * of the project's Scenarios directory and turns the command on only when at least one is not
 * named "Default". The project path comes from the shared mRunSwat_Variables.m_wsnProject, which
 * cmdRunSwat's Enabled getter fills in, so this command stays off until that path is known.
 * OnCreate and OnClick also write into mRunSwat_Variables, which holds the application hook and
 * the opened form.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using ESRI.ArcGIS.Framework;
using ESRI.ArcGIS.SystemUI;
using ESRI.ArcGIS.ADF.CATIDs;

using Microsoft.VisualBasic;

namespace SWAT_RunSwat
{
    /// <summary>
    /// The Guid and ProgId identify this class to COM; the ComClass attribute repeats the class
    /// GUID and adds interface and event GUIDs.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("B3FC5EE7-8D9D-4C94-B3D8-99C7EC8C8F7E")]
    [ProgId("SWAT_RunSWAT.cmdAutoCal")]
    [ComClass("B3FC5EE7-8D9D-4C94-B3D8-99C7EC8C8F7E", "B33B0D4C-79A1-403A-A3F4-0A1EBF38DDA7", "F966A386-9E85-4A67-8FF9-58B022AB3E23")]
    public class cmdAutoCal : ICommand
    {
        #region "ESRI Class Help"
        /// <summary>
        /// Runs during COM registration and passes the class key to MxCommands, registering the
        /// class under the ArcMap commands category; Unreg below reverses it.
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

        public cmdAutoCal()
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
                string Caption = "Auto Calibration and Uncertainty Analysis";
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
                int swatCount = 0;
                Scripting.FileSystemObject fso = new Scripting.FileSystemObject();
                // With no project path the scan is skipped, the count stays 0 and the command is
                // disabled.
                if (mRunSwat_Variables.m_wsnProject != null)
                {
                    // GetFolder raises an error for a missing folder, so this getter relies on the
                    // Scenarios folder existing whenever m_wsnProject is set.
                    Scripting.Folder currentDir = fso.GetFolder(mRunSwat_Variables.m_wsnProject + @"\Scenarios\");
                    Scripting.Folders scenFolders =currentDir.SubFolders;
                    foreach(Scripting.Folder scenFolder in scenFolders)
                    {
                        // Case-sensitive match, so only a folder named exactly "Default" is
                        // skipped. With Default and Sim1 present the count is 1 and the command is
                        // enabled; with only Default it stays 0.
                        if (string.Compare(scenFolder.Name, "Default", false) != 0)
                        {
                            swatCount += 1;
                        }
                    }
                }

                bool Enabled;
                if (swatCount > 0)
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
                string Name = "Auto Calibration and Uncertainty Analysis";
                return Name;
            }
        }

        public void OnClick()
        {
            // A fresh form is built on every click and kept in the shared variable; ShowDialog
            // blocks until the user closes it.
            mRunSwat_Variables.frmAutoCalForm = new frmAutoCal();
            mRunSwat_Variables.frmAutoCalForm.ShowDialog();
        }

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
