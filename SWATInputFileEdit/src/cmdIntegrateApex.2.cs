//BEGIN FILE cmdIntegrateApex.cs
//*********************************************************
using System;
using System.Runtime.InteropServices;
using ESRI.ArcGIS.SystemUI;

namespace SWAT_InputFileEdit
{
    /// <summary>
    /// An ArcGIS menu command that opens the APEX integration form as a modal dialog. It is
    /// available only while the shared Module1.bSetup flag is true, and it shares the opened form
    /// through Module1.frmIntegrateAPEXForm.
    /// </summary>
    [Guid("bd09bbd0-e0bc-40f8-a29b-0bf2c2b3d898")]
    [ClassInterface(ClassInterfaceType.None)]
    [ProgId("SWAT_InputFileEdit.cmdIntegrateApex")]
    [Microsoft.VisualBasic.ComClass("bd09bbd0-e0bc-40f8-a29b-0bf2c2b3d898", "1cd28a28-0b2d-4d93-91f7-634d504788af", "7c0b4868-1ddd-452b-9085-597cd6e95367")]
    public class cmdIntegrateApex : ICommand
    {
        public cmdIntegrateApex()
        {
        }

        public int Bitmap
        {
            get { return 0; }
        }

        public string Category
        {
            get { return "SWAT Tools"; }
        }

        public bool Checked
        {
            get { return false; }
        }

        /// <summary>
        /// Enabled reads Module1.bSetup on every query, so the menu item stays greyed out until
        /// other code sets that flag to true.
        /// </summary>
        public bool Enabled
        {
            get
            {
                if (Module1.bSetup == true)
                {
                    return true;
                }
                return false;
            }
        }
        public string Message
        {
            get { return null; }
        }

        public int HelpContextID
        {
            get { return 0; }
        }

        public string HelpFile
        {
            get { return null; }
        }

        /// <summary>
        /// Each click stores a fresh form in the shared field, so nothing from an earlier dialog
        /// carries over. ShowDialog blocks until the user closes the form.
        /// </summary>
        public void OnClick()
        {
            Module1.frmIntegrateAPEXForm = new frmIntegrateAPEX();
            Module1.frmIntegrateAPEXForm.ShowDialog();
        }

        /// <summary>
        /// The hook is ignored, so this command leaves Module1.m_pApp unchanged.
        /// </summary>
        public void OnCreate(object hook)
        {
        }

        public string Name => "Integrate APEX Model";

        public string Caption => "Integrate APEX Model";

        public string Tooltip => null;
    }
    //END FILE cmdIntegrateApex.cs
}
