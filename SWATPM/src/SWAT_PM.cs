using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using ESRI.ArcGIS.ADF.CATIDs;
using ESRI.ArcGIS.Framework;
using ESRI.ArcGIS.ArcMapUI;


namespace SWAT_PM
{
	namespace My
	{
		
		[System.CodeDom.Compiler.GeneratedCodeAttribute("MyTemplate", "8.0.0.0"), EditorBrowsableAttribute(EditorBrowsableState.Never)]
		internal class MyApplication : Microsoft.VisualBasic.ApplicationServices.ApplicationBase
		{
			public MyApplication()
			{
			}
		}
		
		[System.CodeDom.Compiler.GeneratedCodeAttribute("MyTemplate", "8.0.0.0"), EditorBrowsableAttribute(EditorBrowsableState.Never)]
		internal class MyComputer : Microsoft.VisualBasic.Devices.Computer
		{
			[System.Diagnostics.DebuggerHidden(), EditorBrowsableAttribute(EditorBrowsableState.Never)]
			public MyComputer()
			{
			}
		}
	}
}

namespace SWAT_PM
{
	[Guid("D17A360A-DB07-4D3B-B5DC-46DAD75B4659"), ProgId("SWAT_PM.cmdHelp"), ClassInterface(ClassInterfaceType.None), Microsoft.VisualBasic.ComClass("D17A360A-DB07-4D3B-B5DC-46DAD75B4659", "AAD52F27-03F5-41F2-AC81-7F2AC5195FB5", "353C89D2-D7F1-42DF-B63D-22F711DAC76C")]
	public partial class cmdHelp : ESRI.ArcGIS.SystemUI.ICommand
	{
		public cmdHelp ()
		{
		}
		public int Bitmap
		{
			get
			{
				int b = default;
				return b;
			}
		}
		public string Caption
		{
			get
			{
				string b = "ArcSWAT Help ...";
				return b;
			}
		}
		public string Category
		{
			get
			{
				string b = "SWAT Project Manager";
				return b;
			}
		}
		public bool Checked
		{
			get
			{
				bool b = default;
				return b;
			}
		}
		public bool Enabled
		{
			get
			{
				bool b = true;
				return b;
			}
		}
		public int HelpContextID
		{
			get
			{
				int b = default;
				return b;
			}
		}
		public string HelpFile
		{
			get
			{
				string b = default;
				return b;
			}
		}
		public string Message
		{
			get
			{
				string b = default;
				return b;
			}
		}
		public string Name
		{
			get
			{
				string b = "ArcSWAT Help";
				return b;
			}
		}
		public void OnClick ()
		{
			if (mCommon.frmHelpFormCmd == null)
			{
				mCommon.frmHelpFormCmd = new frmHelpMain();
			}
			else
			{
				if (!mCommon.frmHelpFormCmd.noclose)
				{
					mCommon.frmHelpFormCmd = new frmHelpMain();
				}
			}
			mCommon.frmHelpFormCmd.BringToFront();
			mCommon.frmHelpFormCmd.Show();
			mCommon.frmHelpFormCmd.ASPDF_WD.setNamedDest("");
		}

		void _cmdHelp.OnClick ()
		{
			this.OnClick();
		}
		void ESRI.ArcGIS.SystemUI.ICommand.OnClick ()
		{
			this.OnClick();
		}
		
		public void OnCreate (object hook)
		{
			m_pApp = (ESRI.ArcGIS.Framework.IApplication) hook;
		}
		
		void _cmdHelp.OnCreate (object hook)
		{
			this.OnCreate(hook);
		}
		void ESRI.ArcGIS.SystemUI.ICommand.OnCreate (object hook)
		{
			this.OnCreate(hook);
		}
		public string Tooltip
		{
			get
			{
				string b = default;
				return b;
			}
		}
	}
}

namespace SWAT_PM
{
	[Guid("9F1968B9-8CEA-43D6-9ABF-8C836F465901"), ProgId("SWAT_PM.comMxdOpen"), ClassInterface(ClassInterfaceType.None), Microsoft.VisualBasic.ComClass("9F1968B9-8CEA-43D6-9ABF-8C836F465901", "4EFFB6FF-F561-431C-AD76-3888024D8775", "F5B3B090-71E4-4CBD-BB64-397F52A33729")]
	public partial class cmdMxdOpen : ESRI.ArcGIS.SystemUI.ICommand
	{

