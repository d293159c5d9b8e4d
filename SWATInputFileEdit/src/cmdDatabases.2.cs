//BEGIN FILE cmdDatabases.cs
//******************************************************************************************
using System;
using System.Runtime.InteropServices;
using ESRI.ArcGIS.Framework;
using ESRI.ArcGIS.SystemUI;

namespace SWAT_InputFileEdit
{
    /// <summary>
    /// Menu command that opens the database editor; unlike the other commands, whether it is
    /// enabled depends on a file check rather than the setup flag.
    /// </summary>
    [Guid("AC5F7938-F810-447F-8CBE-1B469F792D75")]
    [ClassInterface(ClassInterfaceType.None)]
    [ProgId("SWAT_InputFileEdit.cmdDatabases")]
    [Microsoft.VisualBasic.ComClass("AC5F7938-F810-447F-8CBE-1B469F792D75", "DC563C6E-308A-4E12-8742-857A013BCC40", "E173D49A-60E3-4657-9A8B-6591ADEC9092")]
    public class cmdDatabases : ICommand
    {
        public cmdDatabases()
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
        /// This is evaluated each time the framework refreshes the command, so a file system object
        /// is created on every check.
        /// </summary>
        public bool Enabled
        {
            get
            {
                object fso;
                fso = Microsoft.VisualBasic.Interaction.CreateObject("Scripting.FileSystemObject");
                // The check treats the application caption as a file path, and the command is
                // enabled only while a file exists at that path; if OnCreate has not yet stored
                // the application, m_pApp is not set when this runs.
                if ((((Scripting.FileSystemObject)fso).FileExists(Module1.m_pApp.Caption)) == false)
                {
                    return false;
                }
                return true;
            }
        }
        /// <summary>
        /// A new editor form replaces the shared instance and is shown modally.
        /// </summary>
        public void OnClick()
        {
            Module1.frmEditDatabasesForm = new frmEditDatabases();
            Module1.frmEditDatabasesForm.ShowDialog();
        }
        /// <summary>
        /// The host passes the application as the hook, and it is stored in the shared module field
        /// that Enabled reads; if the cast fails, creation throws.
        /// </summary>
        public void OnCreate(object hook)
        {
            Module1.m_pApp = (IApplication)hook;
        }
        public string Caption
        {
            // This property allows you to define the text that will appear on the menu for this command
            get { return "Databases"; }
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
                return "Databases";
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
    //END FILE cmdDatabases.cs
}
