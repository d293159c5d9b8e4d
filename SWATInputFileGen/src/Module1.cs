/*
 * Holds the add-in's shared state as public static fields: the ArcMap application reference,
 * workspace and geodatabase paths, OleDb connections, form instances, option flags and SQL where
 * fragments. Other modules read and write these fields directly instead of passing values around.
 * A value must therefore be assigned before code that depends on it runs; for example,
 * mDatabaseSetup opens m_wsnOutGDB and the table named by sFileName. Being static, the values last
 * for the life of the loaded add-in and are shared by every caller.
 */
using ESRI.ArcGIS.DataSourcesGDB;
using ESRI.ArcGIS.Geodatabase;
using ESRI.ArcGIS.Geometry;
using ESRI.ArcGIS.Framework;
using ESRI.ArcGIS.Catalog;
using ESRI.ArcGIS.Carto;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using System.Runtime.CompilerServices;
using ESRI.ArcGIS.Display;
using OleDb;
using Scripting;

//*************************************************************************
//This module contains procedures and functions for initiating and operating
//the SWAT - ArcView extension.
//*************************************************************************

namespace SWAT_InputFileGen
{
	/// <summary>
	/// StandardModule lets Visual Basic code use these members without the class name; C# callers
	/// still write Module1.member.
	/// </summary>
	[Microsoft.VisualBasic.CompilerServices.StandardModule]
	public sealed class Module1
	{

		/// <summary>
		/// As a const, this value is compiled into each referencing assembly, so those assemblies
		/// must be rebuilt when it changes.
		/// </summary>
		public const string strArcSWAT_V = "ArcSWAT 2012.10_8.26";

        //********** GIS App variables ********************
        public static IApplication m_pApp;


		//********** Database variables *****************************
		public static string strSWATAppPath;
        public static string m_wsnProject;
        /// <summary>
        /// CleanMPTable opens this path as an Access personal geodatabase and expects
        /// MonitoringPoint and Watershed feature classes in it.
        /// </summary>
        public static string m_wsnOutGDB;
        public static string m_wsnRasGDB;
        public static string m_wsnSwatGDB;
        public static string m_wsnSoilsGDB;
        public static string m_wsnSSURGOGDB;
        public static string m_wsnWeathDB;
		public static string m_wsnGrid;
        /// <summary>
        /// Only this field and m_wsnClipDemGrid start with a value; the other path strings are null
        /// until assigned.
        /// </summary>
        public static string m_wsnWshdGrid = "Watershed";
		public static string m_wsnText;
        public static string m_wsnClipDemGrid = "ClipDem";
		public static string m_wsnTextInOut;
		public static string TEMPPATHNAME;
		public static OleDbConnection cnSwatInput;
		public static OleDbConnection cnSwatParam;
		public static OleDbConnection cnSwatWeath;
        public static string sWshdShpName;
        public static string sWeaDatPath;
        public static int lNumberOfLUClasses;
        public static string sSoilOption;
        public static double dArea;
        public static bool bolIsArcSWAT = true;
		
		//Pesticide dictionary
		public static Dictionary dictPest;
		
		//******* Summary Bools ***********
		public static bool bPHU, bWeat;
		//******* Bmp Writes ******************
		public static bool bWritesEnabled;
		//**************************************
		public static string sWeag, sRaing, sWindg, sTempg, sRelHg, sSolRg;
		
		//weather global variables
		public static int WGTSType, WGTSType1;
		
        public static bool StopProcess;

		/// <summary>
		/// MakeTableFromDbf takes its table name from this field rather than from its parameter, so
		/// it must be set before that call.
		/// </summary>
		public static string sFileName;

		//******* Form Declarations **************************
		public static frmUpdateDatabase frmUpdateDatabaseForm;
		public static frmTSTypeData frmTSTypeDataForm;
		public static frmWeatherDataDefinition frmWeatherDataDefinitionForm;
		public static Form frmWriteTablesForm;
		
		//********** Misc Variables ***********************************
		public static frmManning frmManningForm;
		private static frmHelpMain helpwin;
		public static int valTimeStep;
		public static string StrOpt;
		public static bool blnSimulation, blnSimulationEnd, blnHrusEnd;
		
		//********** End Misc Variables ***********************************

		public static bool bDefaults;
		
		public static object strMetal1, strMetal2, strMetal3;
		
		//SWAT-DEG Variables
        public static IRow pRowRec;
        public static string sPSDcat;
        public static IGxObject pGxOb;
        public static string sPointType;
		
		
		public static bool bSubDayPrecip = false;
		public static bool bFig = false;
		public static bool bSol = false;
		public static bool bWgn = false;
		public static bool bSub = false;
		public static bool bHru = false;
		public static bool bRte = false;
		public static bool bGw = false;
		public static bool bWus = false;
		public static bool bMgt = false;
		public static bool bChm = false;
		public static bool bPnd = false;
		public static bool bSwq = false;
		public static bool bSep = false;
		public static bool bOps = false;
		public static bool bBsn = false;
		public static bool bWwq = false;
		public static bool bCio = false;

		//SWAT2012 Code Mod:
		public static string strSQLSubWhere;
		public static string strSQLLuWhere;
		public static string strSQLSoilWhere;
		public static string strSQLSlopeWhere;
		public static string strSQLPndIDWhere;
		
		
	}
}