		[ComRegisterFunction()]
		public static void Reg (string regKey)
		{
			MxCommands.Register(regKey);
		}
		[ComUnregisterFunction()]
		public static void Unreg (string regKey)
		{
			MxCommands.Unregister(regKey);
		}

		public cmdMxdOpen ()
		{
		}
		public int Bitmap
		{
			get
			{
				int b = default;
				return b;
			}
		}
		public string Caption
		{
			get
			{
				string b = "Open SWAT Map Document ...";
				return b;
			}
		}
		public string Category
		{
			get
			{
				string b = "SWAT Project Manager";
				return b;
			}
		}
		public bool Checked
		{
			get
			{
				bool b = default;
				return b;
			}
		}
		public bool Enabled
		{
			get
			{
				bool b = true;
				return b;
			}
		}
		public int HelpContextID
		{
			get
			{
				int b = default;
				return b;
			}
		}
		public string HelpFile
		{
			get
			{
				string b = default;
				return b;
			}
		}
		public string Message
		{
			get
			{
				string b = "Open an existing ArcSWAT Map Doc";
				return b;
			}
		}
		public string Name
		{
			get
			{
				string b = "MapDocument_Open";
				return b;
			}
		}
		public void OnCreate (object hook)
		{
			m_pApp = (ESRI.ArcGIS.Framework.IApplication) hook;
		}
		
		void _cmdMxdOpen.OnCreate (object hook)
		{
			this.OnCreate(hook);
		}
		void ESRI.ArcGIS.SystemUI.ICommand.OnCreate (object hook)
		{
			this.OnCreate(hook);
		}
		public string Tooltip
		{
			get
			{
				string b = default;
				return b;
			}
		}
	}
}

namespace SWAT_PM
{
	[Guid("16E8F878-FAF5-4E4C-9744-2A31352E52BD"), ProgId("SWAT_PM.comAbout"), ClassInterface(ClassInterfaceType.None), Microsoft.VisualBasic.ComClass("16E8F878-FAF5-4E4C-9744-2A31352E52BD", "0F4A7248-E572-47AE-8317-157B9E76968E", "403285CF-68E7-4237-919E-4E42A4A2B21F")]
	public partial class comAbout : ESRI.ArcGIS.SystemUI.ICommand
	{
		public comAbout ()
		{
		}
		public int Bitmap
		{
			get
			{
				int b = default;
				return b;
			}
		}
		public string Caption
		{
			get
			{
				string b = "About ArcGIS ArcSWAT ...";
				return b;
			}
		}
		public string Category
		{
			get
			{
				string b = "SWAT Project Manager";
				return b;
			}
		}
		public bool Checked
		{
			get
			{
				bool b = default;
				return b;
			}
		}
		public bool Enabled
		{
			get
			{
				bool b = true;
				return b;
			}
		}
		public int HelpContextID
		{
			get
			{
				int b = default;
				return b;
			}
		}
		public string HelpFile
		{
			get
			{
				string b = default;
				return b;
			}
		}
		public string Message
		{
			get
			{
				string b = default;
				return b;
			}
		}
		public string Name
		{
			get
			{
				string b = "About ArcGIS ArcSWAT";
				return b;
			}
		}
		public void OnClick ()
		{
			mCommon.frmAboutForm = new frmAbout();
			mCommon.frmAboutForm.init(ref m_pApp);
			mCommon.frmAboutForm.ShowDialog();
		}

		void comAbout._comAbout.OnClick ()
		{
			this.OnClick();
		}
		void ESRI.ArcGIS.SystemUI.ICommand.OnClick ()
		{
			this.OnClick();
		}
		
		public void OnCreate (object hook)
		{
			m_pApp = (ESRI.ArcGIS.Framework.IApplication) hook;
		}
		
		void comAbout._comAbout.OnCreate (object hook)
		{
			this.OnCreate(hook);
		}
		void ESRI.ArcGIS.SystemUI.ICommand.OnCreate (object hook)
		{
			this.OnCreate(hook);
		}
		public string Tooltip
		{
			get
			{
				string b = default;
				return b;
			}
		}
	}
}

namespace SWAT_PM
{
	[Guid("F6CE3E32-718D-4AAF-8299-AC61E66BCD7A"), ProgId("SWAT_PM.comProjectCopy"), ClassInterface(ClassInterfaceType.None), Microsoft.VisualBasic.ComClass("F6CE3E32-718D-4AAF-8299-AC61E66BCD7A", "A277D533-0257-4B4E-A599-2A93B0933634", "65CB8E84-51AE-4EF6-A298-9EA5E9522805")]
	public partial class comProjectCopy : ESRI.ArcGIS.SystemUI.ICommand
	{
		public comProjectCopy()
		{
		}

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

