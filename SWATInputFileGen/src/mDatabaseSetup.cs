/*
 * Helpers for the database setup stage. They delete weather-station monitoring points from the
 * output geodatabase, search a folder tree recursively for a file, expose the kernel32 Sleep call,
 * and open a dBASE table from a folder. Inputs such as the geodatabase path and table name come
 * from Module1 globals. Each routine clears the Visual Basic Err state at entry and reports
 * exceptions in an Err-based message box instead of throwing. On failure callers therefore get an
 * empty string or null rather than an exception.
 */
using ESRI.ArcGIS.ArcMapUI;
using ESRI.ArcGIS.Carto;
using ESRI.ArcGIS.Catalog;
using ESRI.ArcGIS.Framework;
using ESRI.ArcGIS.DataSourcesGDB;
using ESRI.ArcGIS.DataSourcesFile;
using ESRI.ArcGIS.Geodatabase;
using ESRI.ArcGIS.Display;
using ESRI.ArcGIS.Geometry;
using ESRI.ArcGIS.esriSystem;
using ESRI.ArcGIS.SystemUI;
using ESRI.ArcGIS.GeoDatabaseUI;
using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Security.Permissions;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic;
using System.Runtime.CompilerServices;
using System.Collections.Generic;
using Scripting;

//************************************************************
//This module contains subroutines and functions for the
//Database SetUp portion of SWAT.
//************************************************************
namespace SWAT_InputFileGen
{
	[Microsoft.VisualBasic.CompilerServices.StandardModule]internal sealed class mDatabaseSetup
	{
		
		private const int intDailyArraySize = 109800; //366days x 300 yrs
		private const int intHourlyArraySize = 878400; //24hours x 366days x 100 years - arbitrary
		
		public static void CleanMPTable()
		{
			// Resets the Err object so that the catch block reports only an error raised in this
			// call.
			Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
			
			try
			{
				int intHydroIDIndex;
				int intSubbasinIndex;
				ICursor pwscursor;
				IFeatureClass MPFeatClass = null;
				IFeatureClass WSFeatClass;
				IWorkspaceFactory pWorkspaceFactory;
				IFeatureWorkspace pFeatureWorkspace;
				
				pWorkspaceFactory = new AccessWorkspaceFactoryClass();
				// The output geodatabase is opened as a personal (Access) geodatabase, so
				// m_wsnOutGDB must point to an .mdb file.
				pFeatureWorkspace = (IFeatureWorkspace) pWorkspaceFactory.OpenFromFile(Module1.m_wsnOutGDB, 0);
				MPFeatClass = pFeatureWorkspace.OpenFeatureClass("MonitoringPoint");
				intHydroIDIndex = MPFeatClass.FindField("HYDROID");
				
				ITable pTable = MPFeatClass as ITable;
				IWorkspaceEdit pEdit = pFeatureWorkspace as IWorkspaceEdit;
				IQueryFilter pQueryFilter;
				
				WSFeatClass = pFeatureWorkspace.OpenFeatureClass("Watershed");
				// A null filter returns every Watershed feature; false requests a non-recycling
				// cursor.
				pwscursor = (ICursor) WSFeatClass.Search(null, false);
				IRow pWSFeature = pwscursor.NextRow();
				intSubbasinIndex = WSFeatClass.FindField("Subbasin");
				
				// The filter selects MonitoringPoint rows whose Type is one of these five codes;
				// rows with any other Type are kept.
				string strWhere = "Type = 'RNG' OR Type = 'TMPG' OR Type = 'RLHG' OR Type = 'WNDG' OR Type = 'SLRG'";
				
				// Editing starts without undo/redo, and all deletes are grouped into one edit
				// operation that StopEditing(true) saves.
				pEdit.StartEditing(false);
				pEdit.StartEditOperation();
				while (pWSFeature != null)
				{
					pQueryFilter = new QueryFilterClass();
					
					pQueryFilter.WhereClause = strWhere;
					
					// DeleteSearchedRows removes every MonitoringPoint row matching the filter in
					// a single call.
					pTable.DeleteSearchedRows(pQueryFilter);
					
					pWSFeature = pwscursor.NextRow();
				}
				
				pEdit.StopEditOperation();
				
				pEdit.StopEditing(true);
			}
			catch (Exception ex)
			{
				Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
				// The message shows the Err number, description and source, and the method then
				// returns normally.
				Interaction.MsgBox("Error:" + Microsoft.VisualBasic.CompilerServices.Conversions.ToString(Information.Err().Number) + "-" + Information.Err().Description + "\r\n" + Information.Err().Source, MsgBoxStyle.OkOnly, null);
				Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
			}
		}
		
		[MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
		public static string FindFile(string sFol, string sFile)
		{
			string functionReturnValue = default(string);
			Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
			
			try
			{
				functionReturnValue = "";
				Folder oFD;
				FileSystemObject oFSO = new FileSystemObjectClass();
				oFD = oFSO.GetFolder(sFol);
				
				System.String sTmp;
				System.Collections.IEnumerator tmpEnumerator;
				tmpEnumerator = oFD.SubFolders.GetEnumerator();
				Folder oSubFD = default(Folder);
				string sFileFound;
				
				// Dir returns "" when nothing matches; the attribute flags let read-only, hidden
				// and system files match as well as normal ones.
				sTmp = FileSystem.Dir(oFSO.BuildPath(oFD.Path, sFile), FileAttribute.ReadOnly | FileAttribute.Hidden | FileAttribute.System);
				if (Strings.Len(sTmp) != 0)
				{
					functionReturnValue = oFSO.BuildPath(oFD.Path, sFile);
					return functionReturnValue;
				}
				
				//If nothing has been found then search all the sub-folders
				//sometimes TauDEM is within other folders
				//last chance clause
				
				if ((string.Compare(functionReturnValue, "", false) == 0) && (oFD.SubFolders.Count > 0))
				{
					// Subfolders are visited in enumeration order, and the first non-empty
					// recursive result ends the loop.
					while (tmpEnumerator.MoveNext())
					{
						oSubFD = (Folder) tmpEnumerator.Current;
						// An error inside a recursive call is caught at that level and returns "",
						// so the search continues with the next subfolder.
						sFileFound = FindFile(oSubFD.Path, sFile);
						if (Strings.Len(sFileFound) != 0)
						{
							functionReturnValue = sFileFound;
							break;
						}
					}
					if (tmpEnumerator is System.IDisposable)
					{
						(tmpEnumerator as System.IDisposable).Dispose();
					}
				}
			}
			catch (Exception ex)
			{
				Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
				Interaction.MsgBox("Error:" + Microsoft.VisualBasic.CompilerServices.Conversions.ToString(Information.Err().Number) + "-" + Information.Err().Description + "\r\n" + Information.Err().Source, MsgBoxStyle.OkOnly, null);
				Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
			}
			
			return functionReturnValue;
		}
		
		/// <summary>
		/// Blocks the calling thread for dwMilliseconds.
		/// </summary>
		[System.Runtime.InteropServices.DllImport("kernel32", EntryPoint = "Sleep", ExactSpelling = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, SetLastError = true)]
		public static extern void Sleep(int dwMilliseconds);
		
		/// <summary>
		/// The parameter gives only the folder; the table name comes from Module1.sFileName.
		/// Returns null if anything fails.
		/// </summary>
		private static ITable MakeTableFromDbf(string sPath_Renamed)
		{
			Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
			ITable functionReturnValue = default(ITable);
			//Opens a table of the Swat database input file system from its shapefile folder.
			try
			{
				//Read the entire path name -
				//if necessary it is split (Join is used to unsplit it)
				string sPth = mSwatFunctions.SplitandJoin(sPath_Renamed);
				// Drops the last character of the trimmed path, e.g. "C:\Data\Tables\" becomes
				// "C:\Data\Tables"; an empty path makes the length -1, so Left throws and the
				// catch handles it.
				sPth = Strings.Left(Strings.Trim(sPth), Strings.Len(Strings.Trim(sPth)) - 1);
				// The shapefile factory opens a plain folder as a workspace, in which .dbf files
				// can be opened as tables.
				IWorkspaceFactory pWorkspaceFactory = new ShapefileWorkspaceFactoryClass();
				IWorkspace pWorkspace = pWorkspaceFactory.OpenFromFile(sPth, 0);
				IFeatureWorkspace pFeatureWorkspace = (IFeatureWorkspace) pWorkspace;
				functionReturnValue = pFeatureWorkspace.OpenTable(Module1.sFileName);
			}
			catch (Exception ex)
			{
				Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
				Interaction.MsgBox("Error:" + Microsoft.VisualBasic.CompilerServices.Conversions.ToString(Information.Err().Number) + "-" + Information.Err().Description + "\r\n" + Information.Err().Source, MsgBoxStyle.OkOnly, null);
				Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
			}
			return functionReturnValue;
		}
	}
}
