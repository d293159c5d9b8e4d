/*
 * Exposes a "Land Use Update (.LUP)" command under "SWAT Tools". It is enabled only while
 * Module1.bSetup is true. A click opens frmLupEdit as a modal dialog, and the instance is kept in
 * the shared field Module1.frmLupEditForm so other code can reach it. The hook passed to OnCreate
 * is not used.
 */
using System;
using Microsoft.VisualBasic;
using ESRI.ArcGIS.SystemUI;

namespace SWAT_InputFileEdit
{
    /// <summary>
    /// These attributes give the command the fixed COM identity the framework uses to locate it;
    /// new GUIDs would not match existing registrations.
    /// </summary>
    [System.Runtime.InteropServices.ProgId("SWAT_InputFileEdit.cmdLupData")]
    [System.Runtime.InteropServices.Guid("f0ba946c-c7f7-4247-abe5-efba0227740a")]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [Microsoft.VisualBasic.ComClass("f0ba946c-c7f7-4247-abe5-efba0227740a", "5ab16eac-996e-4a0e-9485-7f22f04310f1", "6f42e1a8-69f7-472e-845b-5f79e63d4108")]
    public class cmdLupData : ICommand
    {
        public cmdLupData()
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
                return "Land Use Update (.LUP)";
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
        /// The framework checks this to enable the command, and the command follows the shared
        /// Module1.bSetup flag.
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
                return "Land Use Update (.LUP)";
            }
        }

        /// <summary>
        /// A new editor form is created on every click and replaces the previous one held in the
        /// shared field. ShowDialog keeps the call here until the user closes the form.
        /// </summary>
        public void OnClick()
        {
            Module1.frmLupEditForm = new frmLupEdit();
            Module1.frmLupEditForm.ShowDialog();
        }

        /// <summary>
        /// The hook is discarded because this command needs no application reference.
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
