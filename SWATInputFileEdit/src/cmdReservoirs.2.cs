//BEGIN FILE cmdReservoirs.cs
//******************************************************************************************
using System;
using System.Runtime.InteropServices;
using ESRI.ArcGIS.ADF.CATIDs;
using ESRI.ArcGIS.SystemUI;

namespace SWAT_InputFileEdit
{
    /// <summary>
    /// Menu command that opens the reservoir selector.
    /// </summary>
    [Guid("BAEC1410-5DFA-4C85-BF02-9E83B8439BD5")]
    [ClassInterface(ClassInterfaceType.None)]
    [ProgId("SWAT_InputFileEdit.cmdReservoirs")]
    [Microsoft.VisualBasic.ComClass("BAEC1410-5DFA-4C85-BF02-9E83B8439BD5", "156511EA-6391-4397-9222-43416302B2FD", "CED12A97-4C98-416B-8D75-CAF66073BAEB")]
    public class cmdReservoirs : ICommand
    {
        #region "COM Registration Function(s)"
        /// <summary>
        /// Registers the class in the ArcMap command category so it shows up in customization.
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
        public cmdReservoirs()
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
        /// Greyed out until project setup has set the shared flag, because the selector depends on
        /// the project data.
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
        /// <summary>
        /// Each click builds a new selector and stores it in the shared field before showing it
        /// modally.
        /// </summary>
        public void OnClick()
        {
            Module1.frmSelResForm = new frmSelRes();
            Module1.frmSelResForm.ShowDialog();
        }
        public void OnCreate(object hook)
        {
        }
        public string Tooltip
        {
            get { return null; }
        }
        public string Caption
        {
            // This property allows you to define the text that will appear on the menu for this command
            get { return "Reservoirs"; }
        }
        /// <summary>
        /// Must stay the same as Caption so the registry name and the menu text agree.
        /// </summary>
        public string Name
        {
            get
            {

                // This property defines the Name of this Command. This is the name that will turn up inside the Menu Registry when this object is registered
                return "Reservoirs";
            }
        }
    }

    //END FILE cmdReservoirs.cs
}
