/*
 * Lets the user describe a weather time series through four drop-down choices (regularity, data
 * type, interval and origin) and passes only the interval choice back through Module1. On load it
 * clears Module1.WGTSType and WGTSType1 and fills the lists. Each time the form is activated it
 * reads its own caption to pick the variable names it describes, so the caller must set Text
 * before showing it. Clicking a list only sets the matching cb flag. Pressing OK turns each list's
 * text into its item position, copies the interval position into WGTSType (and into WGTSType1 when
 * a second variable name was set), then closes the form.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ESRI.ArcGIS;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ESRI.ArcGIS.Catalog;
using ESRI.ArcGIS.CatalogUI;
using ESRI.ArcGIS.Carto;
using ESRI.ArcGIS.CartoUI;
using ESRI.ArcGIS.Controls;
using ESRI.ArcGIS.DataSourcesGDB;
using ESRI.ArcGIS.Display;
using ESRI.ArcGIS.Framework;
using ESRI.ArcGIS.Geodatabase;
using ESRI.ArcGIS.Geometry;
using ESRI.ArcGIS.Geoprocessor;
using ESRI.ArcGIS.SystemUI;
using AxAcroPDFLib;
using AxMSFlexGridLib;
using Point = System.Drawing.Point;

namespace SWAT_InputFileGen
{
    public partial class frmTSTypeData: Form
    {
        /// <summary>
        /// Set to "changed" by the matching list's Click handler and reset to empty on load;
        /// nothing in this form reads them back.
        /// </summary>
        private string cb1;
        private string cb2;
        private string cb3;
        private string cb4;
        /// <summary>
        /// Item positions found when OK is pressed; only valCb3 is passed out of the form.
        /// </summary>
        private int valCb1;
        private int valCb2;
        private int valCb3;
        private int valCb4;
        /// <summary>
        /// Variable names picked from the caption in the Activated handler. sVariable1 stays empty
        /// except for "Temperature Data", and that emptiness decides whether WGTSType1 is written.
        /// </summary>
        private string sVariable;
        private string sVariable1;

        private System.ComponentModel.IContainer components;
        internal System.Windows.Forms.Label Label1;
        internal System.Windows.Forms.Label Label2;
        internal System.Windows.Forms.Label Label3;
        internal System.Windows.Forms.Label Label4;
        internal System.Windows.Forms.ComboBox Combo1;
        internal System.Windows.Forms.ComboBox Combo4;
        internal System.Windows.Forms.ComboBox Combo3;
        internal System.Windows.Forms.ComboBox Combo2;
        internal System.Windows.Forms.Button cmdOK;

        public frmTSTypeData()
        {
            // Handlers are hooked up before InitializeComponent so they are in place before the
            // form is first shown. Load fires once, and Activated fires every time the form
            // regains focus.
            Load += new EventHandler(frmTSTypeData_Load);
            Activated += new EventHandler(frmTSTypeData_Activated);
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Rows are placed by Y position, not by control number: Combo1 pairs with "Is Regular" at
        /// 16, Combo2 with "Data Type" at 48, Combo3 with "Interval" at 80 and Combo4 with "Origin"
        /// at 112. Each Text value is the default shown before the lists are filled, so a user who
        /// touches nothing gets True, Instantaneous, 1 Day and Recorded.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(frmTSTypeData));
            Label1 = new Label();
            Label2 = new Label();
            Label3 = new Label();
            Label4 = new Label();
            Combo1 = new ComboBox();
            Combo4 = new ComboBox();
            Combo3 = new ComboBox();
            Combo2 = new ComboBox();
            cmdOK = new Button();
            this.SuspendLayout();
            //
            // Label1
            //
            Label1.Location = new Point(8, 16);
            Label1.Name = "Label1";
            Label1.TabIndex = 0;
            Label1.Text = "Is Regular";
            //
            // Label2
            //
            Label2.Location = new Point(8, 48);
            Label2.Name = "Label2";
            Label2.TabIndex = 1;
            Label2.Text = "Data Type";
            //
            // Label3
            //
            Label3.Location = new Point(8, 112);
            Label3.Name = "Label3";
            Label3.TabIndex = 2;
            Label3.Text = "Origin";
            //
            // Label4
            //
            Label4.Location = new Point(8, 80);
            Label4.Name = "Label4";
            Label4.TabIndex = 3;
            Label4.Text = "Interval";
            //
            // Combo1
            //
            Combo1.Location = new Point(120, 16);
            Combo1.Name = "Combo1";
            Combo1.Size = new Size(128, 21);
            Combo1.TabIndex = 4;
            Combo1.Text = "True";
            Combo1.Click += new EventHandler(Combo1_Click);
            //
            // Combo4
            //
            Combo4.Location = new Point(120, 112);
            Combo4.Name = "Combo4";
            Combo4.Size = new Size(128, 21);
            Combo4.TabIndex = 5;
            Combo4.Text = "Recorded";
            Combo4.Click += new EventHandler(Combo4_Click);
            //
            // Combo3
            //
            Combo3.Location = new Point(120, 80);
            Combo3.Name = "Combo3";
            Combo3.Size = new Size(128, 21);
            Combo3.TabIndex = 6;
            Combo3.Text = "1 Day";
            Combo3.Click += new EventHandler(Combo3_Click);
            //
            // Combo2
            //
            Combo2.Location = new Point(120, 48);
            Combo2.Name = "Combo2";
            Combo2.Size = new Size(128, 21);
            Combo2.TabIndex = 7;
            Combo2.Text = "Instantaneous";
            Combo2.Click += new EventHandler(Combo2_Click);
            //
            // cmdOK
            //
            cmdOK.Location = new Point(88, 144);
            cmdOK.Name = "cmdOK";
            cmdOK.Size = new Size(80, 32);
            cmdOK.TabIndex = 8;
            cmdOK.Text = "OK";
            cmdOK.Click += new EventHandler(cmdOK_Click);
            //
            // frmTSTypeData
            //
            this.AutoScaleBaseSize = new Size(5, 13);
            this.ClientSize = new Size(292, 186);
            this.Controls.Add(cmdOK);
            this.Controls.Add(Combo2);
            this.Controls.Add(Combo3);
            this.Controls.Add(Combo4);
            this.Controls.Add(Combo1);
            this.Controls.Add(Label4);
            this.Controls.Add(Label3);
            this.Controls.Add(Label2);
            this.Controls.Add(Label1);
            this.Icon = (Icon)resources.GetObject("$this.Icon");
            this.Name = "frmTSTypeData";
            this.ResumeLayout(false);
        }

        private void frmTSTypeData_Load(object sender, EventArgs e)
        {
            try
            {
                // Resets both shared codes so a value from an earlier run is not carried over if
                // the user closes the form without pressing OK.
                Module1.WGTSType = 0;
                Module1.WGTSType1 = 0;
                sVariable = "";
                sVariable1 = "";
                cb1="";
                cb2="";
                cb3="";
                cb4="";
                Combo1.Items.Add("True");
                Combo1.Items.Add("False");
                Combo2.Items.Add("Instantaneous");
                Combo2.Items.Add("Cumulative");
                Combo2.Items.Add("Incremental");
                Combo2.Items.Add("Average");
                Combo2.Items.Add("Maximum");
                Combo2.Items.Add("Minimum");
                // Order matters here: OK stores the zero-based position in this list as the type
                // code, so inserting or reordering entries changes every code after that point;
                // for example, "1 Hour" is 9.
                Combo3.Items.Add("1 Minute");
                Combo3.Items.Add("2 Minute");
                Combo3.Items.Add("3 Minute");
                Combo3.Items.Add("4 Minute");
                Combo3.Items.Add("5 Minute");
                Combo3.Items.Add("10 Minute");
                Combo3.Items.Add("15 Minute");
                Combo3.Items.Add("20 Minute");
                Combo3.Items.Add("30 Minute");
                Combo3.Items.Add("1 Hour");
                Combo3.Items.Add("2 Hour");
                Combo3.Items.Add("3 Hour");
                Combo3.Items.Add("4 Hour");
                Combo3.Items.Add("6 Hour");
                Combo3.Items.Add("8 Hour");
                Combo3.Items.Add("12 Hour");
                Combo3.Items.Add("1 Day");
                Combo3.Items.Add("1 Week");
                Combo3.Items.Add("1 Month");
                Combo3.Items.Add("1 Yearly");
                Combo3.Items.Add("Other");
                Combo4.Items.Add("Recorded");
                Combo4.Items.Add("Generated");
            }
            catch (Exception exc)
            {
                // VB-style error handling: the exception is recorded in Err so its number, text
                // and source can be shown, then cleared, and the form stays open.
                ProjectData.SetProjectError(exc);
                Interaction.MsgBox("Error:" + Conversions.ToString(Information.Err().Number) + "-" + Information.Err().Description + "\r\n" + Information.Err().Source, MsgBoxStyle.OkOnly, null);
                ProjectData.ClearProjectError();
            }
        }

        private void frmTSTypeData_Activated(object sender, EventArgs e)
        {
            try
            {
                String sCaption;
                sCaption = this.Text;
            // Compared with binary, case-sensitive matching, so the caption must be exactly one of
            // these strings; any other caption leaves both names as they were.
            if (Operators.CompareString(sCaption, "Precipitation Data", false) == 0)
                {
                    sVariable = "Amount of Precipitation";
                }
                else
                {
                    if (Operators.CompareString(sCaption, "Temperature Data", false) == 0)
                    {
                        sVariable = "Daily Maximum Temperature";
                        sVariable1 = "Daily Minimum Temperature";
                    }
                    else
                    {
                        if (Operators.CompareString(sCaption, "Wind Speed Data", false) == 0)
                        {
                            sVariable = "Daily Average Wind Speed";
                        }
                        else
                        {
                            if (Operators.CompareString(sCaption, "Solar Radiation Data", false) == 0)
                            {
                                sVariable = "Daily Solar Radiation";
                            }
                            else
                            {
                                if (Operators.CompareString(sCaption, "Relative Humidity Data", false) == 0)
                                {
                                    sVariable = "Daily Relative Humidity";
                                }
                            }
                        }
                    }
                }

            }
            catch (Exception exc)
            {
                ProjectData.SetProjectError(exc);
                Interaction.MsgBox("Error in Loading the Form", MsgBoxStyle.OkOnly, null);
                ProjectData.ClearProjectError();
            }
        }

        private void Combo1_Click(object sender, EventArgs e)
        {
            try
            {
                // Only records that the list was clicked; the chosen value is read from Text when
                // OK is pressed.
                cb1 = "changed";
            }
            catch (Exception exc)
            {
                ProjectData.SetProjectError(exc);
                Interaction.MsgBox("Error:" + Conversions.ToString(Information.Err().Number) + "-" + Information.Err().Description + "\r\n" + Information.Err().Source, MsgBoxStyle.OkOnly, null);
                ProjectData.ClearProjectError();
            }
        }

        private void Combo2_Click(object sender, EventArgs e)
        {
            try
            {
                cb2 = "changed";
            }
            catch (Exception exc)
            {
                ProjectData.SetProjectError(exc);
                Interaction.MsgBox("Error:" + Conversions.ToString(Information.Err().Number) + "-" + Information.Err().Description + "\r\n" + Information.Err().Source, MsgBoxStyle.OkOnly, null);
                ProjectData.ClearProjectError();
            }
        }

        private void Combo3_Click(object sender, EventArgs e)
        {
            try
            {
                cb3 = "changed";
            }
            catch (Exception exc)
            {
                ProjectData.SetProjectError(exc);
                Interaction.MsgBox("Error:" + Conversions.ToString(Information.Err().Number) + "-" + Information.Err().Description + "\r\n" + Information.Err().Source, MsgBoxStyle.OkOnly, null);
                ProjectData.ClearProjectError();
            }
        }

        private void Combo4_Click(object sender, EventArgs e)
        {
            try
            {
                cb4 = "changed";
            }
            catch (Exception exc)
            {
                ProjectData.SetProjectError(exc);
                Interaction.MsgBox("Error:" + Conversions.ToString(Information.Err().Number) + "-" + Information.Err().Description + "\r\n" + Information.Err().Source, MsgBoxStyle.OkOnly, null);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Takes the four choices (their places in the lists) and sets the shared type code of the
        /// series: WGTSType is the place of the interval ("1 Day" is 16), for sVariable, and
        /// WGTSType1 the same for sVariable1 (the minimum temperature).
        /// </summary>
        private void cmdOK_Click(object sender, EventArgs e)
        {
            try
            {
                // FindStringExact matches the whole text ignoring case and returns the first
                // matching position, or -1 when typed text matches no item. For example, typing "1
                // day" gives 16, and typing "7 Day" gives -1, which is then stored as is.
                valCb1 = Combo1.FindStringExact(Combo1.Text);
                valCb2 = Combo2.FindStringExact(Combo2.Text);
                valCb3 = Combo3.FindStringExact(Combo3.Text);
                valCb4 = Combo4.FindStringExact(Combo4.Text);
                Module1.WGTSType = valCb3;
                // True only after a "Temperature Data" caption, so the minimum temperature gets
                // the same interval code as the maximum.
                if (sVariable1 != "")
                {
                    Module1.WGTSType1 = valCb3;
                }
                // Closing is skipped if anything above throws, so the user stays on the form after
                // the message.
                this.Close();
            }
            catch (Exception exc)
            {
                ProjectData.SetProjectError(exc);
                Interaction.MsgBox("Error:" + Conversions.ToString(Information.Err().Number) + "-" + Information.Err().Description + "\r\n" + Information.Err().Source, MsgBoxStyle.OkOnly, null);
                ProjectData.ClearProjectError();
            }
        }
    }
}
