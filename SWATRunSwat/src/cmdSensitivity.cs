/*
 * Provides the "Sensitivity Analysis" command, which opens the sensitivity analysis form modally.
 * The host enables it when the project's Scenarios directory holds at least one subfolder whose
 * name is not exactly "Default"; the folder list is reread on every poll, so adding or removing a
 * scenario changes the state at the next poll. The project root is read from
 * mRunSwat_Variables.m_wsnProject, which cmdRunSwat's Enabled getter derives from the open
 * database. The host application and the shown form are also kept in mRunSwat_Variables.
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
    [Guid("0F8AEF4A-8EB1-4932-AC9B-908644DDC84B")]
    [ProgId("SWAT_RunSWAT.cmdSensitivity")]
    [ComClass("0F8AEF4A-8EB1-4932-AC9B-908644DDC84B", "AC2581C0-F6D9-4829-A55E-8E289D0141AD", "2C07EAFD-A8B7-4D12-9110-F370DD93C95A")]
    public class cmdSensitivity : ICommand
    {
        #region "ESRI Class Help"
        /// <summary>
        /// COM registration entry points that pass the class key to the ArcMap commands category.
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

        public cmdSensitivity()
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
                string Caption = "Sensitivity Analysis";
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
                // A null project path skips the scan, leaves the count at 0 and disables the
                // command.
                if (mRunSwat_Variables.m_wsnProject != null)
                {
                    // The Scenarios folder must exist when the path is set, since GetFolder raises
                    // an error for a missing folder.
                    Scripting.Folder currentDir = fso.GetFolder(mRunSwat_Variables.m_wsnProject + @"\Scenarios\");
                    Scripting.Folders scenFolders = currentDir.SubFolders;
                    foreach (Scripting.Folder scenFolder in scenFolders)
                    {
                        // Only the exact-case name "Default" is excluded: Default, Sim1 and Sim2
                        // give a count of 2, and a lone folder named "default" gives 1.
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
                string Name = "Sensitivity Analysis";
                return Name;
            }
        }

        public void OnClick()
        {
            // Each click builds a new frmSa stored in frmSaForm; ShowDialog blocks until it is
            // closed.
            mRunSwat_Variables.frmSaForm = new frmSa();
            mRunSwat_Variables.frmSaForm.ShowDialog();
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