		public int ICommand_Bitmap
		{
			get
			{
				int b = default;
				return b;
			}
		}
		public string ICommand_Caption
		{
			get
			{
				string b = "Copy SWAT Project ...";
				return b;
			}
		}
		public string ICommand_Category
		{
			get
			{
				string b = "SWAT Project Manager";
				return b;
			}
		}
		public bool ICommand_Checked
		{
			get
			{
				bool b = default;
				return b;
			}
		}
		public bool ICommand_Enabled
		{
			get
			{
				object c = mCommon.mshPersist.ePST_txtOutGDB;
				bool b = mCommon.gxdic.Exists(ref c);
				return b;
			}
		}
		public int ICommand_HelpContextID
		{
			get
			{
				int b = default;
				return b;
			}
		}
		public string ICommand_HelpFile
		{
			get
			{
				string b = default;
				return b;
			}
		}
		public string ICommand_Message
		{
			get
			{
				string b = "Copy/Save As an existing SWAT 2005 Project";
				return b;
			}
		}
		public string ICommand_Name
		{
			get
			{
				string b = "Project_Copy";
				return b;
			}
		}
		public string ICommand_Tooltip
		{
			get
			{
				string b = default;
				return b;
			}
		}
		public void ICommand_OnClick()
		{
			mCommon.frmProjectCopyForm = new frmProjectCopy();
			mCommon.frmProjectCopyForm.init(ref m_pApp);
			mCommon.frmProjectCopyForm.ShowDialog();
		}

		void comProjectCopy._comProjectCopy.ICommand_OnClick()
		{
			this.ICommand_OnClick();
		}
		void ESRI.ArcGIS.SystemUI.ICommand.OnClick()
		{
			this.ICommand_OnClick();
		}
		
		public void ICommand_OnCreate(object hook)
		{
			m_pApp = (ESRI.ArcGIS.Framework.IApplication) hook;
		}
		
		void comProjectCopy._comProjectCopy.ICommand_OnCreate(object hook)
		{
			this.ICommand_OnCreate(hook);
		}
		void ESRI.ArcGIS.SystemUI.ICommand.OnCreate(object hook)
		{
			this.ICommand_OnCreate(hook);
		}

		int ESRI.ArcGIS.SystemUI.ICommand.Bitmap { get { return ICommand_Bitmap; } }
		string ESRI.ArcGIS.SystemUI.ICommand.Caption { get { return ICommand_Caption; } }
		string ESRI.ArcGIS.SystemUI.ICommand.Category { get { return ICommand_Category; } }
		bool ESRI.ArcGIS.SystemUI.ICommand.Checked { get { return ICommand_Checked; } }
		bool ESRI.ArcGIS.SystemUI.ICommand.Enabled { get { return ICommand_Enabled; } }
		int ESRI.ArcGIS.SystemUI.ICommand.HelpContextID { get { return ICommand_HelpContextID; } }
		string ESRI.ArcGIS.SystemUI.ICommand.HelpFile { get { return ICommand_HelpFile; } }
		string ESRI.ArcGIS.SystemUI.ICommand.Message { get { return ICommand_Message; } }
		string ESRI.ArcGIS.SystemUI.ICommand.Name { get { return ICommand_Name; } }
		string ESRI.ArcGIS.SystemUI.ICommand.Tooltip { get { return ICommand_Tooltip; } }
	}
}

namespace SWAT_PM
{
	[Guid("1E915214-A619-4CF5-A072-E0CCCF932D58"), ProgId("SWAT_PM.comProjectDelete"), ClassInterface(ClassInterfaceType.None), Microsoft.VisualBasic.ComClass("1E915214-A619-4CF5-A072-E0CCCF932D58", "99A08507-560D-406B-883A-3D28D5456FA6", "8A8A24C6-CD2F-4900-9873-A5E136E682E5")]
	public partial class comProjectDelete : ESRI.ArcGIS.SystemUI.ICommand
	{
		public comProjectDelete()
		{
		}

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
		
