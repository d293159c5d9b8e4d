using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ESRI.ArcGIS.DataSourcesFile;
using ESRI.ArcGIS.Geodatabase;
using ESRI.ArcGIS.esriSystem;
using ESRI.ArcGIS.DataSourcesGDB;

namespace SWAT_InputFileGen
{
	public partial class frmManning : System.Windows.Forms.Form
	{
		//Form overrides dispose to clean up the component list.
		[System.Diagnostics.DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			// The ActiveX grid is released through base.Dispose as a child control, not through
			// components.
			if (disposing && components != null) {
					components.Dispose();
			}
			base.Dispose(disposing);
		}

		//Required by the Windows Form Designer
		private System.ComponentModel.IContainer components;

		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(frmManning));
			this.FrameMan = new System.Windows.Forms.GroupBox();
			this.txtMan = new System.Windows.Forms.TextBox();
			this.FrameType = new System.Windows.Forms.GroupBox();
			this.optOvFlow = new System.Windows.Forms.RadioButton();
			this.optChFlow = new System.Windows.Forms.RadioButton();
			this.FrameChFlow = new System.Windows.Forms.GroupBox();
			this.optNat = new System.Windows.Forms.RadioButton();
			this.optExc = new System.Windows.Forms.RadioButton();
			this.MSFlexCt = new AxMSFlexGridLib.AxMSFlexGrid();
			this.cmdOKn = new System.Windows.Forms.Button();
			this.cmdCanceln = new System.Windows.Forms.Button();
			this.FrameMan.SuspendLayout();
			this.FrameType.SuspendLayout();
			this.FrameChFlow.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.MSFlexCt).BeginInit();
			this.SuspendLayout();
			// 
			// FrameMan
			// 
			this.FrameMan.Controls.Add(this.txtMan);
			this.FrameMan.Location = new System.Drawing.Point(10, 9);
			this.FrameMan.Name = "FrameMan";
			this.FrameMan.Size = new System.Drawing.Size(144, 83);
			this.FrameMan.TabIndex = 0;
			this.FrameMan.TabStop = false;
			this.FrameMan.Text = "Manning's n";
			// 
			// txtMan
			// 
			this.txtMan.Location = new System.Drawing.Point(19, 28);
			this.txtMan.Name = "txtMan";
			this.txtMan.Size = new System.Drawing.Size(96, 22);
			this.txtMan.TabIndex = 0;
			this.txtMan.Text = "0.014";
			// 
			// FrameType
			// 
			this.FrameType.Controls.Add(this.optOvFlow);
			this.FrameType.Controls.Add(this.optChFlow);
			this.FrameType.Location = new System.Drawing.Point(173, 9);
			this.FrameType.Name = "FrameType";
			this.FrameType.Size = new System.Drawing.Size(163, 83);
			this.FrameType.TabIndex = 1;
			this.FrameType.TabStop = false;
			this.FrameType.Text = "Type";
			// 
			// optOvFlow
			// 
			this.optOvFlow.Location = new System.Drawing.Point(19, 46);
			this.optOvFlow.Name = "optOvFlow";
			this.optOvFlow.Size = new System.Drawing.Size(115, 19);
			this.optOvFlow.TabIndex = 1;
			this.optOvFlow.Text = "Overland Flow";
			// 
			// optChFlow
			// 
			this.optChFlow.Location = new System.Drawing.Point(19, 28);
			this.optChFlow.Name = "optChFlow";
			this.optChFlow.Size = new System.Drawing.Size(115, 18);
			this.optChFlow.TabIndex = 0;
			this.optChFlow.Text = "Channel Flow";
			// 
			// FrameChFlow
			// 
			this.FrameChFlow.Controls.Add(this.optNat);
			this.FrameChFlow.Controls.Add(this.optExc);
			this.FrameChFlow.Location = new System.Drawing.Point(346, 9);
			this.FrameChFlow.Name = "FrameChFlow";
			this.FrameChFlow.Size = new System.Drawing.Size(192, 83);
			this.FrameChFlow.TabIndex = 2;
			this.FrameChFlow.TabStop = false;
			this.FrameChFlow.Text = "Channel Flow Conditions";
			// 
			// optNat
			// 
			this.optNat.Location = new System.Drawing.Point(19, 42);
			this.optNat.Name = "optNat";
			this.optNat.Size = new System.Drawing.Size(144, 18);
			this.optNat.TabIndex = 3;
			this.optNat.Text = "Natural Streams";
			// 
			// optExc
			// 
			this.optExc.Location = new System.Drawing.Point(19, 23);
			this.optExc.Name = "optExc";
			this.optExc.Size = new System.Drawing.Size(162, 19);
			this.optExc.TabIndex = 2;
			this.optExc.Text = "Excavated or dredged";
			// 
			// MSFlexCt
			// 
			this.MSFlexCt.Location = new System.Drawing.Point(10, 102);
			this.MSFlexCt.Name = "MSFlexCt";
			this.MSFlexCt.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("MSFlexCt.OcxState")));
			this.MSFlexCt.Size = new System.Drawing.Size(528, 166);
			this.MSFlexCt.TabIndex = 33;
			// 
			// cmdOKn
			// 
			this.cmdOKn.Location = new System.Drawing.Point(320, 280);
			this.cmdOKn.Name = "cmdOKn";
			this.cmdOKn.Size = new System.Drawing.Size(105, 28);
			this.cmdOKn.TabIndex = 34;
			this.cmdOKn.Text = "OK";
			// 
			// cmdCanceln
			// 
			this.cmdCanceln.Location = new System.Drawing.Point(440, 280);
			this.cmdCanceln.Name = "cmdCanceln";
			this.cmdCanceln.Size = new System.Drawing.Size(96, 28);
			this.cmdCanceln.TabIndex = 35;
			this.cmdCanceln.Text = "Cancel";
			// 
			// frmManning
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
			this.ClientSize = new System.Drawing.Size(556, 312);
			this.Controls.Add(this.cmdCanceln);
			this.Controls.Add(this.cmdOKn);
			this.Controls.Add(this.MSFlexCt);
			this.Controls.Add(this.FrameChFlow);
			this.Controls.Add(this.FrameType);
			this.Controls.Add(this.FrameMan);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Name = "frmManning";
			this.Text = "Manning's n";
			this.FrameMan.ResumeLayout(false);
			this.FrameType.ResumeLayout(false);
			this.FrameChFlow.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)this.MSFlexCt).EndInit();
			this.ResumeLayout(false);

		}
		private System.Windows.Forms.TextBox _txtMan;

		internal virtual System.Windows.Forms.TextBox txtMan {
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _txtMan; }
			[System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _txtMan = value; }
		}
		/// <summary>
		/// Reassigning any of these option and button properties moves the Click handler from the
		/// old control to the new one, so it is never attached twice.
		/// </summary>
		private System.Windows.Forms.RadioButton _optChFlow;

		internal virtual System.Windows.Forms.RadioButton optChFlow {
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _optChFlow; }
			[System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				// The same handler instance is taken for both the detach and the attach, which
				// lets the removal match the earlier subscription.
				System.EventHandler handler = this.optChFlow_Click;
				if (_optChFlow != null) {
					_optChFlow.Click -= handler;
				}
				_optChFlow = value;
				if (_optChFlow != null) {
					_optChFlow.Click += handler;
				}
			}
		}
		private System.Windows.Forms.RadioButton _optOvFlow;

		internal virtual System.Windows.Forms.RadioButton optOvFlow {
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _optOvFlow; }
			[System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				System.EventHandler handler = this.optOvFlow_Click;
				if (_optOvFlow != null) {
					_optOvFlow.Click -= handler;
				}
				_optOvFlow = value;
				if (_optOvFlow != null) {
					_optOvFlow.Click += handler;
				}
			}
		}
		private System.Windows.Forms.RadioButton _optNat;

		internal virtual System.Windows.Forms.RadioButton optNat {
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _optNat; }
			[System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				System.EventHandler handler = this.optNat_Click;
				if (_optNat != null) {
					_optNat.Click -= handler;
				}
				_optNat = value;
				if (_optNat != null) {
					_optNat.Click += handler;
				}
			}
		}
		private System.Windows.Forms.RadioButton _optExc;

		internal virtual System.Windows.Forms.RadioButton optExc {
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _optExc; }
			[System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				System.EventHandler handler = this.optExc_Click;
				if (_optExc != null) {
					_optExc.Click -= handler;
				}
				_optExc = value;
				if (_optExc != null) {
					_optExc.Click += handler;
				}
			}
		}
		/// <summary>
		/// The grid exposes its click as ClickEvent rather than Click, which is why this setter
		/// wires a different event from the radio buttons.
		/// </summary>
		private AxMSFlexGridLib.AxMSFlexGrid _MSFlexCt;

		internal virtual AxMSFlexGridLib.AxMSFlexGrid MSFlexCt {
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _MSFlexCt; }
			[System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				// MSFlexCt_ClickEvent copies the clicked value into txtMan, so the handler must
				// stay attached whenever the grid is replaced.
				System.EventHandler handler = this.MSFlexCt_ClickEvent;
				if ((_MSFlexCt != null)) {
					_MSFlexCt.ClickEvent -= handler;
				}
				_MSFlexCt = value;
				if ((_MSFlexCt != null)) {
					_MSFlexCt.ClickEvent += handler;
				}
			}
		}
		private System.Windows.Forms.Button _cmdOKn;

		internal virtual System.Windows.Forms.Button cmdOKn {
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _cmdOKn; }
			[System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				System.EventHandler handler = this.cmdOKn_Click;
				if (_cmdOKn != null) {
					_cmdOKn.Click -= handler;
				}
				_cmdOKn = value;
				if (_cmdOKn != null) {
					_cmdOKn.Click += handler;
				}
			}
		}
		private System.Windows.Forms.Button _cmdCanceln;

		internal virtual System.Windows.Forms.Button cmdCanceln {
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _cmdCanceln; }
			[System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				System.EventHandler handler = this.cmdCanceln_Click;
				if (_cmdCanceln != null) {
					_cmdCanceln.Click -= handler;
				}
				_cmdCanceln = value;
				if (_cmdCanceln != null) {
					_cmdCanceln.Click += handler;
				}
			}
		}
		/// <summary>
		/// The group boxes carry no handlers; their setters only store the control.
		/// </summary>
		private System.Windows.Forms.GroupBox _FrameMan;

		internal virtual System.Windows.Forms.GroupBox FrameMan {
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _FrameMan; }
			[System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _FrameMan = value; }
		}
		private System.Windows.Forms.GroupBox _FrameType;

		internal virtual System.Windows.Forms.GroupBox FrameType {
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _FrameType; }
			[System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _FrameType = value; }
		}
		/// <summary>
		/// FrameChFlow is shown or hidden by the Type options, so its options only apply to channel
		/// flow.
		/// </summary>
		private System.Windows.Forms.GroupBox _FrameChFlow;

		internal virtual System.Windows.Forms.GroupBox FrameChFlow {
			[System.Diagnostics.DebuggerNonUserCode()]
			get { return _FrameChFlow; }
			[System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set { _FrameChFlow = value; }
		}
	}

}
