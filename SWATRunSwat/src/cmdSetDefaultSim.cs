/*
 * Provides the "Set Default Simulation" command, which opens the default-simulation form modally.
 * Its Enabled state copies the shared mRunSwat_Variables.bSetup flag without any file or database
 * check; cmdRunSwat's Enabled getter sets that flag when the MasterProgress table marks model
 * setup as done, so this command tracks whatever that getter last found. OnCreate records the host
 * application in the shared m_pApp field.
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
    /// <summary>
    /// COM identity of the command; the ComClass class ID and the Guid attribute hold the same
    /// value.
    /// </summary>
    [ComClass("5cec1c55-6c25-4f37-a30c-b39452b43fa5", "70d6e204-8d21-4cb3-860b-b33113858a71", "954bfaca-1a37-45f2-8005-cd8967e94946")]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("5cec1c55-6c25-4f37-a30c-b39452b43fa5")]
    [ProgId("SWAT_RunSWAT.cmdSetDefaultSim")]
    public class cmdSetDefaultSim : ICommand
    {
        public cmdSetDefaultSim()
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
                string Caption = "Set Default Simulation";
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
                bool Enabled;
                // When bSetup is false, as cmdRunSwat's Enabled leaves it for a missing database
                // file or a DoneModelSetup value other than 1, this command is disabled.
                if (mRunSwat_Variables.bSetup)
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
                string Name = "Set Default Simulation";
                return Name;
            }
        }

        public void OnClick()
        {
            // The form type is frmSetDefault, stored in frmSetDefaultSimForm; a new instance is
            // shown modally on every click.
            mRunSwat_Variables.frmSetDefaultSimForm = new frmSetDefault();
            mRunSwat_Variables.frmSetDefaultSimForm.ShowDialog();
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