		public int ICommand_Bitmap
		{
			get
			{
				int b = default;
				return b;
			}
		}
		public string ICommand_Caption
		{
			get
			{
				string b = "Delete SWAT Project...";
				return b;
			}
		}
		public string ICommand_Category
		{
			get
			{
				string b = "SWAT Project Manager";
				return b;
			}
		}
		public bool ICommand_Checked
		{
			get
			{
				bool b = default;
				return b;
			}
		}
		public bool ICommand_Enabled
		{
			get
			{
				bool b = true;
				return b;
			}
		}
		public int ICommand_HelpContextID
		{
			get
			{
				int b = default;
				return b;
			}
		}
		public string ICommand_HelpFile
		{
			get
			{
				string b = default;
				return b;
			}
		}
		public string ICommand_Message
		{
			get
			{
				string b = "Delete files and folders of an existing SWAT project";
				return b;
			}
		}
		public string ICommand_Name
		{
			get
			{
				string b = "Project_Delete";
				return b;
			}
		}
		public string ICommand_Tooltip
		{
			get
			{
				string b = default;
				return b;
			}
		}
		public void ICommand_OnClick()
		{
			mCommon.frmProjectDeleteForm = new frmProjectDelete();
			mCommon.frmProjectDeleteForm.init(ref m_pApp);
			mCommon.frmProjectDeleteForm.ShowDialog();
		}

		void ESRI.ArcGIS.SystemUI.ICommand.OnClick()
		{
			this.ICommand_OnClick();
		}
		void comProjectDelete._comProjectDelete.ICommand_OnClick()
		{
			this.ICommand_OnClick();
		}
		
		public void ICommand_OnCreate(object hook)
		{
			m_pApp = (ESRI.ArcGIS.Framework.IApplication) hook;
		}
		
		void comProjectDelete._comProjectDelete.ICommand_OnCreate(object hook)
		{
			this.ICommand_OnCreate(hook);
		}
		void ESRI.ArcGIS.SystemUI.ICommand.OnCreate(object hook)
		{
			this.ICommand_OnCreate(hook);
		}

		int ESRI.ArcGIS.SystemUI.ICommand.Bitmap { get { return ICommand_Bitmap; } }
		string ESRI.ArcGIS.SystemUI.ICommand.Caption { get { return ICommand_Caption; } }
		string ESRI.ArcGIS.SystemUI.ICommand.Category { get { return ICommand_Category; } }
		bool ESRI.ArcGIS.SystemUI.ICommand.Checked { get { return ICommand_Checked; } }
		bool ESRI.ArcGIS.SystemUI.ICommand.Enabled { get { return ICommand_Enabled; } }
		int ESRI.ArcGIS.SystemUI.ICommand.HelpContextID { get { return ICommand_HelpContextID; } }
		string ESRI.ArcGIS.SystemUI.ICommand.HelpFile { get { return ICommand_HelpFile; } }
		string ESRI.ArcGIS.SystemUI.ICommand.Message { get { return ICommand_Message; } }
		string ESRI.ArcGIS.SystemUI.ICommand.Name { get { return ICommand_Name; } }
		string ESRI.ArcGIS.SystemUI.ICommand.Tooltip { get { return ICommand_Tooltip; } }
	}
}

namespace SWAT_PM
{
	[Guid("9997B9C9-92EF-4085-BC37-CB43F59C7D77"), ProgId("SWAT_PM.comProjectNew"), ClassInterface(ClassInterfaceType.None), Microsoft.VisualBasic.ComClass("9997B9C9-92EF-4085-BC37-CB43F59C7D77", "E53368EF-7232-4C34-8D70-BCB04D8317B1", "4E4E4107-7795-4A4D-BC4D-2E2496B3A200")]
	public partial class comProjectNew : ESRI.ArcGIS.SystemUI.ICommand
	{
		public comProjectNew()
		{
		}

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
		public int ICommand_Bitmap
		{
			get
			{
				int b = default;
				return b;
			}
		}
		public string ICommand_Caption
		{
			get
			{
				string b = "New SWAT Project ...";
				return b;
			}
		}
		public string ICommand_Category
		{
			get
			{
				string b = "SWAT Project Manager";
				return b;
			}
		}
		public bool ICommand_Checked
		{
			get
			{
				bool b = default;
				return b;
			}
		}
		public bool ICommand_Enabled
		{
			get
			{
				bool b = true;
				return b;
			}
		}
		public int ICommand_HelpContextID
		{
			get
			{
				int b = default;
				return b;
			}
		}
		public string ICommand_HelpFile
		{
			get
			{
				string b = default;
				return b;
			}
		}
		public string ICommand_Message
		{
			get
			{
				string b = "Create a new SWAT project";
				return b;
			}
		}
		public string ICommand_Name
		{
			get
			{
				string b = "Project_New";
				return b;
			}
		}
		public string ICommand_Tooltip
		{
			get
			{
				string b = default;
				return b;
			}
		}
		public void ICommand_OnClick()
		{
			string b = null;
			ESRI.ArcGIS.Framework.ITemplates c = m_pApp.Templates;
			b = c[0];
			if (Microsoft.VisualBasic.Interaction.MsgBox("Save current document?", Microsoft.VisualBasic.MsgBoxStyle.YesNo, "ArcSWAT") == Microsoft.VisualBasic.MsgBoxResult.Yes)
			{
				m_pApp.SaveDocument(null);
			}
			m_pApp.NewDocument(false, b);
			mCommon.frmProjectNewForm = new frmProjectSetUp();
			mCommon.frmProjectNewForm.init(ref m_pApp);
			mCommon.frmProjectNewForm.ShowDialog();
		}

