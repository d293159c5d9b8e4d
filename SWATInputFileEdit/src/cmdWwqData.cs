/*
 * Exposes a "Water Quality Data (.WWQ)" command under "SWAT Tools". The command is enabled only
 * while the shared flag Module1.bSetup is true. A click creates frmWwqEdit, stores it in
 * Module1.frmWwqEditForm and shows it modally. The static Reg and Unreg methods run when the
 * assembly is registered or unregistered for COM, adding the class to or removing it from the Mx
 * commands category.
 */
using System;
using Microsoft.VisualBasic;
using ESRI.ArcGIS.SystemUI;
namespace SWAT_InputFileEdit
{
    /// <summary>
    /// These attributes fix the COM identity of this command; new GUIDs would not match
    /// registrations made under the current ones.
    /// </summary>
    [System.Runtime.InteropServices.ProgId("SWAT_InputFileEdit.cmdWwqData")]
    [System.Runtime.InteropServices.Guid("931F1FDD-072F-402F-B76C-9767669F6142")]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [Microsoft.VisualBasic.ComClass("931F1FDD-072F-402F-B76C-9767669F6142", "07FCD9EC-FE24-4447-9143-3E761CD251B9", "789C6CAE-FF47-453A-A5E9-60AFB1F5A37A")]
    public class cmdWwqData : ICommand
    {
        #region COM Registration Function
        /// <summary>
        /// Receives this class's registry key during COM registration, so that the framework lists
        /// the command.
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

        public cmdWwqData()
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
                return "Water Quality Data (.WWQ)";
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
        /// The framework queries this to enable or grey out the command, and the command follows
        /// Module1.bSetup.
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
                return "Water Quality Data (.WWQ)";
            }
        }

        /// <summary>
        /// A new editor form replaces any instance already held in Module1.frmWwqEditForm.
        /// ShowDialog keeps the call here until the dialog closes.
        /// </summary>
        public void OnClick()
        {
            Module1.frmWwqEditForm = new frmWwqEdit();

            Module1.frmWwqEditForm.ShowDialog();
        }

        /// <summary>
        /// The hook is discarded, so this command holds no application reference.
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
