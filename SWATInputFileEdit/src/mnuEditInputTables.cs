/*
 * Builds the "Edit SWAT Input" top-level ArcMap menu as a COM-visible menu definition. Reg adds
 * the class to the MxCommandBars category so ArcMap can find it. At runtime ArcMap reads
 * ItemCount, then calls GetItemInfo once per position to learn which command or submenu ProgID
 * fills each slot. Slot 6 names mnuEditWsData, so the watershed-data submenu is nested inside this
 * menu.
 */
using System;
using Microsoft.VisualBasic;
using System.Runtime.InteropServices;
using ESRI.ArcGIS.ADF;
using ESRI.ArcGIS.ADF.CATIDs;

namespace SWAT_InputFileEdit {
    [Guid("7093185D-53F8-4C4A-9351-E27015D0FEF7")]
    [ProgId("SWAT_InputFileEdit.mnuEditInputTables")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComClass("7093185D-53F8-4C4A-9351-E27015D0FEF7", "7BF82207-93BA-433C-81D4-EAB8D35E28EE", "D51427C4-F410-4B5A-8240-567392F2AC82")]
    public class mnuEditInputTables : ESRI.ArcGIS.SystemUI.IMenuDef, ESRI.ArcGIS.Framework.IRootLevelMenu {
        /// <summary>
        /// Runs when the assembly is registered for COM; without it ArcMap's command bar categories
        /// do not list this menu.
        /// </summary>
        [ComRegisterFunction()]
        public static void Reg(string regKey) { MxCommandBars.Register(regKey); }

        [ComUnregisterFunction()]
        public static void Unreg(string regKey) { MxCommandBars.Unregister(regKey); }

        #region IMenuDef Members
        public mnuEditInputTables() {
        }

        public string Caption {
            get {
                return "Edit SWAT Input";
            }
        }
        /// <summary>
        /// The explicit interface member sends calls made through IMenuDef to the public method
        /// below.
        /// </summary>
        void ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo(int pos, ESRI.ArcGIS.SystemUI.IItemDef itemDef) {
            GetItemInfo(pos, itemDef);
        }

        /// <summary>
        /// Maps each zero-based position to the ProgID of the item shown there; a pos outside 0–8
        /// leaves itemDef unchanged.
        /// </summary>
        public void GetItemInfo(int pos, ESRI.ArcGIS.SystemUI.IItemDef itemDef) {
            switch (pos) {
                case 0:
                    itemDef.ID = "SWAT_InputFileEdit.cmdDatabases";
                    itemDef.Group = false;
                    break;
                case 1:
                    itemDef.ID = "SWAT_InputFileEdit.cmdEditStatsgo";
                    itemDef.Group = false;
                    break;
                case 2:
                    itemDef.ID = "SWAT_InputFileEdit.cmdPointSource";
                    // Setting Group to true starts a new group at the point-source item, so a
                    // separator appears above it.
                    itemDef.Group = true;
                    break;
                case 3:
                    itemDef.ID = "SWAT_InputFileEdit.cmdInlet";
                    itemDef.Group = false;
                    break;
                case 4:
                    itemDef.ID = "SWAT_InputFileEdit.cmdReservoirs";
                    itemDef.Group = false;
                    break;
                case 5:
                    itemDef.ID = "SWAT_InputFileEdit.cmdSubbasinsData";
                    itemDef.Group = false;
                    break;
                case 6:
                    itemDef.ID = "SWAT_InputFileEdit.mnuEditWsData";
                    itemDef.Group = false;
                    break;
                case 7:
                    itemDef.ID = "SWAT_InputFileEdit.cmdWriteInputFiles";
                    itemDef.Group = false;
                    break;
                case 8:
                    itemDef.ID = "SWAT_InputFileEdit.cmdIntegrateApex";
                    itemDef.Group = false;
                    break;
            }
        }

        /// <summary>
        /// Must equal the number of cases in GetItemInfo; adding a case 9 without raising this to
        /// 10 would leave the new item unseen.
        /// </summary>
        public int ItemCount {
            get {
                return 9;
            }
        }

        public string Name {
            get {
                return "Edit SWAT Input";
            }
        }
        #endregion
    }
}
