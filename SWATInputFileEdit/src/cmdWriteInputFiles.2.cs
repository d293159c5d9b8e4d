//BEGIN FILE cmdWriteInputFiles.cs
//******************************************************************************************
using System;
using System.Runtime.InteropServices;
using ESRI.ArcGIS.ADF.CATIDs;
using ESRI.ArcGIS.SystemUI;

namespace SWAT_InputFileEdit
{
    /// <summary>
    /// Menu command that opens the form for rewriting the model input files from the current
    /// project data.
    /// </summary>
    [Guid("69B2C972-FBCB-41D4-9EF2-49D5F5249838")]
    [ClassInterface(ClassInterfaceType.None)]
    [ProgId("SWAT_InputFileEdit.cmdWriteInputFiles")]
    [Microsoft.VisualBasic.ComClass("69B2C972-FBCB-41D4-9EF2-49D5F5249838", "33E965C4-D225-4419-923D-F8ADFACF19D5", "A1551876-E640-4A3D-8E2C-069DDE1645B8")]
    public class cmdWriteInputFiles : ICommand
    {
        #region "COM Registration Function(s)"
        /// <summary>
        /// Registers the class in the ArcMap command category.
        /// </summary>
        [ComRegisterFunction()]
        public static void Reg(string regKey)
        {
            MxCommands.Register(regKey);
        }

        /// <summary>
        /// Removes the category entry when the assembly is unregistered.
        /// </summary>
        [ComUnregisterFunction()]
        public static void Unreg(string regKey)
        {
            MxCommands.Unregister(regKey);
        }
        #endregion
        public cmdWriteInputFiles()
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
        public string Category
        {
            get { return "SWAT Tools"; }
        }
        /// <summary>
        /// Writing the files needs a configured project, so the command is disabled until the setup
        /// flag is set.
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
        /// <summary>
        /// A new form replaces the shared instance on each click; ShowDialog blocks until it is
        /// closed.
        /// </summary>
        public void OnClick()
        {
            Module1.frmWriteInputFilesForm = new frmWriteInputFiles();
            Module1.frmWriteInputFilesForm.ShowDialog();
        }
        public void OnCreate(object hook)
        {
        }
        public string Caption
        {
            // This property allows you to define the text that will appear on the menu for this command
            get { return "Rewrite SWAT Input Files"; }
        }

        public string Tooltip
        {
            get { return null; }
        }

        /// <summary>
        /// Keep this the same as Caption so the menu text and the registered name match.
        /// </summary>
        public string Name
        {
            get
            {

                // This property defines the Name of this Command. This is the name that will turn up inside the Menu Registry when this object is registered
                return "Rewrite SWAT Input Files";
            }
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

    //END FILE cmdWriteInputFiles.cs
}
