/*
 * Exposes a "Databases" command under "SWAT Tools" that opens frmEditDatabases as a modal dialog.
 * Unlike the commands gated by Module1.bSetup, it is enabled only when the application's window
 * caption names a file that exists on disk. OnCreate stores the framework hook in the shared field
 * Module1.m_pApp, which Enabled then reads. OnCreate must therefore run before Enabled is queried.
 */
using System;
using Microsoft.VisualBasic;
using ESRI.ArcGIS.SystemUI;
using ESRI.ArcGIS.Framework;
namespace SWAT_InputFileEdit
{
    /// <summary>
    /// The ProgId and GUIDs fix this class's COM identity; registrations made under the old values
    /// stop matching if they change.
    /// </summary>
    [System.Runtime.InteropServices.ProgId("SWAT_InputFileEdit.cmdDatabases")]
    [System.Runtime.InteropServices.Guid("AC5F7938-F810-447F-8CBE-1B469F792D75")]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [Microsoft.VisualBasic.ComClass("AC5F7938-F810-447F-8CBE-1B469F792D75", "DC563C6E-308A-4E12-8742-857A013BCC40", "E173D49A-60E3-4657-9A8B-6591ADEC9092")]
    public class cmdDatabases : ICommand
    {
        public cmdDatabases()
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
                return "Databases";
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
        /// A new Scripting.FileSystemObject is created on every query. The caption is passed to
        /// FileExists as a path, so a caption that is not an existing file's path disables the
        /// command.
        /// </summary>
        public bool Enabled
        {
            get
            {
                Scripting.FileSystemObject fs = new Scripting.FileSystemObject();
                if (!fs.FileExists(Module1.m_pApp.Caption))
                {
                    return false;
                }

                return true;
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
                return "Databases";
            }
        }

        public void OnClick()
        {

            // The form is kept in a shared Module1 field, so the most recent instance is reachable
            // from elsewhere. Each click replaces that instance.
            Module1.frmEditDatabasesForm = new frmEditDatabases();

            Module1.frmEditDatabasesForm.ShowDialog();
        }

        /// <summary>
        /// The cast throws if the hook is not an IApplication. cmdSubbasinsData writes the same
        /// shared field, so whichever command is created last sets its value.
        /// </summary>
        public void OnCreate(object hook)
        {
            Module1.m_pApp = (IApplication)hook;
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
