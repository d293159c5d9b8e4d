/*
 * Implements an ArcMap extension as a COM class. The registration functions place it in the ArcMap
 * extension category. The constructor resets the settings flags and marks the extension enabled,
 * and Startup records the install folder, the application and its map document. Each explicit
 * interface member forwards to a public get_, set_ or IExtension_ method that holds the body, so
 * COM callers and direct callers share one implementation. Startup must run before anything reads
 * m_ipApp, m_ipMxDoc or mCommon.gxdic, and Shutdown clears the two references. Most bodies use the
 * same Visual Basic error pattern: they report failures through ErrorHandling.HandleError and
 * return null or a default instead of throwing.
 */
using System;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic;
using ESRI.ArcGIS.CatalogUI;
using ESRI.ArcGIS.Catalog;
using ESRI.ArcGIS.esriSystem;
using ESRI.ArcGIS.Carto;
using ESRI.ArcGIS.Display;
using ESRI.ArcGIS.Framework;
using ESRI.ArcGIS.Geometry;
using ESRI.ArcGIS.Geodatabase;
using ESRI.ArcGIS.DataSourcesGDB;
using ESRI.ArcGIS.ADF.BaseClasses;
using ESRI.ArcGIS.ADF;
using ESRI.ArcGIS.ADF.CATIDs;
using ESRI.ArcGIS.ArcMapUI;
using ESRI.ArcGIS.SystemUI;
using System.IO;
using System.Collections;
using System.Collections.Generic;
using SWAT_PM;
using Scripting;
using System.Windows.Forms;
namespace SWAT_PM
{
	[ClassInterface(ClassInterfaceType.None), ProgId("SWAT_PM.Extension"), Guid("F3E7388B-5E07-4878-9C90-05C94FEB0261"), ComClass("F3E7388B-5E07-4878-9C90-05C94FEB0261", "CEABD626-354F-415C-866D-B5A5D368CD47", "89E02A89-38EF-48FD-A2A4-371D8A8A81F8")]
	public partial class Extension : IExtension, IExtensionConfig, IPersistVariant
	{
		/// <summary>
		/// Resets the two settings flags and starts the extension in the enabled state, so State
		/// reports enabled even before ArcMap calls Startup; the constructor runs it once per
		/// instance.
		/// </summary>
		private void Class_Initialize_Renamed()
		{
			// Resets the Visual Basic Err object before the body runs. The catch below fills Err
			// from the exception with SetProjectError so that HandleError can read its number,
			// source and description, then clears Err again. Each method in this file repeats this
			// pattern.
			Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
			
			try
			{
				//*******************************************************************************
				//Initializes flags associated with the user settings
				m_bDirty = false;
				//This is used to check if all the settings are saved by user
				m_bLoadedSettings = false;
				//Check if settings are loaded from the MXD
				
				m_state = esriExtensionState.esriESEnabled;
				return ;
			}
			catch (Exception ex)
			{
				Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
				// The report names the failing routine, with a line suffix from
				// GetErrorLineNumberString, followed by the Err fields and the parent window
				// handle m_ParentHWND.
				ErrorHandling.HandleError(true, "Class_Initialize C:\\watershed\\clsSWAT2003wsdExt.cls " + ErrorHandling.GetErrorLineNumberString(Information.Erl()), Information.Err().Number, Information.Err().Source, Information.Err().Description, (short) 4, m_ParentHWND, (object) 0, (object) 0, (object) 0);
				Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
				return ;
			}
		}
		/// <summary>
		/// When the assembly is registered for COM, MxExtension.Register files the class key under
		/// the ArcMap extensions component category so that ArcMap loads the class as an extension.
		/// </summary>
		[ComRegisterFunction()]
		public static void Reg(string regKey)
		{
			MxExtension.Register(regKey);
		}
		/// <summary>
		/// Removes the class from the extensions category when the assembly is unregistered,
		/// undoing Reg.
		/// </summary>
		[ComUnregisterFunction()]
		public static void Unreg(string regKey)
		{
			MxExtension.Unregister(regKey);
		}
		/// <summary>
		/// COM creation and direct construction both go through this constructor, which hands all
		/// setup to Class_Initialize_Renamed.
		/// </summary>
		public Extension()
		{
			Class_Initialize_Renamed();
		}
		
		void  Class_Terminate_Renamed()
		{
			Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
			
			try
			{
				return ;
			}
			catch (Exception ex)
			{
				Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
				ErrorHandling.HandleError(true, "Class_Terminate C:\\watershed\\clsSWAT2003wsdExt.cls " + ErrorHandling.GetErrorLineNumberString(Information.Erl()), Information.Err().Number, Information.Err().Source, Information.Err().Description, (short) 4, m_ParentHWND, (object) 0, (object) 0, (object) 0);
				Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
				return ;
			}
		}
		/// <summary>
		/// ArcMap reads the extension's internal name through this property; it forwards to the
		/// public getter, so both paths return the same text.
		/// </summary>
		string IExtension.Name
		{
			get
			{
				return get_IExtension_Name();
			}
		}
		public string get_IExtension_Name()
		{
			string result;
			Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
			
			try
			{
				result = "SWAT Project manager";
				return result;
				
			}
			catch (Exception ex)
			{
				Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
				ErrorHandling.HandleError(true, "IExtension_Name C:\\watershed\\clsSWAT2003wsdExt.cls " + ErrorHandling.GetErrorLineNumberString(Information.Erl()), Information.Err().Number, Information.Err().Source, Information.Err().Description, (short) 4, m_ParentHWND, (object) 0, (object) 0, (object) 0);
				Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
				// On failure the caller receives null rather than an exception.
				result = null;
				return result;
			}
		}

