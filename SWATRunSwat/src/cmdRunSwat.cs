/*
 * Provides the "Run SWAT" command and, through its Enabled getter, loads project state that other
 * SWAT commands read. Each poll reads the SWAT application path from the user registry, treats the
 * host window caption as the path of the project database, derives m_wsnProject from it, and
 * queries the MasterProgress table over a shared Jet connection. The first row supplies the SWAT
 * geodatabase path and the DoneModelSetup marker; bSetup is set when that marker equals 1, and the
 * command is enabled only then. cmdSetDefaultSim reads bSetup and the scenario-scanning commands
 * read m_wsnProject, so their state follows this getter.
 */
using System;
using System.Data.OleDb;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using ESRI.ArcGIS.ADF.CATIDs;
using ESRI.ArcGIS.Framework;
using ESRI.ArcGIS.SystemUI;

using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace SWAT_RunSwat
{
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("29C190A5-808B-4D2D-B259-091F8A00B7AD")]
    [ProgId("SWAT_RunSWAT.cmdRunSwat")]
    [ComClass("29C190A5-808B-4D2D-B259-091F8A00B7AD", "E5CC1967-C2E3-4D5D-9AC8-8A6BC45757EE", "E1D3B459-2D51-4721-BAAB-83C86AD0E018")]
    public class cmdRunSwat : ICommand
    {
        #region "ESRI Class Help"
        [ComRegisterFunction()]
        public static void Reg(string regKey)
        {
            MxCommands.Register(regKey);
        }

        [ComUnregisterFunction()]
        public static void Unreg(string regKey)
        {
            MxCommands.Unregister(regKey);
        }
        #endregion

        public cmdRunSwat()
        {
        }


        public int Bitmap
        {
            get
            {
                int Bitmap = default;
                return Bitmap;
            }
        }

        public string Caption
        {
            get
            {
                string Caption = "Run SWAT";
                return Caption;
            }
        }

        public string Category
        {
            get
            {
                string Category = "SWAT Tools";
                return Category;
            }
        }

        public bool Checked
        {
            get
            {
                bool Checked = default;
                return Checked;
            }
        }

        public bool Enabled
        {
            get
            {
                // GetValue returns null when SwatAppPath is not in the registry, and ToString on
                // that throws, so the value has to be present before the host polls this command.
                mRunSwat_Variables.strSWATAppPath = System.Windows.Forms.Application.UserAppDataRegistry.GetValue("SwatAppPath").ToString();
                // Cleared up front so that a failed file check below also leaves bSetup false for
                // cmdSetDefaultSim.
                mRunSwat_Variables.bSetup = false;
                Scripting.FileSystemObject fso = (Scripting.FileSystemObject)Interaction.CreateObject("Scripting.FileSystemObject", "");
                // The application caption is used as the database file path; if it does not name
                // an existing file the command is disabled and the other shared paths keep their
                // previous values.
                mRunSwat_Variables.m_wsnOutGDB = mRunSwat_Variables.m_pApp.Caption;
                if (!fso.FileExists(mRunSwat_Variables.m_wsnOutGDB))
                {
                    return false;
                }
                else
                {
                    // m_wsnProject is derived from the database path by FileDir and is the root
                    // under which the Scenarios folder is looked up.
                    mRunSwat_Variables.m_wsnProject = mInputFileEdit_Functions.FileDir(ref mRunSwat_Variables.m_wsnOutGDB);
                    bool fileChecked = false;
                    string name = mRunSWAT_Functions.FileName(mRunSwat_Variables.m_wsnOutGDB, ref fileChecked);
                    // The shared Jet connection is reused while it is open on the same database;
                    // otherwise the old one is closed and a new one is opened.
                    if (mRunSwat_Variables.cnSwatInput == null || mRunSwat_Variables.cnSwatInput.State != System.Data.ConnectionState.Open || mRunSwat_Variables.cnSwatInput.DataSource != mRunSwat_Variables.m_wsnOutGDB)
                    {
                        if (mRunSwat_Variables.cnSwatInput != null)
                            mRunSwat_Variables.cnSwatInput.Dispose();
                        // The connection lives in mRunSwat_Variables and stays open after this
                        // getter returns; it is disposed only when a closed state or a different
                        // database forces a new one.
                        mRunSwat_Variables.cnSwatInput = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + mRunSwat_Variables.m_wsnOutGDB);
                        mRunSwat_Variables.cnSwatInput.Open();
                    }
                    OleDbDataAdapter adapter;
                    // CommandTimeout is in seconds. Rows[0] below needs MasterProgress to hold at
                    // least one row; an empty table makes the indexer throw.
                    OleDbCommand cmd = new OleDbCommand("SELECT * FROM MasterProgress;", mRunSwat_Variables.cnSwatInput);
                    cmd.CommandTimeout = 30;
                    adapter = new OleDbDataAdapter();
                    adapter.SelectCommand = cmd;
                    System.Data.DataSet inoutSet = new System.Data.DataSet();
                    adapter.Fill(inoutSet, "tblMaster");
                    System.Data.DataTable inoutTable;
                    inoutTable = inoutSet.Tables["tblMaster"];
                    string localSwatGDB = Conversions.ToString(inoutTable.Rows[0]["SwatGDB"]);
                    mRunSwat_Variables.m_wsnSwatGDB = localSwatGDB;
                    // Example: with m_wsnProject C:\Proj, the text input folder becomes
                    // C:\Proj\Scenarios\Default\TxtInOut.
                    mRunSwat_Variables.m_wsnTextInOut = mRunSwat_Variables.m_wsnProject + @"\Scenarios\Default\TxtInOut";
                    // VB-style object comparison with binary text mode: a DoneModelSetup value of
                    // 1 sets bSetup, while another value such as 0 leaves it false.
                    if (Operators.ConditionalCompareObjectEqual(inoutTable.Rows[0]["DoneModelSetup"], 1, false))
                    {
                        mRunSwat_Variables.bSetup = true;
                    }
                    else
                    {
                        mRunSwat_Variables.bSetup = false;
                    }

                    if (mRunSwat_Variables.bSetup)
                        return true;
                    else
                        return false;
                }
            }
        }

        public int HelpContextID
        {
            get
            {
                int HelpContextID = default;
                return HelpContextID;
            }
        }

        public string HelpFile
        {
            get
            {
                string HelpFile = default;
                return HelpFile;
            }
        }

        public string Message
        {
            get
            {
                string Message = default;
                return Message;
            }
        }

        public string Name
        {
            get
            {
                string Name = "Run Swat";
                return Name;
            }
        }

        public void OnClick()
        {
            // A new form per click, held in frmRunSwatForm and shown modally.
            mRunSwat_Variables.frmRunSwatForm = new frmRunSwat();
            mRunSwat_Variables.frmRunSwatForm.ShowDialog();
        }

        public void OnCreate(object hook)
        {
            mRunSwat_Variables.m_pApp = (IApplication)hook;
        }

        public string Tooltip
        {
            get
            {
                string Tooltip = default;
                return Tooltip;
            }
        }
    }
}
