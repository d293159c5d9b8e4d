//BEGIN FILE cmdInlet.cs
//******************************************************************************************
using System;
using System.Runtime.InteropServices;
using ESRI.ArcGIS.ADF.CATIDs;
using ESRI.ArcGIS.SystemUI;

namespace SWAT_InputFileEdit
{
    /// <summary>
    /// Menu command that opens the point-source selector set up for inlet discharges.
    /// </summary>
    [Guid("4056FDD8-2E8F-49BD-AB38-93E530DE5C91")]
    [ClassInterface(ClassInterfaceType.None)]
    [ProgId("SWAT_InputFileEdit.cmdInlet")]
    [Microsoft.VisualBasic.ComClass("4056FDD8-2E8F-49BD-AB38-93E530DE5C91", "670FE32E-98BE-4E2A-BAF2-8A7A501C687F", "7B920A6C-BEB6-48FC-8B3A-6DA8BD03499A")]
    public class cmdInlet : ICommand
    {
        #region "COM Registration Function(s)"
        /// <summary>
        /// Adds the class to the ArcMap command category during COM registration so it can be
        /// placed on menus.
        /// </summary>
        [ComRegisterFunction()]
        public static void Reg(string regKey)
        {
            MxCommands.Register(regKey);
        }

        /// <summary>
        /// Removes the category entry on unregistration.
        /// </summary>
        [ComUnregisterFunction()]
        public static void Unreg(string regKey)
        {
            MxCommands.Unregister(regKey);
        }
        #endregion
        public cmdInlet()
        {
        }
        public int Bitmap
        {
            get
            {
                int tempBitmap = 0;
                return tempBitmap;
            }
        }
        public string Caption
        {
            // This property allows you to define the text that will appear on the menu for this command
            get { return "Inlet Discharges"; }
        }

        public string Tooltip
        {
            get { return null; }
        }

        public string Category
        {
            get { return "SWAT Tools"; }
        }
        /// <summary>
        /// Enabled only after project setup has set the shared flag.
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
        public string Name
        {
            get
            {

                // This property defines the Name of this Command. This is the name that will turn up inside the Menu Registry when this object is registered
                return "Inlet Discharges";
            }
        }
        /// <summary>
        /// The same selector form serves several point types; here the title, label and type code
        /// are set before the dialog is shown, so the form must read them on load rather than in
        /// its constructor.
        /// </summary>
        public void OnClick()
        {
            Module1.frmSelPtSrcForm = new frmSelPtSrc();
            Module1.frmSelPtSrcForm.Text = "Select Inlet";
            Module1.frmSelPtSrcForm.mLabelText = "Select Inlet";
            // The type code "ppi" tells the shared selector to list inlets; the form decides what
            // each code means.
            Module1.frmSelPtSrcForm.mType = "ppi";
            Module1.frmSelPtSrcForm.ShowDialog();
        }
        public void OnCreate(object hook)
        {
        }

        public int HelpContextID
        {
            get { return 0; }
        }

        public string HelpFile
        {
            get { return null; }
        }

        public string Message
        {
            get { return null; }
        }

        public bool Checked
        {
            get
            {

                // Use this property to define whether the command shows as checked or not when it appears on a menu or a toolbar
                bool tempChecked;
                tempChecked = false;

                return tempChecked;
            }
        }
    }

    //END FILE cmdInlet.cs
}
