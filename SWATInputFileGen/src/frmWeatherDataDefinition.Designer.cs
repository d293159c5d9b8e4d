using System.Drawing;
using System.Windows.Forms;

namespace SWAT_InputFileGen
{
	partial class frmWeatherDataDefinition : Form
	{
		private System.ComponentModel.IContainer components = null;

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		internal GroupBox grpWgn, grpPcp, grpTmp, grpSlr, grpHmd, grpWnd;
		internal Label lblWgn;
		internal RadioButton optPcpSim, optPcpGages, optTmpSim, optTmpGages, optSlrSim, optSlrGages, optHmdSim, optHmdGages, optWndSim, optWndGages;
		internal TextBox txtPcp, txtTmp, txtSlr, txtHmd, txtWnd;
		internal Button cmdPcp, cmdTmp, cmdSlr, cmdHmd, cmdWnd;
		internal Button cmdOK, cmdCancel;

		private void InitializeComponent()
		{
			grpWgn = new GroupBox();
			lblWgn = new Label();
			cmdOK = new Button();
			cmdCancel = new Button();
			SuspendLayout();
			//
			// grpWgn
			//
			grpWgn.Location = new Point(8, 8);
			grpWgn.Size = new Size(424, 48);
			grpWgn.Text = "Weather Generator Data";
			lblWgn.Location = new Point(8, 20);
			lblWgn.Size = new Size(408, 20);
			lblWgn.Text = "Stations: userwgn table of the SWAT parameter database";
			grpWgn.Controls.Add(lblWgn);
			//
			// the five kinds of data: Simulation, or gages from a location table
			//
			grpPcp = Kind("Rainfall Data", "Raingages", 64, out optPcpSim, out optPcpGages, out txtPcp, out cmdPcp);
			grpTmp = Kind("Temperature Data", "Climate stations", 144, out optTmpSim, out optTmpGages, out txtTmp, out cmdTmp);
			grpSlr = Kind("Solar Radiation Data", "Solar gages", 224, out optSlrSim, out optSlrGages, out txtSlr, out cmdSlr);
			grpHmd = Kind("Relative Humidity Data", "Humidity gages", 304, out optHmdSim, out optHmdGages, out txtHmd, out cmdHmd);
			grpWnd = Kind("Wind Speed Data", "Wind gages", 384, out optWndSim, out optWndGages, out txtWnd, out cmdWnd);
			optPcpSim.Name = "optPcpSim"; optPcpGages.Name = "optPcpGages"; txtPcp.Name = "txtPcp"; cmdPcp.Name = "cmdPcp";
			optTmpSim.Name = "optTmpSim"; optTmpGages.Name = "optTmpGages"; txtTmp.Name = "txtTmp"; cmdTmp.Name = "cmdTmp";
			optSlrSim.Name = "optSlrSim"; optSlrGages.Name = "optSlrGages"; txtSlr.Name = "txtSlr"; cmdSlr.Name = "cmdSlr";
			optHmdSim.Name = "optHmdSim"; optHmdGages.Name = "optHmdGages"; txtHmd.Name = "txtHmd"; cmdHmd.Name = "cmdHmd";
			optWndSim.Name = "optWndSim"; optWndGages.Name = "optWndGages"; txtWnd.Name = "txtWnd"; cmdWnd.Name = "cmdWnd";
			cmdPcp.Click += new System.EventHandler(cmdPcp_Click);
			cmdTmp.Click += new System.EventHandler(cmdTmp_Click);
			cmdSlr.Click += new System.EventHandler(cmdSlr_Click);
			cmdHmd.Click += new System.EventHandler(cmdHmd_Click);
			cmdWnd.Click += new System.EventHandler(cmdWnd_Click);
			//
			// cmdOK, cmdCancel
			//
			cmdOK.Name = "cmdOK";
			cmdOK.Location = new Point(264, 468);
			cmdOK.Size = new Size(80, 28);
			cmdOK.Text = "OK";
			cmdOK.Click += new System.EventHandler(cmdOK_Click);
			cmdCancel.Name = "cmdCancel";
			cmdCancel.Location = new Point(352, 468);
			cmdCancel.Size = new Size(80, 28);
			cmdCancel.Text = "Cancel";
			cmdCancel.Click += new System.EventHandler(cmdCancel_Click);
			//
			// frmWeatherDataDefinition
			//
			ClientSize = new Size(440, 504);
			Controls.AddRange(new Control[] { grpWgn, grpPcp, grpTmp, grpSlr, grpHmd, grpWnd, cmdOK, cmdCancel });
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = false;
			MinimizeBox = false;
			Name = "frmWeatherDataDefinition";
			StartPosition = FormStartPosition.CenterScreen;
			Text = "Weather Data Definition";
			ResumeLayout(false);
		}

		/// <summary>The group of one kind of data: Simulation (checked) or gages from a location table.</summary>
		private GroupBox Kind(string sTitle, string sGages, int iTop, out RadioButton optSim, out RadioButton optGages, out TextBox txtTable, out Button cmdOpen)
		{
			GroupBox grp = new GroupBox { Location = new Point(8, iTop), Size = new Size(424, 72), Text = sTitle };
			optSim = new RadioButton { Location = new Point(8, 18), Size = new Size(120, 20), Text = "Simulation", Checked = true };
			optGages = new RadioButton { Location = new Point(136, 18), Size = new Size(160, 20), Text = sGages };
			txtTable = new TextBox { Location = new Point(8, 42), Size = new Size(368, 20) };
			cmdOpen = new Button { Location = new Point(384, 40), Size = new Size(32, 24), Text = "..." };
			grp.Controls.AddRange(new Control[] { optSim, optGages, txtTable, cmdOpen });
			return grp;
		}
	}
}
