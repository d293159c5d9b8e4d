/*
 * Lets the user pick a Manning's n value. On load the form opens the ovnrng table and writes the
 * grid headers. Choosing a flow type or channel condition clears the grid down to its header row,
 * and clicking a value cell copies it into the text box. OK closes the active form and keeps the
 * text; Cancel first resets it to 0.014. The handlers act on Module1.frmManningForm rather than on
 * this instance, so they change only the form stored there.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Windows.Forms;

namespace SWAT_InputFileGen
{
	partial class frmManning : Form
	{
		private ESRI.ArcGIS.Geodatabase.ITable pOvnRng;

		public frmManning()
		{
			this.Load += frmManning_Load;
			this.InitializeComponent();

		}

		private void cmdOKn_Click(object sender, System.EventArgs e)
		{
			Form.ActiveForm.Close();
		}


		private void cmdCanceln_Click(object sender, System.EventArgs e)
		{
			// Resetting the text to the designer default means a caller reading txtMan after
			// Cancel gets 0.014, not the user's edit.
			this.txtMan.Text = Conversions.ToString(0.014);
			Form.ActiveForm.Close();
		}


		private void frmManning_Load(object sender, System.EventArgs e)
		{
			//
			// Now you open the table using the IFeatureWorkspace interface
			//
            ESRI.ArcGIS.Geodatabase.IFeatureWorkspace pFeatureWorkspace;
            pFeatureWorkspace = (ESRI.ArcGIS.Geodatabase.IFeatureWorkspace)mSwatUtil_InputFileGen.openAccessWorkspace(Module1.m_wsnSwatGDB);
            pOvnRng = pFeatureWorkspace.OpenTable("ovnrng");

			//
			// Put column headers in grid
			//
            {
                var grid = MSFlexCt;
                grid.set_TextMatrix(0, 0, "Condition");
                grid.set_TextMatrix(0, 1, "Default");
                grid.set_TextMatrix(0, 2, "Minimum");
                grid.set_TextMatrix(0, 3, "Maximum");
                grid.Row = 0;
                grid.Col = 0;
                grid.RowSel = 0;
                // Spanning row 0 across columns 0 to 3 makes CellFontBold bold the whole header,
                // and the selection is then collapsed to one cell.
                grid.ColSel = 3;
                grid.CellFontBold = true;
                grid.RowSel = 0;
                grid.ColSel = 0;

                // Make column widths based on size of column titles
                grid.set_ColWidth(0, 2800);
                grid.set_ColWidth(1, 980);
                grid.set_ColWidth(2, 980);
                grid.set_ColWidth(3, 980);
            }
		}


		private void optChFlow_Click(object sender, System.EventArgs e)
		{
			Module1.frmManningForm.FrameChFlow.Visible = true;
			// Setting Rows to 1 drops every data row and leaves only the header.
			Module1.frmManningForm.MSFlexCt.Rows = 1;
		}


		private void optExc_Click(object sender, System.EventArgs e)
		{
			Module1.frmManningForm.MSFlexCt.Rows = 1;
		}



		private void optNat_Click(object sender, System.EventArgs e)
		{
			Module1.frmManningForm.MSFlexCt.Rows = 1;
		}



		private void optOvFlow_Click(object sender, System.EventArgs e)
		{
			Module1.frmManningForm.FrameChFlow.Visible = false;
			Module1.frmManningForm.MSFlexCt.Rows = 1;
		}


		private void MSFlexCt_ClickEvent(object sender, System.EventArgs e)
		{
			// Column 0 holds the condition name, so only the default, minimum and maximum cells
			// are copied into the text box.
			if (Module1.frmManningForm.MSFlexCt.Col > 0) {
			Module1.frmManningForm.txtMan.Text = Module1.frmManningForm.MSFlexCt.get_TextMatrix(Module1.frmManningForm.MSFlexCt.Row, Module1.frmManningForm.MSFlexCt.Col);
		}
	}
}
}
