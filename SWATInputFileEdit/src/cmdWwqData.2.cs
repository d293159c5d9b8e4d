//BEGIN FILE cmdWwqData.cs
//******************************************************************************************
using System;
using System.Runtime.InteropServices;
using ESRI.ArcGIS.ADF.CATIDs;
using ESRI.ArcGIS.SystemUI;

namespace SWAT_InputFileEdit
{
    /// <summary>
    /// Menu command that opens the stream water quality editor.
    /// </summary>
    [Guid("931F1FDD-072F-402F-B76C-9767669F6142")]
    [ClassInterface(ClassInterfaceType.None)]
    [ProgId("SWAT_InputFileEdit.cmdWwqData")]
    [Microsoft.VisualBasic.ComClass("931F1FDD-072F-402F-B76C-9767669F6142", "07FCD9EC-FE24-4447-9143-3E761CD251B9", "789C6CAE-FF47-453A-A5E9-60AFB1F5A37A")]
    public class cmdWwqData : ICommand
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
        public cmdWwqData()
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
            get { return "Water Quality Data (.WWQ)"; }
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
                return "Water Quality Data (.WWQ)";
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
        /// A new editor form replaces the shared instance and is shown modally.
        /// </summary>
        public void OnClick()
        {
            Module1.frmWwqEditForm = new frmWwqEdit();
            Module1.frmWwqEditForm.ShowDialog();
        }
        public void OnCreate(object hook)
        {
        }
    }

    //END FILE cmdWwqData.cs
}
