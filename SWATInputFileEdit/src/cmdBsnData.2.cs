//BEGIN FILE cmdBsnData.cs
//******************************************************************************************
using System;
using System.Runtime.InteropServices;
using ESRI.ArcGIS.ADF.CATIDs;
using ESRI.ArcGIS.SystemUI;

namespace SWAT_InputFileEdit
{
    /// <summary>
    /// Menu command that opens the basin-wide settings editor as a modal dialog; it is listed under
    /// the "SWAT Tools" category.
    /// </summary>
    [Guid("30440172-FD29-4814-B3D9-66B2DCE26327")]
    [ClassInterface(ClassInterfaceType.None)]
    [ProgId("SWAT_InputFileEdit.cmdBsnData")]
    [Microsoft.VisualBasic.ComClass("30440172-FD29-4814-B3D9-66B2DCE26327", "34139CFC-9AC4-41E7-9D62-8833A52E732D", "ADB44695-919B-4579-B45D-8722C193191B")]
    public class cmdBsnData : ICommand
    {
        #region "COM Registration Function(s)"
        /// <summary>
        /// Called by COM registration so the class is also registered under the ArcMap command
        /// category; removing it leaves the command out of the Customize dialog.
        /// </summary>
        [ComRegisterFunction()]
        public static void Reg(string regKey)
        {
            MxCommands.Register(regKey);
        }

        /// <summary>
        /// Reverses the category entry written by Reg when the assembly is unregistered.
        /// </summary>
        [ComUnregisterFunction()]
        public static void Unreg(string regKey)
        {
            MxCommands.Unregister(regKey);
        }
        #endregion
        public cmdBsnData()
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
        /// A new form is created on each click and stored in the shared module field, replacing any
        /// earlier instance; ShowDialog blocks until the user closes it.
        /// </summary>
        public void OnClick()
        {
            Module1.frmBsnEditForm = new frmBsnEdit();
            Module1.frmBsnEditForm.ShowDialog();
        }
        public void OnCreate(object hook)
        {
        }
        public string Caption
        {
            // This property allows you to define the text that will appear on the menu for this command
            get { return "General Data (.BSN)"; }
        }
        public string Tooltip
        {
            get { return null; }
        }
        public string Name
        {
            // Name and Caption hold the same text, so renaming one without the other makes the
            // menu entry and the registered name differ.
            get
            {

                // This property defines the Name of this Command. This is the name that will turn up inside the Menu Registry when this object is registered
                return "General Data (.BSN)";
            }
        }
        /// <summary>
        /// The command stays greyed out until project setup has set the shared flag, because the
        /// editor depends on the setup state.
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
                bool tempChecked = default;
                return tempChecked;
            }
        }
    }
    //END FILE cmdBsnData.cs
}
