/*
 * Exposes a command to the ArcGIS desktop framework through COM, listed under "SWAT Tools". The
 * command is enabled only while the shared flag Module1.bSetup is true. A click opens frmBsnEdit
 * as a modal dialog and keeps that instance in the shared field Module1.frmBsnEditForm. The static
 * Reg and Unreg methods run when the class is registered or unregistered for COM, adding it to or
 * removing it from the Mx commands category.
 */
using System;
using Microsoft.VisualBasic;
using ESRI.ArcGIS.SystemUI;

namespace SWAT_InputFileEdit
{
    /// <summary>
    /// The ProgId and class GUID identify this command to COM and to the framework. Changing them
    /// leaves existing registrations pointing at an id that no longer exists.
    /// </summary>
    [System.Runtime.InteropServices.ProgId("SWAT_InputFileEdit.cmdBsnData")]
    [System.Runtime.InteropServices.Guid("30440172-FD29-4814-B3D9-66B2DCE26327")]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [Microsoft.VisualBasic.ComClass("30440172-FD29-4814-B3D9-66B2DCE26327", "34139CFC-9AC4-41E7-9D62-8833A52E732D", "ADB44695-919B-4579-B45D-8722C193191B")]
    public class cmdBsnData : ICommand
    {
        #region COM Registration Function
        /// <summary>
        /// Runs when the assembly is registered for COM and receives the registry key of this
        /// class.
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

        public cmdBsnData()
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
                return "General Data (.BSN)";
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
        /// The framework queries this to enable or grey out the command, so the command stays
        /// unusable until other code sets Module1.bSetup.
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
                return "General Data (.BSN)";
            }
        }

        /// <summary>
        /// A new form is built on every click and replaces any instance held in
        /// Module1.frmBsnEditForm; ShowDialog blocks here until the user closes it.
        /// </summary>
        public void OnClick()
        {
            Module1.frmBsnEditForm = new frmBsnEdit();
            Module1.frmBsnEditForm.ShowDialog();
        }

        /// <summary>
        /// The hook is discarded, so this command keeps no application reference of its own.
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