		void comProjectNew._comProjectNew.ICommand_OnClick()
		{
			this.ICommand_OnClick();
		}
		void ESRI.ArcGIS.SystemUI.ICommand.OnClick()
		{
			this.ICommand_OnClick();
		}
		
		public void ICommand_OnCreate(object hook)
		{
			m_pApp = (ESRI.ArcGIS.Framework.IApplication) hook;
		}
		
		void comProjectNew._comProjectNew.ICommand_OnCreate(object hook)
		{
			this.ICommand_OnCreate(hook);
		}
		void ESRI.ArcGIS.SystemUI.ICommand.OnCreate(object hook)
		{
			this.ICommand_OnCreate(hook);
		}

		int ESRI.ArcGIS.SystemUI.ICommand.Bitmap { get { return ICommand_Bitmap; } }
		string ESRI.ArcGIS.SystemUI.ICommand.Caption { get { return ICommand_Caption; } }
		string ESRI.ArcGIS.SystemUI.ICommand.Category { get { return ICommand_Category; } }
		bool ESRI.ArcGIS.SystemUI.ICommand.Checked { get { return ICommand_Checked; } }
		bool ESRI.ArcGIS.SystemUI.ICommand.Enabled { get { return ICommand_Enabled; } }
		int ESRI.ArcGIS.SystemUI.ICommand.HelpContextID { get { return ICommand_HelpContextID; } }
		string ESRI.ArcGIS.SystemUI.ICommand.HelpFile { get { return ICommand_HelpFile; } }
		string ESRI.ArcGIS.SystemUI.ICommand.Message { get { return ICommand_Message; } }
		string ESRI.ArcGIS.SystemUI.ICommand.Name { get { return ICommand_Name; } }
		string ESRI.ArcGIS.SystemUI.ICommand.Tooltip { get { return ICommand_Tooltip; } }
	}
}

namespace SWAT_PM
{
	[Guid("FFF0712E-F179-44B2-8E7F-DAC211C57DAE"), ProgId("SWAT_PM.comProjectOpen"), ClassInterface(ClassInterfaceType.None), Microsoft.VisualBasic.ComClass("FFF0712E-F179-44B2-8E7F-DAC211C57DAE", "BAE8F76B-008C-4918-802E-A7766833E7F9", "6BFE3867-FE65-49E2-BA02-59B00A5D29B8")]
	public partial class comProjectOpen : ESRI.ArcGIS.SystemUI.ICommand
	{
		public comProjectOpen()
		{
		}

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
		public int ICommand_Bitmap
		{
			get
			{
				int b = default;
				return b;
			}
		}
		public string ICommand_Caption
		{
			get
			{
				string b = "Open SWAT Geodatabase ...";
				return b;
			}
		}
		public string ICommand_Category
		{
			get
			{
				string b = "SWAT Project Manager";
				return b;
			}
		}
		public bool ICommand_Checked
		{
			get
			{
				bool b = default;
				return b;
			}
		}
		public bool ICommand_Enabled
		{
			get
			{
				bool b = true;
				return b;
			}
		}
		public int ICommand_HelpContextID
		{
			get
			{
				int b = default;
				return b;
			}
		}
		public string ICommand_HelpFile
		{
			get
			{
				string b = default;
				return b;
			}
		}
		public string ICommand_Message
		{
			get
			{
				string b = "Open\\Edit an existing ArcSWAT Project";
				return b;
			}
		}
		public string ICommand_Name
		{
			get
			{
				string b = "Project_Open";
				return b;
			}
		}
		public string ICommand_Tooltip
		{
			get
			{
				string b = "Browse to an existing SWAT project and open it";
				return b;
			}
		}

