//BEGIN FILE cmdLupData.cs
//*********************************************************
using System;
using System.Runtime.InteropServices;
using ESRI.ArcGIS.SystemUI;

namespace SWAT_InputFileEdit
{
    /// <summary>
    /// Menu command that opens the land use update editor. It has no COM registration functions, so
    /// it is not added to the command category the way the commands with Reg and Unreg are.
    /// </summary>
    [Guid("f0ba946c-c7f7-4247-abe5-efba0227740a")]
    [ClassInterface(ClassInterfaceType.None)]
    [ProgId("SWAT_InputFileEdit.cmdLupData")]
    [Microsoft.VisualBasic.ComClass("f0ba946c-c7f7-4247-abe5-efba0227740a", "5ab16eac-996e-4a0e-9485-7f22f04310f1", "6f42e1a8-69f7-472e-845b-5f79e63d4108")]
    public class cmdLupData : ICommand
    {
        public cmdLupData()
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
            get { return "Land Use Update (.LUP)"; }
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
        /// Enabled only once project setup has set the shared flag.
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
                return "Land Use Update (.LUP)";
            }
        }
        /// <summary>
        /// A new editor form replaces any earlier shared instance and blocks until it is closed.
        /// </summary>
        public void OnClick()
        {
            Module1.frmLupEditForm = new frmLupEdit();
            Module1.frmLupEditForm.ShowDialog();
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
    //END FILE cmdLupData.cs
}
