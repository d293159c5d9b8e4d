/*
 * An ArcMap command that opens the weather station dialog for a SWAT project. ArcMap hands the
 * application object to OnCreate, which stores it in Module1.m_pApp. Enabled then treats the
 * application caption as the path of the project database, reads the first MasterProgress row, and
 * fills Module1's shared project paths and write flag. It enables the command only once the soil
 * and land step is recorded as done. OnClick checks that the focus map has a layer named Watershed
 * and a defined spatial reference before showing frmWeather modally, while Reg and Unreg add or
 * remove the class from ArcMap's command category during COM registration.
 */
using System;
using System.Runtime.InteropServices;
using System.Drawing;
using System.Reflection;
using System.IO;
using System.Windows.Forms;
using ESRI.ArcGIS.ADF.CATIDs;
using ESRI.ArcGIS.Framework;
using ESRI.ArcGIS.ArcMapUI;
using ESRI.ArcGIS.DataSourcesGDB;
using ESRI.ArcGIS.Geodatabase;
using ESRI.ArcGIS.Geometry;
using ESRI.ArcGIS.SystemUI;
using System.Data.OleDb;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace SWAT_InputFileGen
{
    [Guid("10C11082-A100-40AD-A09F-C5697C9DB201")]
    [ClassInterface(ClassInterfaceType.None)]
    [Microsoft.VisualBasic.ComClass("10C11082-A100-40AD-A09F-C5697C9DB201", "02EDC3CE-59A4-4C1F-8286-1A6D78239F00", "B0199BAC-037F-4EBE-893F-69B6E5A276BE")]
    [ProgId("SWAT_InputFileGen.cmdWeather")]
    public class cmdWeather : ICommand
    {

        #region COM Registration Function(s)
        [ComRegisterFunction()]
        public static void Reg(string regKey)
        {
            // Runs during COM registration and files the class under the ArcMap commands component
            // category so it can be placed on menus and toolbars.
            MxCommands.Register(regKey);
        }

        [ComUnregisterFunction()]
        public static void Unreg(string regKey)
        {
            MxCommands.Unregister(regKey);
        }
        #endregion



        public cmdWeather()
        {

        }
        /// <summary>
        /// Zero means no bitmap handle, so the command shows only its caption.
        /// </summary>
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
                functionReturnValue = "Weather Stations";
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
                //with map has to have a watershed subbasin and swat gis setup to be true

                // Get execution path for Tool
                System.Reflection.Assembly m_Assembly = System.Reflection.Assembly.GetExecutingAssembly();
                // Location is the full path of this assembly, so strSWATAppPath becomes its folder
                // with a trailing backslash, the root under which the Databases folder is found
                // below.
                string Path = m_Assembly.Location;
                Module1.strSWATAppPath = System.IO.Path.GetDirectoryName(Path) + @"\";

                ICursor pCursor = null;
                // The late-bound FileSystemObject is used only to test whether the caption names
                // an existing file.
                Scripting.FileSystemObject ofso = (Scripting.FileSystemObject)Interaction.CreateObject("Scripting.FileSystemObject", "");
                // The window caption is taken as the project database path; if no such file exists
                // the command is disabled before any database is opened or any other Module1 path
                // is changed.
                Module1.m_wsnOutGDB = Module1.m_pApp.Caption;
                if (!ofso.FileExists(Module1.m_wsnOutGDB))
                    return false;

                // FileDir yields the folder holding the project database; every project path
                // derived below is rooted there.
                Module1.m_wsnProject = mSwatFunctions.FileDir(ref Module1.m_wsnOutGDB);
                string psPath = Module1.m_wsnOutGDB;
                bool bLongFileName = false;
                string m_wsnOutGDBName = mSwatFunctions.FileName(psPath, ref bLongFileName);

                // -------------------------054----get gdb names - 

                object database;
                database = mSwatUtil_InputFileGen.openAccessWorkspace(Module1.m_wsnOutGDB);
                IFeatureWorkspace pWSnWorkspace;
                pWSnWorkspace = (IFeatureWorkspace)database;
                ITable pWsnTable;
                pWsnTable = pWSnWorkspace.OpenTable("MasterProgress");
                // A null filter returns every row, but only the first is read, so MasterProgress
                // must hold at least one row.
                pCursor = (ICursor)pWsnTable.Search(null, false);
                IRow pWsnRow = default;
                pWsnRow = pCursor.NextRow();
                string sfilename;
                sfilename = Conversions.ToString(pWsnRow.get_Value(pWsnRow.Fields.FindField("RasterGDB")));
                // RasterGDB is stored as a bare name and joined to the project folder, e.g. folder
                // P and value Ras.mdb give P\Ras.mdb; SwatGDB is kept exactly as stored.
                Module1.m_wsnRasGDB = Module1.m_wsnProject + @"\" + sfilename;
                Module1.m_wsnSwatGDB = Conversions.ToString(pWsnRow.get_Value(pWsnRow.Fields.FindField("SwatGDB")));

                // The soils databases sit at fixed places under the tool's own folder, not the
                // project.
                Module1.m_wsnSoilsGDB = Module1.strSWATAppPath + @"Databases\SWAT_US_Soils.mdb";
                Module1.m_wsnSSURGOGDB = Module1.strSWATAppPath + @"Databases\SWAT_US_SSURGO_Soils.mdb";

                // Fixed project layout folders; the TxtInOut folder lies under the default
                // scenario.
                Module1.m_wsnGrid = Module1.m_wsnProject + @"\Watershed\Grid";
                Module1.m_wsnText = Module1.m_wsnProject + @"\Watershed\text";
                Module1.m_wsnTextInOut = Module1.m_wsnProject + @"\Scenarios\Default\TxtInOut";



                // Binary comparison of the field object with 1: a stored 1 sets bWritesEnabled and
                // any other value clears it, so the flag is refreshed every time Enabled is
                // queried.
                if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(pWsnRow.get_Value(pWsnRow.Fields.FindField("DoneModelSetup")), (object)1, false)))
                    Module1.bWritesEnabled = true;
                else
                    Module1.bWritesEnabled = false;

                // Only DoneSoilLand decides the result; both branches release the cursor with
                // ReleaseComObject first so its COM resources are freed at once rather than when
                // the garbage collector runs.
                if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(pWsnRow.get_Value(pWsnRow.Fields.FindField("DoneSoilLand")), (object)1, false)))
                {
                    Marshal.ReleaseComObject(pCursor);
                    pCursor = null;
                    pWsnRow = null;
                    pWsnTable = null;
                    pWSnWorkspace = null;
                    return true;
                }
                else
                {
                    Marshal.ReleaseComObject(pCursor);
                    pCursor = null;
                    pWsnRow = null;
                    pWsnTable = null;
                    pWSnWorkspace = null;
                    return false;
                }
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
                functionReturnValue = "Weather Stations";
                return functionReturnValue;
            }
        }

        public void OnClick()
        {
            try
            {
                ESRI.ArcGIS.ArcMapUI.IMxDocument pMxDoc;

                pMxDoc = (ESRI.ArcGIS.ArcMapUI.IMxDocument)Module1.m_pApp.Document;

                int I;
                // An empty map and a map lacking the layer produce the same message.
                if (pMxDoc.FocusMap.LayerCount == 0)
                {
                    Interaction.MsgBox("WATERSHED THEME NOT FOUND", MsgBoxStyle.OkOnly, "WeatherDataDefinition");
                    return;
                }

                bool bFound = false;
                for (I = 0; I <= pMxDoc.FocusMap.LayerCount - 1; I++)
                {
                    // Binary comparison, so the match is exact and case-sensitive (a layer called
                    // watershed is rejected); only top-level layers of the focus map are searched.
                    if (Operators.CompareString(pMxDoc.FocusMap.get_Layer(I).Name, "Watershed", false) == 0)
                    {
                        bFound = true;
                        break;
                    }
                }
                if (!bFound)
                {
                    Interaction.MsgBox("WATERSHED THEME NOT FOUND", MsgBoxStyle.OkOnly, "WeatherDataDefinition");
                    return;
                }

                ESRI.ArcGIS.Geometry.ISpatialReference strPrj;
                // A null spatial reference stops the command before the form is created.
                strPrj = mSwatUtil_InputFileGen.GiveSpatRef();
                if (strPrj == null)
                {
                    Interaction.MsgBox("The Projection of Watershed is not defined", MsgBoxStyle.Critical, "Exiting");
                    return;
                }


                // The form is held in Module1 and shown modally, so OnClick returns only after the
                // dialog closes.
                Module1.frmWeatherForm = new frmWeather();
                Module1.frmWeatherForm.ShowDialog();


            }
            catch (System.Exception exc)
            {

                // Any exception from the checks or from the dialog ends here with this fixed
                // message; the exception's details are not shown.
                Interaction.MsgBox("Error in ICommand_OnClick", MsgBoxStyle.Exclamation, null);

            }
        }


        public void OnCreate(object hook)
        {

            // Enabled reads m_pApp.Caption, so the hook must be stored here before Enabled is
            // evaluated.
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
