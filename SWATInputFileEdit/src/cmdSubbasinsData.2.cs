//BEGIN FILE cmdSubbasinsData.cs
//******************************************************************************************
using System;
using System.Runtime.InteropServices;
using ESRI.ArcGIS.ADF.CATIDs;
using ESRI.ArcGIS.Framework;
using ESRI.ArcGIS.SystemUI;

namespace SWAT_InputFileEdit
{
    /// <summary>
    /// Menu command that opens the subbasin input editor.
    /// </summary>
    [Guid("E0705A1A-A1D3-4322-989B-0DEA93F40EB6")]
    [ClassInterface(ClassInterfaceType.None)]
    [ProgId("SWAT_InputFileEdit.cmdSubbasinsData")]
    [Microsoft.VisualBasic.ComClass("E0705A1A-A1D3-4322-989B-0DEA93F40EB6", "F1C288DD-9010-4F95-9EC3-AEFCE542D799", "D4F710E7-03B7-4B4F-B5F0-7ED41F9ACA17")]
    public class cmdSubbasinsData : ICommand
    {
        #region "COM Registration Function(s)"
        /// <summary>
        /// Adds the class to the ArcMap command category at registration.
        /// </summary>
        [ComRegisterFunction()]
        public static void Reg(string regKey)
        {
            MxCommands.Register(regKey);
        }

        /// <summary>
        /// Removes the category entry at unregistration.
        /// </summary>
        [ComUnregisterFunction()]
        public static void Unreg(string regKey)
        {
            MxCommands.Unregister(regKey);
        }
        #endregion
        public cmdSubbasinsData()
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
        /// A new form replaces the shared instance and is shown modally.
        /// </summary>
        public void OnClick()
        {
            Module1.frmEditSubInputForm = new frmEditSubInput();
            Module1.frmEditSubInputForm.ShowDialog();
        }
        /// <summary>
        /// Stores the host application in the shared field, as the database command also does;
        /// whichever command is created last sets the value.
        /// </summary>
        public void OnCreate(object hook)
        {
            Module1.m_pApp = (IApplication)hook;
        }
        public string Caption
        {
            // This property allows you to define the text that will appear on the menu for this command
            get { return "Subbasins Data"; }
        }

        public string Tooltip
        {
            get { return null; }
        }

        public string Name
        {
            get
            {

                // This property defines the Name of this Command. This is the name that will turn up inside the Menu Registry when this object is registered
                return "Subbasins Data";
            }
        }
    }

    //END FILE cmdSubbasinsData.cs
}
