/*
 * An ArcMap root-level menu captioned Write Input Tables that gathers three SWAT commands. ArcMap
 * reads ItemCount and then calls GetItemInfo for each position, which maps that position to a
 * command ProgID such as SWAT_InputFileGen.cmdWeather. Reg and Unreg add the menu to, or remove it
 * from, ArcMap's command bar category during COM registration.
 */
using System;
using ESRI.ArcGIS.ADF.CATIDs;
using Microsoft.VisualBasic;
using ESRI.ArcGIS.Framework;
using ESRI.ArcGIS.ArcMapUI;
using ESRI.ArcGIS.DataSourcesGDB;
using ESRI.ArcGIS.esriSystem;
using ESRI.ArcGIS.Geodatabase;
using ESRI.ArcGIS.SystemUI;
using ESRI.ArcGIS.Geometry;
using ESRI.ArcGIS.Carto;
using ESRI.ArcGIS.Catalog;
using System.Windows.Forms;
using System.Data.OleDb;
using System.Runtime.InteropServices;

namespace SWAT_InputFileGen
{
    [Guid("3E7F55E9-904D-46E4-8F28-B62644722F2F")]
    [ClassInterface(ClassInterfaceType.None)]
    [ProgId("SWAT_InputFileGen.mnuWriteInputTables")]
    [Microsoft.VisualBasic.ComClass("3E7F55E9-904D-46E4-8F28-B62644722F2F", "F9DC55A0-6557-4CE9-9BFB-0BB04154F621", "033D1A21-DFC8-4EAD-A9C0-3DFC372E42A7")]
    public class mnuWriteInputTables : IMenuDef, IRootLevelMenu
    {


        #region COM Registration Function(s)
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
        #endregion




        public mnuWriteInputTables()
        {

        }

        public string Caption
        {
            get
            {
                string functionReturnValue = null;
                functionReturnValue = "Write Input Tables";
                return functionReturnValue;
            }
        }

        public void GetItemInfo(int pos, IItemDef itemDef)
        {
            // Positions 0 to 2 match ItemCount; any other position leaves itemDef untouched. Each
            // item sets Group, so each begins its own group on the menu.
            switch (pos)
            {
                case 0:
                    itemDef.ID = "SWAT_InputFileGen.cmdWeather";
                    itemDef.Group = true;
                    break;
                case 1:
                    itemDef.ID = "SWAT_InputFileGen.cmdWriteAll";
                    itemDef.Group = true;
                    break;
                case 2:
                    itemDef.ID = "SWAT_InputFileGen.cmdDatabaseUpdate";
                    itemDef.Group = true;
                    break;

            }

        }

        public int ItemCount
        {
            get
            {
                int functionReturnValue = default;
                // Must stay equal to the number of positions GetItemInfo handles.
                functionReturnValue = 3; 
                return functionReturnValue;
            }
        }

        public string Name
        {
            get
            {
                string functionReturnValue = null;
                functionReturnValue = "Input";
                return functionReturnValue;
            }
        }
    }

}
