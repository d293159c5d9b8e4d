/*
 * Exposes a "Subbasins Data" command under "SWAT Tools" that opens frmEditSubInput as a modal
 * dialog. The command is enabled only while Module1.bSetup is true. OnCreate stores the framework
 * hook as an IApplication in the shared field Module1.m_pApp; cmdDatabases writes the same field.
 * Reg and Unreg register this class in the Mx commands category, or remove it, during COM
 * registration.
 */
using System;
using Microsoft.VisualBasic;
using ESRI.ArcGIS.SystemUI;
using ESRI.ArcGIS.Framework;

namespace SWAT_InputFileEdit
{
    /// <summary>
    /// These attributes give the command a stable COM identity. Changing the GUIDs would orphan
    /// registrations made under the old ones.
    /// </summary>
    [System.Runtime.InteropServices.ProgId("SWAT_InputFileEdit.cmdSubbasinsData")]
    [System.Runtime.InteropServices.Guid("E0705A1A-A1D3-4322-989B-0DEA93F40EB6")]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [Microsoft.VisualBasic.ComClass("E0705A1A-A1D3-4322-989B-0DEA93F40EB6", "F1C288DD-9010-4F95-9EC3-AEFCE542D799", "D4F710E7-03B7-4B4F-B5F0-7ED41F9ACA17")]
    public class cmdSubbasinsData : ICommand
    {
        #region COM Registration Function
        /// <summary>
        /// Called during COM registration with this class's registry key, so that the framework
        /// lists the command.
        /// </summary>
        [System.Runtime.InteropServices.ComRegisterFunction()]
        public static void Reg(string regKey)
        {
            ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey);
        }
        [System.Runtime.InteropServices.ComUnregisterFunction()]
        public static void Unreg(string regKey)
        {
            ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey);
        }
        #endregion

        public cmdSubbasinsData()
        {
        }

        #region Overriden Class Methods
        public int Bitmap
        {
            get
            {
                return 0;
            }
        }

        public string Caption
        {
            get
            {
                return "Subbasins Data";
            }
        }

        public string Category
        {
            get
            {
                return "SWAT Tools";
            }
        }

        public bool Checked
        {
            get
            {
                return false;
            }
        }

        /// <summary>
        /// The framework queries this to decide whether the command can be clicked; it is gated on
        /// the shared Module1.bSetup flag.
        /// </summary>
        public bool Enabled
        {
            get
            {
                if (Module1.bSetup)
                {
                    return true;
                }

                return false;
            }
        }

        public int HelpContextID
        {
            get
            {
                return 0;
            }
        }

        public string HelpFile
        {
            get
            {
                return null;
            }
        }

        public string Message
        {
            get
            {
                return null;
            }
        }

        public string Name
        {
            get
            {
                return "Subbasins Data";
            }
        }

        /// <summary>
        /// Each click creates a new editor form and replaces the shared reference in
        /// Module1.frmEditSubInputForm. The call stays here while the modal dialog is open.
        /// </summary>
        public void OnClick()
        {

            Module1.frmEditSubInputForm = new frmEditSubInput();

            Module1.frmEditSubInputForm.ShowDialog();
            
        }

        /// <summary>
        /// The cast throws if the hook is not an IApplication. Because cmdDatabases stores into the
        /// same shared field, whichever command is created last sets its value.
        /// </summary>
        public void OnCreate(object hook)
        {
            Module1.m_pApp = (IApplication)hook;
        }

        public string Tooltip
        {
            get
            {
                return null;
            }
        }
        #endregion
    }
}