		public void ICommand_OnCreate(object hook)
		{
			m_pApp = (ESRI.ArcGIS.Framework.IApplication) hook;
		}
		
		void comProjectOpen._comProjectOpen.ICommand_OnCreate(object hook)
		{
			this.ICommand_OnCreate(hook);
		}
		void ESRI.ArcGIS.SystemUI.ICommand.OnCreate(object hook)
		{
			this.ICommand_OnCreate(hook);
		}

		int ESRI.ArcGIS.SystemUI.ICommand.Bitmap { get { return ICommand_Bitmap; } }
		string ESRI.ArcGIS.SystemUI.ICommand.Caption { get { return ICommand_Caption; } }
		string ESRI.ArcGIS.SystemUI.ICommand.Category { get { return ICommand_Category; } }
		bool ESRI.ArcGIS.SystemUI.ICommand.Checked { get { return ICommand_Checked; } }
		bool ESRI.ArcGIS.SystemUI.ICommand.Enabled { get { return ICommand_Enabled; } }
		int ESRI.ArcGIS.SystemUI.ICommand.HelpContextID { get { return ICommand_HelpContextID; } }
		string ESRI.ArcGIS.SystemUI.ICommand.HelpFile { get { return ICommand_HelpFile; } }
		string ESRI.ArcGIS.SystemUI.ICommand.Message { get { return ICommand_Message; } }
		string ESRI.ArcGIS.SystemUI.ICommand.Name { get { return ICommand_Name; } }
		string ESRI.ArcGIS.SystemUI.ICommand.Tooltip { get { return ICommand_Tooltip; } }
	}
}

namespace SWAT_PM
{
	[Guid("CFD78E5E-CF43-45CA-84A2-30F116A78CDC"), ProgId("SWAT_PM.comSaveProj"), ClassInterface(ClassInterfaceType.None), Microsoft.VisualBasic.ComClass("CFD78E5E-CF43-45CA-84A2-30F116A78CDC", "6D522C53-E3AB-457C-A9D4-8F324B01C536", "B4242F81-B68E-461C-BBF3-578BC519E55B")]
	public partial class comSaveProj : ESRI.ArcGIS.SystemUI.ICommand
	{
		public comSaveProj ()
		{
		}
		public int Bitmap
		{
			get
			{
				int b = default;
				return b;
			}
		}
		public string Caption
		{
			get
			{
				string b = "Save SWAT Project ...";
				return b;
			}
		}
		public string Category
		{
			get
			{
				string b = "SWAT Project Manager";
				return b;
			}
		}
		public bool Checked
		{
			get
			{
				bool b = default;
				return b;
			}
		}
		public bool Enabled
		{
			get
			{
				bool b = default;
				if (Microsoft.VisualBasic.CompilerServices.Operators.CompareString(Microsoft.VisualBasic.Strings.Right(m_pApp.Caption, 3), "mdb", false) == 0)
				{
					b = true;
				}
				else
				{
					b = false;
				}
				return b;
			}
		}
		public int HelpContextID
		{
			get
			{
				int b = default;
				return b;
			}
		}
		public string HelpFile
		{
			get
			{
				string b = default;
				return b;
			}
		}
		public string Message
		{
			get
			{
				string b = "Save current ArcSWAT Map Doc";
				return b;
			}
		}
		public string Name
		{
			get
			{
				string b = "Save_Project";
				return b;
			}
		}
		public void OnClick ()
		{
			string b = Microsoft.VisualBasic.Strings.Left(m_pApp.Caption, checked(Microsoft.VisualBasic.Strings.Len(m_pApp.Caption) - 3)) + "mxd";
			m_pApp.SaveDocument(b);
		}

		void comSaveProj._comSaveProj.OnClick ()
		{
			this.OnClick();
		}
		void ESRI.ArcGIS.SystemUI.ICommand.OnClick ()
		{
			this.OnClick();
		}
		
		public void OnCreate (object hook)
		{
			m_pApp = (ESRI.ArcGIS.Framework.IApplication) hook;
		}
		
		void comSaveProj._comSaveProj.OnCreate (object hook)
		{
			this.OnCreate(hook);
		}
		void ESRI.ArcGIS.SystemUI.ICommand.OnCreate (object hook)
		{
			this.OnCreate(hook);
		}
		public string Tooltip
		{
			get
			{
				string b = default;
				return b;
			}
		}
	}
}
