/*
 * Defines two ArcMap command bars for COM registration: a root-level menu of seven project
 * commands and a toolbar of six entries. ArcMap asks each definition for its ItemCount and then
 * calls GetItemInfo once for each position from zero to one less than that count. Each count must
 * therefore equal the number of switch cases, and a position with no case leaves the item
 * definition untouched. The toolbar's first entry is this file's Menu, named by its ProgID; the
 * other five entries name menus under other ProgID prefixes. Registering the toolbar also writes
 * its class key name under ArcCatalog's premier toolbar settings, and unregistering deletes it
 * again.
 */
using System;
using Microsoft.VisualBasic;
using Scripting;
using Microsoft.Win32;
using ESRI.ArcGIS.ADF;
using ESRI.ArcGIS.ADF.CATIDs;
using ESRI.ArcGIS.ADF.BaseClasses;
using ESRI.ArcGIS.ArcMapUI;
using ESRI.ArcGIS.CatalogUI;
using ESRI.ArcGIS.Catalog;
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
using SWAT_PM;
namespace SWAT_PM
{
    #region Menu

    /// <summary>
    /// IRootLevelMenu marks this menu as usable at the top level of a command bar, not only nested
    /// inside another menu.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), ProgId("SWAT_PM.Menu"), Guid("35970C19-AE66-4A5B-8972-A20885CE0FF0"), ComClass("35970C19-AE66-4A5B-8972-A20885CE0FF0", "A068D628-4E58-46B7-BBC7-B8BD86750583", "FD3A00C8-7FA6-4F86-ACF8-29439609DA41")]
    public class Menu : IMenuDef, IRootLevelMenu
    {
        public Menu()
        {
        }

        /// <summary>
        /// MxCommandBars.Register files the class under the ArcMap command bars component category
        /// so that ArcMap lists it; Unreg removes that entry.
        /// </summary>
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
        string IMenuDef.Caption
        {
            get
            {
                return get_IMenuDef_Caption();
            }
        }
        /// <summary>
        /// Caption is the text users see on the menu, while get_IMenuDef_Name returns the internal
        /// identifier.
        /// </summary>
        public string get_IMenuDef_Caption()
        {
            string result;
            result = "SWAT Project Setup";
            return result;
        }
        void IMenuDef.GetItemInfo(int pos, ESRI.ArcGIS.SystemUI.IItemDef itemDef)
        {
            this.IMenuDef_GetItemInfo(pos, itemDef);
        }
        int IMenuDef.ItemCount
        {
            get
            {
                return get_IMenuDef_ItemCount();
            }
        }
        /// <summary>
        /// Must stay equal to the seven cases in IMenuDef_GetItemInfo, positions 0 to 6. A larger
        /// count would request positions that have no case, and a smaller one would hide the last
        /// items.
        /// </summary>
        public int get_IMenuDef_ItemCount()
        {
            int result;
            result = 7;
            return result;
        }
        string IMenuDef.Name
        {
            get
            {
                return get_IMenuDef_Name();
            }
        }
        public string get_IMenuDef_Name()
        {
            string result;
            result = "SWATProjectSetup";
            return result;
        }
        /// <summary>
        /// Each position maps to a command ProgID that ArcMap resolves to a command object, and the
        /// order of the cases is the order of the items on the menu.
        /// </summary>
        public void IMenuDef_GetItemInfo(int pos, ESRI.ArcGIS.SystemUI.IItemDef itemDef)
        {
            switch (pos)
            {

                case 0:
                    //MxC_NewProject
                    itemDef.ID = "SWAT_PM.comProjectNew";
                    itemDef.Group = false;
                    break;
                case 1:
                    //MxC_ProjectBrowse
                    itemDef.ID = "SWAT_PM.comMxdOpen";
                    itemDef.Group = false;
                    break;
                case 2:
                    //MxC_SaveProject
                    itemDef.ID = "SWAT_PM.comSaveProj";
                    itemDef.Group = false;
                    break;
                case 3:
                    // The copy and delete commands at positions 3 and 4 stay in the same group as
                    // the new, open and save commands, with no separator between them.
                    itemDef.ID = "SWAT_PM.comProjectCopy";
                    itemDef.Group = false;
                    break;
                case 4:
                    itemDef.ID = "SWAT_PM.comProjectDelete";
                    itemDef.Group = false;
                    break;

                case 5:
                    //MxC_SetupHelp
                    itemDef.ID = "SWAT_PM.cmdHelp";
                    // Group true starts a new group, so a separator appears above the help entry
                    // and divides the project commands from the help and about entries.
                    itemDef.Group = true;
                    break;
                case 6:
                    //MxC_Abouthelp
                    itemDef.ID = "SWAT_PM.comAbout";
                    itemDef.Group = false;
                    break;
            }
        }
    }
    #endregion

