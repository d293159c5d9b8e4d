/*
 * Builds the "Watershed Data" menu, which holds three command ProgIDs. The parent menu
 * mnuEditInputTables places it at position 6. Because it also implements IRootLevelMenu and
 * registers in MxCommandBars, ArcMap can list it as a menu on its own too.
 */
using System;
using Microsoft.VisualBasic;
using System.Runtime.InteropServices;

using ESRI.ArcGIS.ADF;
using ESRI.ArcGIS.ADF.CATIDs;

namespace SWAT_InputFileEdit {
    [Guid("923E2F5B-8A47-43E4-8D03-490A401B6C67")]
    [ProgId("SWAT_InputFileEdit.mnuEditWsData")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComClass("923E2F5B-8A47-43E4-8D03-490A401B6C67", "29962715-AC04-4FF8-A6F7-0A0EAD4AB5B5", "03DF72DD-D880-4EBD-A8B5-4A4D57D09700")]
    public class mnuEditWsData : ESRI.ArcGIS.SystemUI.IMenuDef, ESRI.ArcGIS.Framework.IRootLevelMenu {
        /// <summary>
        /// This COM registration hook uses the ProgID from the attribute above, which must match
        /// the string in the parent menu's GetItemInfo for the parent to find this submenu.
        /// </summary>
        [ComRegisterFunction()]
        public static void Reg(string regKey) { MxCommandBars.Register(regKey); }

        [ComUnregisterFunction()]
        public static void Unreg(string regKey) { MxCommandBars.Unregister(regKey); }

        #region IMenuDef Members
        public mnuEditWsData() {
        }

        public string Caption {
            get {
                return "Watershed Data";
            }
        }
        void ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo(int pos, ESRI.ArcGIS.SystemUI.IItemDef itemDef) {
            GetItemInfo(pos, itemDef);
        }
        /// <summary>
        /// Positions 0–2 each set Group to false, so no separators appear inside this submenu;
        /// other positions are ignored.
        /// </summary>
        public void GetItemInfo(int pos, ESRI.ArcGIS.SystemUI.IItemDef itemDef) {
            switch (pos) {
                case 0:
                    itemDef.ID = "SWAT_InputFileEdit.cmdBsnData";
                    itemDef.Group = false;
                    break;
                case 1:
                    itemDef.ID = "SWAT_InputFileEdit.cmdWwqData";
                    itemDef.Group = false;
                    break;
                case 2:
                    itemDef.ID = "SWAT_InputFileEdit.cmdLupData";
                    itemDef.Group = false;
                    break;
            }
        }

        /// <summary>
        /// Matches the three cases in GetItemInfo; ArcMap asks only for positions below this count.
        /// </summary>
        public int ItemCount {
            get {
                return 3;
            }
        }

        public string Name {
            get {
                return "Watershed Data";
            }
        }
        #endregion

    }

}
