/*
 * An ArcMap command that opens the table-writing dialog once weather data for the SWAT project has
 * been set up. Enabled takes the project database path from the application caption and keeps one
 * shared Jet OLE DB connection to it in Module1.cnSwatInput. It loads MasterProgress, refreshes
 * Module1's project paths, soil option and weather flag, and opens a second shared connection,
 * cnSwatParam, to the database named in SwatGDB. The command is enabled only when DoneWeather is
 * 1, and OnClick then shows frmWriteTables modally.
 */
using System;
using System.Runtime.InteropServices;
using System.Drawing;
using System.Windows.Forms;
using ESRI.ArcGIS.ADF.CATIDs;
using ESRI.ArcGIS.Framework;
using ESRI.ArcGIS.ArcMapUI;
using ESRI.ArcGIS.DataSourcesGDB;
using ESRI.ArcGIS.Geodatabase;
using ESRI.ArcGIS.SystemUI;
using System.Data.OleDb;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Data;

namespace SWAT_InputFileGen
{
    [Guid("EBFF893A-60E6-4C57-BA0C-8F8EA5470990")]
    [ClassInterface(ClassInterfaceType.None)]
    [ProgId("SWAT_InputFileGen.cmdWriteAll")]
    [Microsoft.VisualBasic.ComClass("EBFF893A-60E6-4C57-BA0C-8F8EA5470990", "B54AE6E2-AE38-4399-B117-9414430917C0", "335DAFAD-C122-4FD2-9409-D5D3879533CB")]
    public class cmdWriteAll : ICommand
    {
        #region COM Registration Function(s)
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



        public cmdWriteAll()
        {

        }

        public int Bitmap
        {
            get
            {
                int functionReturnValue = default;
                return functionReturnValue;
            }
        }

        public string Caption
        {
            get
            {
                string functionReturnValue = null;
                functionReturnValue = "Write SWAT Input Tables";
                return functionReturnValue;
            }
        }

        public string Category
        {
            get
            {
                string functionReturnValue = null;
                functionReturnValue = "SWAT Tools";
                return functionReturnValue;
            }
        }

        public bool Checked
        {
            get
            {
                bool functionReturnValue = default;
                return functionReturnValue;
            }
        }

        public bool Enabled
        {
            get
            {
                //with weather simulation done to be true

                Scripting.FileSystemObject ofso = (Scripting.FileSystemObject)Interaction.CreateObject("Scripting.FileSystemObject", "");
                Module1.m_wsnOutGDB = Module1.m_pApp.Caption;
                if (!ofso.FileExists(Module1.m_wsnOutGDB))
                    return false;
                Module1.m_wsnProject = mSwatFunctions.FileDir(ref Module1.m_wsnOutGDB);
                string psPath = Module1.m_wsnOutGDB;
                bool bLongFileName = false;
                string m_wsnOutGDBName = mSwatFunctions.FileName(psPath, ref bLongFileName);

                // The connection is created once and reused across calls to Enabled; the state
                // check below reopens it if it was closed in between.
                if (Module1.cnSwatInput == null)
                {
                    Module1.cnSwatInput = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Module1.m_wsnOutGDB);
                    Module1.cnSwatInput.Open();
                }

                if (Module1.cnSwatInput.State == System.Data.ConnectionState.Closed)
                    Module1.cnSwatInput.Open();


                // The whole table is filled into a DataTable, but only Rows[0] is used, so
                // MasterProgress needs at least one row.
                OleDbCommand cmdSWAT = new OleDbCommand("SELECT * FROM MasterProgress;", Module1.cnSwatInput);
                cmdSWAT.CommandTimeout = 30;

                OleDbDataAdapter daSWAT = new OleDbDataAdapter();
                daSWAT.SelectCommand = cmdSWAT;

                DataTable dtSwat = new DataTable();
                daSWAT.Fill(dtSwat);

                // SwatGDB is used as-is as the Jet Data Source below, unlike RasterGDB, which is
                // joined to the project folder, so the stored value must already be a path Jet can
                // open.
                Module1.m_wsnSwatGDB = Conversions.ToString(dtSwat.Rows[0]["SwatGDB"]);
                string sfilename;
                sfilename = Conversions.ToString(dtSwat.Rows[0]["RasterGDB"]);
                Module1.m_wsnRasGDB = Module1.m_wsnProject + @"\" + sfilename;
                Module1.m_wsnGrid = Module1.m_wsnProject + @"\Watershed\Grid";
                Module1.m_wsnText = Module1.m_wsnProject + @"\Watershed\text";
                Module1.m_wsnTextInOut = Module1.m_wsnProject + @"\Scenarios\Default\TxtInOut";
                Module1.sSoilOption = Conversions.ToString(dtSwat.Rows[0]["SoilOption"]);

                // A stored 1 sets bWeat; any other value, 0 included, clears it and disables the
                // command.
                if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(dtSwat.Rows[0]["DoneWeather"], (object)1, false)))
                    Module1.bWeat = true;
                else
                    Module1.bWeat = false;


                // This connection is opened whether or not the command ends up enabled, so both
                // connections stay open in Module1 after the first call.
                if (Module1.cnSwatParam == null)
                {
                    Module1.cnSwatParam = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Module1.m_wsnSwatGDB);
                    Module1.cnSwatParam.Open();
                }
                if (Module1.cnSwatParam.State == System.Data.ConnectionState.Closed)
                    Module1.cnSwatParam.Open();


                if (Module1.bWeat)
                    return true;
                else
                    return false;
            }
        }



        public int HelpContextID
        {
            get
            {
                int functionReturnValue = default;
                return functionReturnValue;
            }
        }

        public string HelpFile
        {
            get
            {
                string functionReturnValue = null;
                return functionReturnValue;
            }
        }

        public string Message
        {
            get
            {
                string functionReturnValue = null;
                return functionReturnValue;
            }
        }

        public string Name
        {
            get
            {
                string functionReturnValue = null;
                functionReturnValue = "Write All";
                return functionReturnValue;
            }
        }

        public void OnClick()
        {

            // A new form is built on each click, kept in Module1 and shown modally.
            Module1.frmWriteTablesForm = new frmWriteTables();
            Module1.frmWriteTablesForm.ShowDialog();
        }


        public void OnCreate(object hook)
        {
            Module1.m_pApp = (IApplication)hook;

        }

        public string Tooltip
        {
            get
            {
                string functionReturnValue = null;
                return functionReturnValue;
            }
        }
    }
}
