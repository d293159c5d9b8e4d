/*
 * Exposes a "Reservoirs" command under "SWAT Tools" that opens frmSelRes as a modal dialog. The
 * command is enabled only while Module1.bSetup is true. The form instance is kept in the shared
 * field Module1.frmSelResForm. During COM registration, Reg adds this class to the Mx commands
 * category, and Unreg removes it when the class is unregistered.
 */
using System;
using Microsoft.VisualBasic;
using ESRI.ArcGIS.SystemUI;

namespace SWAT_InputFileEdit
{
    /// <summary>
    /// The ProgId and GUIDs fix this command's COM identity; registrations made under the old
    /// values stop working if these change.
    /// </summary>
    [System.Runtime.InteropServices.ProgId("SWAT_InputFileEdit.cmdReservoirs")]
    [System.Runtime.InteropServices.Guid("BAEC1410-5DFA-4C85-BF02-9E83B8439BD5")]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [Microsoft.VisualBasic.ComClass("BAEC1410-5DFA-4C85-BF02-9E83B8439BD5", "156511EA-6391-4397-9222-43416302B2FD", "CED12A97-4C98-416B-8D75-CAF66073BAEB")]
    public class cmdReservoirs : ICommand
    {
        #region COM Registration Function
        /// <summary>
        /// Receives the registry key of this class while the assembly is registered, so that the
        /// framework can list the command.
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

        public cmdReservoirs()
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
                return "Reservoirs";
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
        /// The framework asks this to decide whether to enable the command; it reports false until
        /// Module1.bSetup is set.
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
                return "Reservoirs";
            }
        }

        /// <summary>
        /// A new selection form replaces any earlier instance in Module1.frmSelResForm. ShowDialog
        /// blocks until the form closes.
        /// </summary>
        public void OnClick()
        {
            Module1.frmSelResForm = new frmSelRes();
            Module1.frmSelResForm.ShowDialog();
        }

        /// <summary>
        /// The hook is not stored, so this command reads no application object.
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
