/*
 * Provides the "ReRun Calibrated Model" command, which opens the rerun form modally. Its Enabled
 * getter doubles as a detector: it clears the shared bSwatAutoCal flag, then sets it when any
 * non-Default scenario holds a TxtInOut\AutoCal folder, and the command's state follows that flag.
 * Because cmdReports' Enabled also rewrites bSwatAutoCal, the flag reflects whichever of the two
 * was polled last. The scan needs m_wsnProject, which cmdRunSwat's Enabled getter supplies.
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
    [Guid("70B90070-69CD-4D8A-97F0-F0B6E5DC3FF3")]
    [ProgId("SWAT_RunSWAT.cmdReRunSwat")]
    [ComClass("70B90070-69CD-4D8A-97F0-F0B6E5DC3FF3", "9D5446E3-53BE-4EB4-916A-449ED28514CB", "F145D945-73FD-4F98-BCBA-37B57AFA1B46")]
    public class cmdReRunSwat : ICommand
    {

        public cmdReRunSwat()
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
                string Caption = "ReRun Calibrated Model";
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
                // Reset first so that a calibration folder removed since the last poll switches
                // the command back off.
                mRunSwat_Variables.bSwatAutoCal = false;
                Scripting.FileSystemObject fso = new Scripting.FileSystemObject();
                if (mRunSwat_Variables.m_wsnProject != null)
                {
                    Scripting.Folder currentDir = fso.GetFolder(mRunSwat_Variables.m_wsnProject + @"\Scenarios\");
                    Scripting.Folders scenFolders = currentDir.SubFolders;
                    foreach (Scripting.Folder scenFolder in scenFolders)
                    {
                        // The exact-case name "Default" is excluded, so an AutoCal folder under
                        // the default scenario does not count.
                        if (string.Compare(scenFolder.Name, "Default", false) != 0)
                        {
                            // Example: with m_wsnProject C:\Proj and a scenario Sim1, the tested
                            // path is C:\Proj\Scenarios\Sim1\TxtInOut\AutoCal. The loop does not
                            // stop at the first hit, but the outcome is the same.
                            if (fso.FolderExists(mRunSwat_Variables.m_wsnProject + @"\Scenarios\" + scenFolder.Name + @"\TxtInOut\AutoCal"))
                            {
                                mRunSwat_Variables.bSwatAutoCal = true;
                            }
                        }
                    }
                }

                bool Enabled;
                if (mRunSwat_Variables.bSwatAutoCal)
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
                string Name = "ReRun Calibrated Model";
                return Name;
            }
        }

        public void OnClick()
        {
            // A new form is created per click and stored in frmReRunSwatForm; ShowDialog returns
            // only after it closes.
            mRunSwat_Variables.frmReRunSwatForm = new frmReRunSwat();
            mRunSwat_Variables.frmReRunSwatForm.ShowDialog();
        }

        public void OnCreate(object hook)
        {
            // Stores the host application hook in the field shared by the SWAT commands.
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
