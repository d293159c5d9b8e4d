/*
 * Shows the help PDF in an embedded Acrobat viewer loaded from the application path, and resizes
 * the viewer to follow the form. The noclose flag stays true until closing begins.
 */
using Microsoft.VisualBasic;
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SWAT_InputFileGen
{
	partial class frmHelpMain : Form
	{
		public frmHelpMain()
		{
			this.Resize += frmHelpMain_Resize;
			this.Load += frmHelpMain_Load;
			this.Closing += frmHelpMain_Closing;
			noclose = true;
			//This call is required by the Windows Form Designer.
			InitializeComponent();

		}

		private void frmHelpMain_Resize(object sender, System.EventArgs e)
		{
			// Subtracting from the outer window size keeps the viewer inside the client area.
			this.ASPDF_WD.Height = this.Size.Height - 40;
			this.ASPDF_WD.Width = this.Size.Width - 24;
		}

		private void frmHelpMain_Load(object sender, System.EventArgs e)
		{
			ASPDF_WD.src = Module1.strSWATAppPath + "ArcSWATHelp\\ArcSWAT_Documentation_2012.pdf";
		}

		private void frmHelpMain_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			noclose = false;
		}
	}
}