    #region ToolBar

    [ClassInterface(ClassInterfaceType.None), ProgId("SWAT_PM.Toolbar"), Guid("A57FCDE1-4AC9-4F00-951A-0D865AF1A82D"), ComClass("A57FCDE1-4AC9-4F00-951A-0D865AF1A82D", "CF59BC51-A7E4-4FD8-AF0C-E1D432CB166A", "397B7507-9F2F-429A-B2CE-89F131B15E72")]
    public partial class ToolBar : IToolBarDef
    {
        public ToolBar()
        {
        }

        /// <summary>
        /// Besides adding the toolbar to the command bar category, Reg marks the toolbar as premier
        /// in ArcCatalog's per-user settings by creating a subkey named after the class key.
        /// </summary>
        [ComRegisterFunction()]
        public static void Reg(string regKey)
        {
            MxCommandBars.Register(regKey);
            //* Set Premier toolbar
            string strOpenResult;
            RegistryKey regPremier;
            // regKey ends with the class key name, so the text after the last backslash turns
            // HKEY_CLASSES_ROOT\CLSID\{A57FCDE1-...} into {A57FCDE1-...}. With no backslash,
            // LastIndexOf returns -1 and the whole string is kept.
            int iStrPosN = regKey.LastIndexOf("\\");

            string strGuidtoToolbar = regKey.Substring(iStrPosN + 1); ;
            strOpenResult = "Software\\ESRI\\ArcCatalog\\Settings\\PremierToolbars\\";
            // Opens the settings key for writing and creates it if it does not exist yet; the null
            // check covers the case where neither call returns a key.
            regPremier = Registry.CurrentUser.OpenSubKey(strOpenResult, true);
            if (regPremier == null)
            {
                regPremier = Registry.CurrentUser.CreateSubKey(strOpenResult);
            }
            if (regPremier != null)
            {
                // CreateSubKey opens an existing subkey instead of failing, so registering twice
                // still leaves a single entry.
                regPremier.CreateSubKey(strGuidtoToolbar);
                regPremier.Close();
            }
        }
        [ComUnregisterFunction()]
        public static void Unreg(string regKey)
        {
            // Derives the subkey name the same way Reg does, so the entry removed is the one Reg
            // created.
            MxCommandBars.Unregister(regKey);
            //* Remove Premier toolbar
            string strOpenResult;
            RegistryKey regPremier;
            int iStrPosN = regKey.LastIndexOf("\\");
            string strGuidtoToolbar = regKey.Substring(iStrPosN + 1); ;
            strOpenResult = "Software\\ESRI\\ArcCatalog\\Settings\\PremierToolbars\\";
            regPremier = Registry.CurrentUser.OpenSubKey(strOpenResult, true);
            if ((regPremier != null))
            {
                // Passing false makes DeleteSubKey ignore a missing subkey, so unregistering a
                // toolbar that was never marked premier does not throw; the null check above skips
                // a missing parent key.
                regPremier.DeleteSubKey(strGuidtoToolbar, false);
                regPremier.Close();
            }
        }
        string IToolBarDef.Caption
        {
            get
            {
                return get_IToolBarDef_Caption();
            }
        }
        /// <summary>
        /// Returns the toolbar title. After an exception, the catch reports it and execution falls
        /// through to the return null after the try.
        /// </summary>
        public string get_IToolBarDef_Caption()
        {
            string result;
            Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();

            try
            {
                result = "ArcSWAT";
                return result;

            }
            catch (Exception ex)
            {
                Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
                ErrorHandling.HandleError(true, "IToolBarDef_Caption C:\\watershed\\SWATToolBar.cls " + ErrorHandling.GetErrorLineNumberString(Information.Erl()), Information.Err().Number, Information.Err().Source, Information.Err().Description, (short)4, m_ParentHWND, (object)0, (object)0, (object)0);
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
            }
            return null;
        }
        int IToolBarDef.ItemCount
        {
            get
            {
                return get_IToolBarDef_ItemCount();
            }
        }
        /// <summary>
        /// Must equal the six cases in IToolBarDef_GetItemInfo. If the body failed, execution would
        /// fall through to return zero and the toolbar would show no items.
        /// </summary>
        public int get_IToolBarDef_ItemCount()
        {
            int result;
            Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();

            try
            {
                result = 6;
                return result;

            }
            catch (Exception ex)
            {
                Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
                ErrorHandling.HandleError(true, "IToolBarDef_ItemCount C:\\watershed\\SWATToolBar.cls " + ErrorHandling.GetErrorLineNumberString(Information.Erl()), Information.Err().Number, Information.Err().Source, Information.Err().Description, (short)4, m_ParentHWND, (object)0, (object)0, (object)0);
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
            }
            return 0;
        }
        string IToolBarDef.Name
        {
            get
            {
                return get_IToolBarDef_Name();
            }
        }
        /// <summary>
        /// Internal toolbar name, kept separate from the caption that users see.
        /// </summary>
        public string get_IToolBarDef_Name()
        {
            string result;
            Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();

            try
            {
                result = "ToolBar";
                return result;

            }
            catch (Exception ex)
            {
                Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
                ErrorHandling.HandleError(true, "IToolBarDef_Name C:\\watershed\\SWATToolBar.cls " + ErrorHandling.GetErrorLineNumberString(Information.Erl()), Information.Err().Number, Information.Err().Source, Information.Err().Description, (short)4, m_ParentHWND, (object)0, (object)0, (object)0);
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
            }
            return null;
        }
        void IToolBarDef.GetItemInfo(int pos, ESRI.ArcGIS.SystemUI.IItemDef itemDef)
        {
            this.IToolBarDef_GetItemInfo(pos, itemDef);
        }
        /// <summary>
        /// Positions 0 to 5 list menus by ProgID. Entry 0 matches this file's Menu class, and
        /// ArcMap resolves the rest from the classes registered under those ProgIDs. Every entry
        /// has Group false, so no separators appear between them.
        /// </summary>
        public void IToolBarDef_GetItemInfo(int pos, ESRI.ArcGIS.SystemUI.IItemDef itemDef)
        {
            Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();

            try
            {
                switch (pos)
                {

                    case 0:
                        itemDef.ID = "SWAT_PM.Menu";
                        itemDef.Group = false;
                        break;
                    case 1:
                        itemDef.ID = "SWAT_WD.Menu";
                        itemDef.Group = false;
                        break;
                    case 2:
                        //'MxC_processLUSoilMnu
                        itemDef.ID = "SWAT_HRUs.LuLcMenu";
                        itemDef.Group = false;
                        break;
                    case 3:
                        //'MxC_WriteInputFileMnu
                        itemDef.ID = "SWAT_InputFileGen.mnuWriteInputTables";
                        itemDef.Group = false;
                        break;
                    case 4:
                        //'Load and edit input Tables
                        itemDef.ID = "SWAT_InputFileEdit.mnuEditInputTables";
                        itemDef.Group = false;
                        break;
                    case 5:
                        //MxC_SWATMnu
                        itemDef.ID = "SWAT_RunSWAT.mnuSimulation";
                        itemDef.Group = false;
                        break;
                }
            }
            catch (Exception ex)
            {
                // A failure while setting ID or Group on the item definition ArcMap supplied is
                // reported here and not passed back to ArcMap.
                Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
                ErrorHandling.HandleError(true, "IToolBarDef_GetItemInfo C:\\watershed\\SWATToolBar.cls " + ErrorHandling.GetErrorLineNumberString(Information.Erl()), Information.Err().Number, Information.Err().Source, Information.Err().Description, (short)4, m_ParentHWND, (object)0, (object)0, (object)0);
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
            }
        }
    }

    #endregion
}
