/*
 * Registers the add-in DLL with ArcGIS Desktop at install time and unregisters it at uninstall, by
 * running ESRIRegAsm.exe as a hidden child process. Install and Uninstall both run the base
 * installer first. They then locate SWAT_InputFileGen.dll beside the executing assembly, probe two
 * Common Files folders for the tool, build a quoted argument string and pass it to ExecuteCommand.
 * ExecuteCommand waits up to a timeout and returns the exit code. Exceptions are shown in message
 * boxes rather than rethrown, so setup itself does not fail on them.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Diagnostics;
using System.Reflection;
using Microsoft.VisualBasic;
using Scripting;

namespace SWAT_InputFileGen
{
	/// <summary>
	/// RunInstaller(true) lets installer tools, such as InstallUtil or a setup custom action, find
	/// and run this class.
	/// </summary>
	[RunInstaller(true)]
	public class Installation_config : System.Configuration.Install.Installer
	{
		private System.ComponentModel.IContainer components;
		public Installation_config()
		{
			
			//This call is required by the Designer.
			InitializeComponent();
			
		}
		
		//Installer overrides dispose to clean up the component list.
		protected override void Dispose(bool disposing)
		{
			// disposing is true only when called through Dispose(), the one case where managed
			// components may still be released.
			if (disposing)
			{
				if (!(components == null))
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
		
		//NOTE: The following procedure is required by the Component Designer
		//It can be modified using the Component Designer.  
		//Do not modify it using the code editor.
		[System.Diagnostics.DebuggerStepThrough()]private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
		}
		public override void Install(System.Collections.IDictionary stateSaver)
		{
			try
			{
				base.Install(stateSaver);
				
				Assembly objAssembly;
				string sFile;
				string sArguments;
				int iExitCode;
				FileSystemObject oFSO = new FileSystemObjectClass();
				
				objAssembly = Assembly.GetExecutingAssembly();
				
				string strPath = objAssembly.Location;
				// The DLL is expected in the same folder as this installer's assembly; the
				// trailing backslash lets the file name be appended directly.
				string sDllFolder = System.IO.Path.GetDirectoryName(strPath) + "\\";
				
				// The (x86) folder is checked first, so when both copies exist that one is used.
				if (oFSO.FileExists(@"C:\Program Files (x86)\Common Files\ArcGIS\bin\ESRIRegAsm.exe"))
				{
					// The path is stored with quotes around it; ExecuteCommand strips them again
					// before starting the process.
					sFile = "\"C:\\Program Files (x86)\\Common Files\\ArcGIS\\bin\\ESRIRegAsm.exe\"";
				}
				else if (oFSO.FileExists(@"C:\Program Files\Common Files\ArcGIS\bin\ESRIRegAsm.exe"))
				{
					sFile = "\"C:\\Program Files\\Common Files\\ArcGIS\\bin\\ESRIRegAsm.exe\"";
					
				}
				else
				{
					Interaction.MsgBox("Unable to find 'ESRIRegAsm.exe' in 'C:\\Program Files (x86)\\Common Files\\ArcGIS\\bin\\' or in 'C:\\Program Files\\Common Files\\ArcGIS\\bin\\'. Please put 'ESRIRegAsm.exe' in one of hose two folders in order to install.", MsgBoxStyle.Information, "ArcSWAT");
					// Returning here skips registration, but Install still ends normally because
					// no exception is raised.
					return;
				}
				
				string sDllFile = sDllFolder + "SWAT_InputFileGen.dll";
				
				sArguments = " /p:Desktop /s";
				
				// Example: with the DLL in C:\Apps\X, the arguments become
				// "C:\Apps\X\SWAT_InputFileGen.dll" /p:Desktop /s, quoted so spaces in the folder
				// survive.
				sArguments = "\"" + sDllFile + "\"" + sArguments;
				
				// A failed registration is shown to the user.
				iExitCode = Installation_config.ExecuteCommand(sFile, sArguments, 10000);
				// Only a nonzero code is reported; ExecuteCommand also returns 0 after catching
				// its own exception, which it has already shown.
				if (iExitCode != 0)
					Interaction.MsgBox("Registration of 'SWAT_InputFileGen.dll' failed with exit code " + iExitCode + ".", MsgBoxStyle.Information, "ArcSWAT");
			}
			catch (Exception ex)
			{
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Information, null);
			}
			
		}
		
		public override void Uninstall(System.Collections.IDictionary savedState)
		{
			try
			{
				base.Uninstall(savedState);
				Assembly objAssembly;
				string sFile;
				string sArguments;
				int iExitCode;
				
				FileSystemObject oFSO = new FileSystemObjectClass();
				
				objAssembly = Assembly.GetExecutingAssembly();
				
				string strPath = objAssembly.Location;
				string sDllFolder = System.IO.Path.GetDirectoryName(strPath) + "\\";
				
				if (oFSO.FileExists(@"C:\Program Files (x86)\Common Files\ArcGIS\bin\ESRIRegAsm.exe"))
				{
					sFile = "\"C:\\Program Files (x86)\\Common Files\\ArcGIS\\bin\\ESRIRegAsm.exe\"";
				}
				else if (oFSO.FileExists(@"C:\Program Files\Common Files\ArcGIS\bin\ESRIRegAsm.exe"))
				{
					sFile = "\"C:\\Program Files\\Common Files\\ArcGIS\\bin\\ESRIRegAsm.exe\"";
				}
				else
				{
					Interaction.MsgBox("Unable to find 'ESRIRegAsm.exe' in 'C:\\Program Files (x86)\\Common Files\\ArcGIS\\bin\\' or in 'C:\\Program Files\\Common Files\\ArcGIS\\bin\\'. Please put 'ESRIRegAsm.exe' in one of hose two folders in order to install.", MsgBoxStyle.Information, "ArcSWAT");
					return;
				}
				
				string sDllFile = sDllFolder + "SWAT_InputFileGen.dll";
				
				// The only difference from Install's arguments is the added /u flag.
				sArguments = " /p:Desktop /u /s";
				
				sArguments = "\"" + sDllFile + "\"" + sArguments;
				
				iExitCode = Installation_config.ExecuteCommand(sFile, sArguments, 10000);
			}
			catch (Exception ex)
			{
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Information, null);
			}
			
		}
		
		/// <summary>
		/// Starts Command1 with the argument string Command2 and waits at most Timeout
		/// milliseconds; returns the process exit code, or 0 if any exception occurs.
		/// </summary>
		public static int ExecuteCommand(string Command1, string Command2, int Timeout)
		{
			int functionReturnValue = 0;
			try
			{
				// ProcessStartInfo needs a bare path, so surrounding quotes are trimmed; Windows
				// accepts forward slashes as separators.
				ProcessStartInfo procStartInfo = new ProcessStartInfo(Command1.Trim('"').Replace('\\', '/'), Command2);
				procStartInfo.CreateNoWindow = true;
				// CreateNoWindow only takes effect when UseShellExecute is false, which also
				// starts the executable directly.
				procStartInfo.UseShellExecute = false;
				Process proc = Process.Start(procStartInfo);
				try
				{
					// If the process has not exited by the timeout, reading ExitCode throws, the
					// catch below shows the message and 0 is returned.
					proc.WaitForExit(Timeout);
					int retVal = proc.ExitCode;
					functionReturnValue = retVal;
				}
				finally
				{
					// Close releases the Process object's resources; it does not end the child
					// process.
					proc.Close();
				}
			}
			catch (Exception ex)
			{
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Information, null);
			}
			return functionReturnValue;
		}
	}
}
