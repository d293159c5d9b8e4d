/*
 * Exposes a "Rewrite SWAT Input Files" command under "SWAT Tools". It is enabled only while
 * Module1.bSetup is true. A click opens frmWriteInputFiles as a modal dialog and keeps the
 * instance in the shared field Module1.frmWriteInputFilesForm. Reg and Unreg add this class to, or
 * remove it from, the Mx commands category when the assembly is registered or unregistered for
 * COM. OnCreate ignores the hook.
 */
using System;
using Microsoft.VisualBasic;
using ESRI.ArcGIS.SystemUI;

namespace SWAT_InputFileEdit
{
    /// <summary>
    /// The ProgId and GUIDs are the COM identity the framework uses to find this command; changing
    /// them breaks existing registrations.
    /// </summary>
    [System.Runtime.InteropServices.ProgId("SWAT_InputFileEdit.cmdWriteInputFiles")]
    [System.Runtime.InteropServices.Guid("69B2C972-FBCB-41D4-9EF2-49D5F5249838")]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [Microsoft.VisualBasic.ComClass("69B2C972-FBCB-41D4-9EF2-49D5F5249838", "33E965C4-D225-4419-923D-F8ADFACF19D5", "A1551876-E640-4A3D-8E2C-069DDE1645B8")]
    public class cmdWriteInputFiles : ICommand
    {
        #region COM Registration Function
        /// <summary>
        /// Runs during COM registration with the registry key of this class, so that the framework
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

        public cmdWriteInputFiles()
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
                return  "Rewrite SWAT Input Files";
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
        /// The framework re-reads this to decide whether to enable the command; it stays false
        /// until Module1.bSetup is true.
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
                return "Rewrite SWAT Input Files";
            }
        }

        /// <summary>
        /// A new form is built on each click and overwrites the shared Module1 reference to it.
        /// ShowDialog returns only after the user closes the form.
        /// </summary>
        public void OnClick()
        {
            Module1.frmWriteInputFilesForm = new frmWriteInputFiles();

            Module1.frmWriteInputFilesForm.ShowDialog();
        }

        /// <summary>
        /// The hook is not kept because this command uses no application object.
        /// </summary>
        public void OnCreate(object hook)
        {
            //do nothing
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