		#region IExtensionConfig Members
		/// <summary>
		/// ArcMap's Extensions dialog reads these properties: Description and ProductName are fixed
		/// text, and State is backed by m_state.
		/// </summary>
		string IExtensionConfig.Description
		{
			get
			{
				return get_IExtensionConfig_Description();
			}
		}
		string IExtensionConfig.ProductName
		{
			get
			{
				return get_IExtensionConfig_ProductName();
			}
		}
		/// <summary>
		/// State is the only read/write property here; its setter is how ArcMap switches the
		/// extension on or off.
		/// </summary>
		esriExtensionState IExtensionConfig.State
		{
			get
			{
				return get_IExtensionConfig_State();
			}
			set
			{
				set_IExtensionConfig_State(value);
			}
		}
		public string get_IExtensionConfig_Description()
		{
			string result;
			Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
			
			try
			{
				// The \r puts a carriage return between the two parts of the description text.
				result = "This extension prepares GIS data for running the SWAT model\ror other environmental modelling software.";
				return result;
				
			}
			catch (Exception ex)
			{
				Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
				ErrorHandling.HandleError(true, "IExtensionConfig_Description C:\\watershed\\clsSWAT2003wsdExt.cls " + ErrorHandling.GetErrorLineNumberString(Information.Erl()), Information.Err().Number, Information.Err().Source, Information.Err().Description, (short) 4, m_ParentHWND, (object) 0, (object) 0, (object) 0);
				Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
				result = null;
				return result;
			}
		}
		
		//**************************************************************************************
		// Returns Extension (Product) name (Should match name used for authorization)
		//**************************************************************************************
		public string get_IExtensionConfig_ProductName()
		{
			string result;
			Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
			
			try
			{
				result = "SWAT Project Manager";
				return result;
				
			}
			catch (Exception ex)
			{
				Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
				ErrorHandling.HandleError(true, "IExtensionConfig_ProductName C:\\watershed\\clsSWAT2003wsdExt.cls " + ErrorHandling.GetErrorLineNumberString(Information.Erl()), Information.Err().Number, Information.Err().Source, Information.Err().Description, (short) 4, m_ParentHWND, (object) 0, (object) 0, (object) 0);
				Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
				result = null;
				return result;
			}
		}
		
		//**************************************************************************************
		// Get the architecture status
		//**************************************************************************************
		public esriExtensionState get_IExtensionConfig_State()
		{
			esriExtensionState result;
			Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
			
			try
			{
				// Returns the value last stored in m_state: enabled from construction or Startup,
				// or any value ArcMap passed to the setter since then.
				result = m_state;
				return result;
				
			}
			catch (Exception ex)
			{
				Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
				ErrorHandling.HandleError(true, "IExtensionConfig_State C:\\watershed\\clsSWAT2003wsdExt.cls " + ErrorHandling.GetErrorLineNumberString(Information.Erl()), Information.Err().Number, Information.Err().Source, Information.Err().Description, (short) 4, m_ParentHWND, (object) 0, (object) 0, (object) 0);
				Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
				// If the read ever failed, callers would get the enum's default value instead of
				// an exception.
				result = default(esriExtensionState);
				return result;
			}
		}
		//**************************************************************************************
		// set the extension architecture status
		//**************************************************************************************
        public void set_IExtensionConfig_State(esriExtensionState Value)
		{
			Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
			
			try
			{
				// Stores the value without any check, so any esriExtensionState is accepted; a
				// later Startup call overwrites it with enabled.
				m_state = Value;
				return ;
				
			}
			catch (Exception ex)
			{
				Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
				ErrorHandling.HandleError(true, "IExtensionConfig_State C:\\watershed\\clsSWAT2003wsdExt.cls " + ErrorHandling.GetErrorLineNumberString(Information.Erl()), Information.Err().Number, Information.Err().Source, Information.Err().Description, (short) 4, m_ParentHWND, (object) 0, (object) 0, (object) 0);
				Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
				return ;
			}
		}
		#endregion

