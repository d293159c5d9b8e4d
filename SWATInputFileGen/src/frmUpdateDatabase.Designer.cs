using System;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using OleDb;
using SWAT_InputFileGen;


namespace SWAT_InputFileGen
{
    [DesignerGenerated()]
    public partial class frmUpdateDatabase : System.Windows.Forms.Form
    {

        // Form overrides dispose to clean up the component list.
    [DebuggerNonUserCode()]
    protected override void Dispose(bool disposing)
    {
        try
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
        }
        finally
        {
            base.Dispose(disposing);
        }
    }

        // Required by the Windows Form Designer

        private System.ComponentModel.IContainer components;

        internal virtual System.Windows.Forms.Label Label1
        {
            get
            {
                return _Label1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Label1 = value;
            }
        }

        internal virtual System.Windows.Forms.ListBox lstTables
        {
            get
            {
                return _lstTables;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lstTables = value;
            }
        }

        internal virtual System.Windows.Forms.Button cmdUpdate
        {
            get
            {
                return _cmdUpdate;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                System.EventHandler EventHandler = new System.EventHandler(cmdUpdate_Click);

                // Remove and save value for cmdUpdate.Click 
                if (_cmdUpdate != null)
                {
                    _cmdUpdate.Click -= EventHandler;
                }

                _cmdUpdate = value;

                // Add and save value for cmdUpdate.Click 
                if (_cmdUpdate != null)
                {
                    _cmdUpdate.Click += EventHandler;
                }
            }
        }

        internal virtual System.Windows.Forms.CheckBox chkRangeTables
        {
            get
            {
                return _chkRangeTables;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _chkRangeTables = value;
            }
        }


        [AccessedThroughProperty("Label1")]
        private System.Windows.Forms.Label _Label1;

        [AccessedThroughProperty("lstTables")]
        private System.Windows.Forms.ListBox _lstTables;

        [AccessedThroughProperty("cmdUpdate")]
        private System.Windows.Forms.Button _cmdUpdate;

        [AccessedThroughProperty("chkRangeTables")]
        private System.Windows.Forms.CheckBox _chkRangeTables;
    }
}
