/*
 * Exposes an "Integrate APEX Model" command under "SWAT Tools" in the ArcGIS desktop framework.
 * Its Enabled property follows the shared flag Module1.bSetup, so the command can be used only
 * after that flag is set. A click builds frmIntegrateAPEX, stores it in
 * Module1.frmIntegrateAPEXForm and shows it modally. OnCreate does nothing, and no registration
 * methods are declared in this class.
 */
using System;
using Microsoft.VisualBasic;
using ESRI.ArcGIS.SystemUI;

namespace SWAT_InputFileEdit
{
    /// <summary>
    /// The ProgId and GUIDs form the COM identity of this command; changing them breaks references
    /// made under the old values.
    /// </summary>
    [System.Runtime.InteropServices.ProgId("SWAT_InputFileEdit.cmdIntegrateApex")]
    [System.Runtime.InteropServices.Guid("bd09bbd0-e0bc-40f8-a29b-0bf2c2b3d898")]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [Microsoft.VisualBasic.ComClass("bd09bbd0-e0bc-40f8-a29b-0bf2c2b3d898", "1cd28a28-0b2d-4d93-91f7-634d504788af", "7c0b4868-1ddd-452b-9085-597cd6e95367")]
    public class cmdIntegrateApex : ICommand
    {
        public cmdIntegrateApex()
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
                return "Integrate APEX Model";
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
        /// This is re-read by the framework to enable the command, and it reports true only while
        /// Module1.bSetup is true.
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
                return "Integrate APEX Model";
            }
        }

        /// <summary>
        /// Each click creates a new form and overwrites the shared Module1 reference to it. The
        /// call does not return until the dialog closes.
        /// </summary>
        public void OnClick()
        {
            Module1.frmIntegrateAPEXForm = new frmIntegrateAPEX();

            Module1.frmIntegrateAPEXForm.ShowDialog();
        }

        /// <summary>
        /// The hook is ignored, so this command holds no application reference.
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