		#region IPersistVariant Members
		/// <summary>
		/// ArcMap uses this identifier to match the extension with the data it persists in a
		/// document.
		/// </summary>
		UID IPersistVariant.ID
		{
			get
			{
				return get_ID();
			}
		}
		//**************************************************************************************
		// Properties
		//**************************************************************************************
		//======================================================================================
		// Returns Extension ID (this must match ID in AddIn config file
		//======================================================================================
		public UID get_ID()
		{
			UID result;
			Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
			
			try
			{
				// Builds a new UID object on each call and gives its Value as a ProgID string
				// rather than a GUID.
				UID p_ExtensionID = new UIDClass();
				p_ExtensionID.Value = "SWAT_PM.extension";
				result = p_ExtensionID;
				return result;
				
			}
			catch (Exception ex)
			{
				Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
				ErrorHandling.HandleError(true, "IPersistVariant_ID C:\\watershed\\clsSWAT2003wsdExt.cls " + ErrorHandling.GetErrorLineNumberString(Information.Erl()), Information.Err().Number, Information.Err().Source, Information.Err().Description, (short) 4, m_ParentHWND, (object) 0, (object) 0, (object) 0);
				Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
				result = null;
				return result;
			}
		}
		#endregion

		#region IExtension Members
        /// <summary>
        /// ArcMap calls Startup once when it loads the extension, passing the application object,
        /// and calls Shutdown when it unloads it; both forward to the public methods below.
        /// </summary>
        void IExtension.Startup(ref object initializationData)
        {
            IExtension_Startup(ref initializationData);
        }
        void IExtension.Shutdown()
        {
            IExtension_Shutdown();
        }
		
		//******************************************************************************
		// Extension initializing, store application and document references
		//******************************************************************************
		public void IExtension_Startup(ref object initializationData)
		{
			Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
			
			try
			{
				//finding the the dpath for the SWAT executable programs
				//But we will also need to save the app path in the registry because the utility 
				//functions cannot be invoked on teh forms without having an instance of th eextension class.
				string strPath = System.Reflection.Assembly.GetExecutingAssembly().Location;
				// Example: an assembly at D:\Tools\SWATPM.dll yields D:\Tools\ with a trailing
				// backslash, so callers can append file names directly.
				mCommon.strSWATAppPath = System.IO.Path.GetDirectoryName(strPath) + "\\";
				// UserAppDataRegistry is a per-user key derived from the assembly's company,
				// product and version attributes, so each user and version gets its own stored
				// path.
				Application.UserAppDataRegistry.SetValue("SwatAppPath", mCommon.strSWATAppPath);
				
				//**********************************************
				//getting the app path from the registry for accessing the extensions
				//***********************************************************
				mCommon.strSWATAppPath = Application.UserAppDataRegistry.GetValue("SwatAppPath").ToString();
				
				// The cast assumes initializationData is the ArcMap IApplication; any other object
				// throws InvalidCastException, which lands in the catch and skips the document,
				// relative-path and dictionary steps.
				m_ipApp = (IApplication) initializationData;
				m_state = esriExtensionState.esriESEnabled;
				// The document must come from the application assigned on the line above;
				// RelativePaths is then set on this document.
				m_ipMxDoc = (IMxDocument) m_ipApp.Document;
				
				//Set the relative paths to ON
                m_ipMxDoc.RelativePaths = true;
				
				//************************************
				//adding the m_ipApp to the dictionary of objects that need to be persisted
				mCommon.gxdic = new Scripting.DictionaryClass();
				// A new dictionary replaces any earlier one on each Startup, so the ePST_CurProc
				// key is absent before Add, and Add cannot meet a duplicate key here.
				Scripting.IDictionary tempLocalVar = mCommon.gxdic;
				// Dictionary.Add takes both arguments by reference through interop, so the enum
				// key and the application are first boxed into object locals.
				object tempRefParam = mCommon.mshPersist.ePST_CurProc;
				object tempRefParam2 = m_ipApp;
				tempLocalVar.Add(ref tempRefParam, ref tempRefParam2);
				// Follows the by-reference contract by copying the value argument back into
				// m_ipApp after the call.
				m_ipApp = (IApplication) tempRefParam2;
				
				return ;
				
			}
			catch (Exception ex)
			{
				Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
				ErrorHandling.HandleError(true, "IExtension_Startup C:\\watershed\\clsSWAT2003wsdExt.cls " + ErrorHandling.GetErrorLineNumberString(Information.Erl()), Information.Err().Number, Information.Err().Source, Information.Err().Description, (short) 4, m_ParentHWND, (object) 0, (object) 0, (object) 0);
				Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
			}
		}
		//******************************************************************************
		// Extension shutdown, clean up objects
		//******************************************************************************
		public void IExtension_Shutdown()
		{
			Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
			
			try
			{
				// After these two references are dropped, their runtime callable wrappers can be
				// collected; GC.Collect below forces that collection at once instead of waiting
				// for the runtime.
				m_ipApp = null;
				m_ipMxDoc = null;
				string hh = "";
				// The empty string goes through a local because WriteProjectKey takes its
				// parameter by reference.
				mUtil.WriteProjectKey(ref hh);
                GC.Collect();
				
				return ;
				
			}
			catch (Exception ex)
			{
				Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
				ErrorHandling.HandleError(true, "IExtension_Shutdown C:\\watershed\\clsSWAT2003wsdExt.cls " + ErrorHandling.GetErrorLineNumberString(Information.Erl()), Information.Err().Number, Information.Err().Source, Information.Err().Description, (short) 4, m_ParentHWND, (object) 0, (object) 0, (object) 0);
				Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
			}
		}
		#endregion
	}
}
