using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace SWAT_InputFileGen
{
	partial class frmHelpMain : System.Windows.Forms.Form
	{
		//Form overrides dispose to clean up the component list.
		[System.Diagnostics.DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			// Only managed components are released here; the ActiveX viewer is held by the
			// designer field below.
			if (disposing && components != null) {
					components.Dispose();
			}
			base.Dispose(disposing);
		}

		//Required by the Windows Form Designer
		private System.ComponentModel.IContainer components;

		// NOTE: The following procedure is required by the Windows Form Designer
		// It can be modified using the Windows Form Designer.  
		// Do not modify it using the code editor.
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(frmHelpMain));
			this.ASPDF_WD = new AxAcroPDFLib.AxAcroPDF();
			((System.ComponentModel.ISupportInitialize)this.ASPDF_WD).BeginInit();
			this.SuspendLayout();
			// 
			// ASPDF_WD
			// 
			this.ASPDF_WD.Enabled = true;
			this.ASPDF_WD.Location = new System.Drawing.Point(8, 8);
			this.ASPDF_WD.Name = "ASPDF_WD";
			this.ASPDF_WD.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("ASPDF_WD.OcxState")));
			this.ASPDF_WD.Size = new System.Drawing.Size(688, 544);
			this.ASPDF_WD.TabIndex = 0;
			// 
			// frmHelpMain
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(704, 557);
			this.Controls.Add(this.ASPDF_WD);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MinimumSize = new System.Drawing.Size(300, 300);
			this.Name = "frmHelpMain";
			this.Text = "ArcSWAT Help";
			((System.ComponentModel.ISupportInitialize)this.ASPDF_WD).EndInit();
			this.ResumeLayout(false);

		}
		/// <summary>
		/// Backing field for the PDF viewer control created in InitializeComponent.
		/// </summary>
		private AxAcroPDFLib.AxAcroPDF _ASPDF_WD;

		internal virtual AxAcroPDFLib.AxAcroPDF ASPDF_WD {
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _ASPDF_WD; }
			[System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _ASPDF_WD = value; }
		}
		/// <summary>
		/// True while the form is open and set false once closing starts, so other code can tell
		/// whether the window is still showing.
		/// </summary>
		public bool noclose;

	}

}
