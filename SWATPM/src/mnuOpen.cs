/*
 * Defines a root-level ArcMap menu, captioned for opening a SWAT project, with two items: the
 * comMxdOpen command at position 0 and comProjectOpen at position 1. ArcMap reads ItemCount and
 * then calls GetItemInfo for positions 0 and 1, so the count and the switch cases must change
 * together. Both items have Group false, so no separator appears between them.
 */
using Microsoft.VisualBasic;
using Scripting;
using Microsoft.Win32;
using ESRI.ArcGIS.ADF;
using ESRI.ArcGIS.ADF.CATIDs;
using ESRI.ArcGIS.ADF.BaseClasses;
using ESRI.ArcGIS.ArcMapUI;
using ESRI.ArcGIS.CatalogUI;
using ESRI.ArcGIS.Catalog;
using System;
using System.Windows.Forms;
using ESRI.ArcGIS.Geometry;
using ESRI.ArcGIS.Carto;
using ESRI.ArcGIS.Editor;
using ESRI.ArcGIS.Display;
using ESRI.ArcGIS.Framework;
using ESRI.ArcGIS.SpatialAnalyst;
using ESRI.ArcGIS.Geodatabase;
using ESRI.ArcGIS.SystemUI;
using ESRI.ArcGIS.esriSystem;
using System.Runtime.InteropServices;
namespace SWAT_PM
{
	[ClassInterface(ClassInterfaceType.None), ProgId("SWAT_PM.mnuOpen"), Guid("A4559644-CFD9-47F3-9CF3-74B6944A9BBA"), ComClass("A4559644-CFD9-47F3-9CF3-74B6944A9BBA", "AF4B4598-788D-4029-9E6F-F45270F76B42", "7AA8F317-F2AC-43D6-8EE3-090E87F5B21E")]
	public class mnuOpen : IMenuDef, IRootLevelMenu
	{
		
		[ComRegisterFunction()]
		public static void Reg(string regKey)
		{
			MxCommandBars.Register(regKey);
		}
		[ComUnregisterFunction()]
		public static void Unreg(string regKey)
		{
			MxCommandBars.Unregister(regKey);
		}
		public mnuOpen()
		{
		}
		string IMenuDef.Caption
		{
			get
			{
				return get_Caption();
			}
		}
		public string get_Caption()
		{
			string result;
			result = "Open SWAT Project ...";
			return result;
		}
        void IMenuDef.GetItemInfo(int pos, ESRI.ArcGIS.SystemUI.IItemDef itemDef)
		{
			this.GetItemInfo(pos, itemDef);
		}
		public void GetItemInfo(int pos, ESRI.ArcGIS.SystemUI.IItemDef itemDef)
		{
			switch (pos)
			{
				
				case 0: 
					itemDef.ID = "SWAT_PM.comMxdOpen";
					itemDef.Group = false;
					break;
				case 1: 
					//MxC_ProjectBrowse
					itemDef.ID = "SWAT_PM.comProjectOpen";
					itemDef.Group = false;
					break;
			}
		}
		int IMenuDef.ItemCount
		{
			get
			{
                return get_ItemCount();
			}
		}
		/// <summary>
		/// Kept equal to the two cases in GetItemInfo; any other position would leave the item
		/// definition unset.
		/// </summary>
		public int get_ItemCount()
		{
			int result;
			result = 2;
			return result;
		}
		string IMenuDef.Name
		{
			get
			{
				return get_Name();
			}
		}
		public string get_Name()
		{
			string result;
			result = "OpenSWATProjectMnu";
			return result;
		}
	}
}
