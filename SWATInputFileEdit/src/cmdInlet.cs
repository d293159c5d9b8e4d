/*
 * Exposes an "Inlet Discharges" command under "SWAT Tools" that reuses the point-source selection
 * form for inlets. The command is enabled only while Module1.bSetup is true. A click creates
 * frmSelPtSrc and stores it in Module1.frmSelPtSrcForm. It then sets the title, label and type
 * code before showing the form modally. Reg and Unreg add the class to, or remove it from, the Mx
 * commands category during COM registration.
 */
using System;
using Microsoft.VisualBasic;
using ESRI.ArcGIS.SystemUI;

namespace SWAT_InputFileEdit
{
    /// <summary>
    /// These attributes fix the COM identity the framework uses to find this command; altering the
    /// GUIDs orphans existing registrations.
    /// </summary>
    [System.Runtime.InteropServices.ProgId("SWAT_InputFileEdit.cmdInlet")]
    [System.Runtime.InteropServices.Guid("4056FDD8-2E8F-49BD-AB38-93E530DE5C91")]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [Microsoft.VisualBasic.ComClass("4056FDD8-2E8F-49BD-AB38-93E530DE5C91", "670FE32E-98BE-4E2A-BAF2-8A7A501C687F", "7B920A6C-BEB6-48FC-8B3A-6DA8BD03499A")]
    public class cmdInlet : ICommand
    {
        #region COM Registration Function
        /// <summary>
        /// Called during COM registration with this class's registry key so that the framework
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

        public cmdInlet()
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
                return "Inlet Discharges";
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
        /// The framework asks this to decide whether the command can be clicked; it stays false
        /// until Module1.bSetup is set elsewhere.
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
                return "Inlet Discharges";
            }
        }

        /// <summary>
        /// This click turns the shared point-source selection form into an inlet picker by setting
        /// its window title, its label text and the type code "ppi".
        /// </summary>
        public void OnClick()
        {

            Module1.frmSelPtSrcForm = new frmSelPtSrc();
            Module1.frmSelPtSrcForm.Text = "Select Inlet";
            Module1.frmSelPtSrcForm.mLabelText = "Select Inlet";
            // These assignments come before ShowDialog because WinForms raises the form's Load
            // event during ShowDialog. Code run at that point would see these values only if they
            // are set first.
            Module1.frmSelPtSrcForm.mType = "ppi";

            // ShowDialog is modal and returns only after the form closes.
            Module1.frmSelPtSrcForm.ShowDialog();
        }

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
