/*
 * Lets the user choose which SWAT input tables in the project database to bring up to the column
 * layout held in the SWAT2012.mdb default database. Load opens a private connection to that
 * default database and lists each of sixteen known tables found through Module1.cnSwatInput. The
 * update button maps each selected item to its range table and calls CheckTable, which adds
 * missing columns filled with defaults (or, for wgn, drops the table and calls
 * mWriteInputFiles.wgn) and, with the checkbox ticked, recopies the range table into the parameter
 * database. It then copies lidrng, ElevationBandrng and tblOutputVars into the parameter database
 * and creates ElevationBand if it is absent. CheckTable and the update handler depend on Load
 * having opened cnSWAT2012Default, and FormClosing closes it.
 */
using System;
using System.Windows;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace SWAT_InputFileGen
{
    public partial class frmUpdateDatabase : System.Windows.Forms.Form
    {

        #region private members
        /// <summary>
        /// Connection to the SWAT2012.mdb default database: it is assigned and opened in Load, read
        /// as the source of range tables by CheckTable and by the copy queries in cmdUpdate_Click,
        /// and closed in FormClosing.
        /// </summary>
        private OleDb.OleDbConnection cnSWAT2012Default;
        
        /// <summary>
        /// Closes the default-database connection that Load opened; the shared Module1 connections
        /// are left as they are.
        /// </summary>
        private void frmUpdateDatabase_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            cnSWAT2012Default.Close();
        }

        /// <summary>
        /// Opens the default database, then adds each known table that exists in the project
        /// database to lstTables, so the user can only pick tables that are present.
        /// </summary>
        private void frmUpdateDatabase_Load(object sender, System.EventArgs e)
        {

            // Jet 4.0 provider; the file is always SWAT2012.mdb under
            // Module1.strSWATAppPath\Databases, whatever project is open.
            cnSWAT2012Default = new OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;" + "Data Source=" + Module1.strSWATAppPath + @"\Databases\SWAT2012.mdb");
            cnSWAT2012Default.Open();

            // AccessTableExists2 takes the name by ref, so a local string is reassigned before
            // each probe; the order of the probes is the order of items in the list.
            string strTable = "sol";
            if (mSwatFunctions.AccessTableExists2(ref Module1.cnSwatInput, ref strTable))
            {
                lstTables.Items.Add("sol");
            }
            strTable = "wgn";
            if (mSwatFunctions.AccessTableExists2(ref Module1.cnSwatInput, ref strTable))
            {
                lstTables.Items.Add("wgn");
            }
            strTable = "sub";
            if (mSwatFunctions.AccessTableExists2(ref Module1.cnSwatInput, ref strTable))
            {
                lstTables.Items.Add("sub");
            }
            strTable = "hru";
            if (mSwatFunctions.AccessTableExists2(ref Module1.cnSwatInput, ref strTable))
            {
                lstTables.Items.Add("hru");
            }
            strTable = "rte";
            if (mSwatFunctions.AccessTableExists2(ref Module1.cnSwatInput, ref strTable))
            {
                lstTables.Items.Add("rte");
            }
            strTable = "gw";
            if (mSwatFunctions.AccessTableExists2(ref Module1.cnSwatInput, ref strTable))
            {
                lstTables.Items.Add("gw");
            }
            strTable = "wus";
            if (mSwatFunctions.AccessTableExists2(ref Module1.cnSwatInput, ref strTable))
            {
                lstTables.Items.Add("wus");
            }
            // Management data is probed through the mgt1 table but listed as "mgt";
            // cmdUpdate_Click expands "mgt" into both mgt1 and mgt2.
            strTable = "mgt1";
            if (mSwatFunctions.AccessTableExists2(ref Module1.cnSwatInput, ref strTable))
            {
                lstTables.Items.Add("mgt");
            }
            strTable = "chm";
            if (mSwatFunctions.AccessTableExists2(ref Module1.cnSwatInput, ref strTable))
            {
                lstTables.Items.Add("chm");
            }
            strTable = "pnd";
            if (mSwatFunctions.AccessTableExists2(ref Module1.cnSwatInput, ref strTable))
            {
                lstTables.Items.Add("pnd");
            }
            strTable = "swq";
            if (mSwatFunctions.AccessTableExists2(ref Module1.cnSwatInput, ref strTable))
            {
                lstTables.Items.Add("swq");
            }
            strTable = "bsn";
            if (mSwatFunctions.AccessTableExists2(ref Module1.cnSwatInput, ref strTable))
            {
                lstTables.Items.Add("bsn");
            }
            strTable = "wwq";
            if (mSwatFunctions.AccessTableExists2(ref Module1.cnSwatInput, ref strTable))
            {
                lstTables.Items.Add("wwq");
            }
            strTable = "res";
            if (mSwatFunctions.AccessTableExists2(ref Module1.cnSwatInput, ref strTable))
            {
                lstTables.Items.Add("res");
            }
            strTable = "sep";
            if (mSwatFunctions.AccessTableExists2(ref Module1.cnSwatInput, ref strTable))
            {
                lstTables.Items.Add("sep");
            }
            strTable = "ops";
            if (mSwatFunctions.AccessTableExists2(ref Module1.cnSwatInput, ref strTable))
            {
                lstTables.Items.Add("ops");
            }

        }

        /// <summary>
        /// Compares the project table strValTable with the variable list in strRangeTable from the
        /// default database. Both names are joined into the SQL text as they are, so they must be
        /// plain table names.
        /// </summary>
        private void CheckTable(string strValTable, ref string strRangeTable)
        {
            OleDb.OleDbDataAdapter ad;
            OleDb.OleDbCommand cmd = new OleDb.OleDbCommand("SELECT * FROM " + strRangeTable + ";", cnSWAT2012Default);
            cmd.CommandTimeout = 30;
            ad = new OleDb.OleDbDataAdapter();
            ad.SelectCommand = cmd;
            System.Collections.DictionaryEntry de;
            var rstRange = new System.Data.DataTable();
            // rstRange gets one row per variable; the CRNAME, REPEAT_VAR, FORMAT and Default
            // columns are read from these rows below.
            ad.Fill(rstRange);

            cmd = new OleDb.OleDbCommand("SELECT * FROM " + strValTable + ";", Module1.cnSwatInput);
            cmd.CommandTimeout = 30;
            ad = new OleDb.OleDbDataAdapter();
            ad.SelectCommand = cmd;
            System.Data.DataTable rstVal = new System.Data.DataTable();
            // The whole project table is loaded, but only its column set is used, to decide which
            // columns are missing.
            ad.Fill(rstVal);

            // ht maps each missing column name to the range row that describes it. Hashtable.Add
            // throws on a duplicate key, so two range rows producing the same name raise an
            // exception that reaches the handler in cmdUpdate_Click.
            System.Collections.Hashtable ht = new System.Collections.Hashtable();

            int i = 0;
            // The weather generator table is not patched column by column; the comparison is
            // case-sensitive, so only the exact name "wgn" takes this branch.
            if (string.Compare(strValTable, "wgn", false) == 0)
            {
                // Only a wgn table that has a PR_W1_1 column is acted on: it is dropped from the
                // project database and mWriteInputFiles.wgn() is called. A wgn table without that
                // column is left unchanged here.
                if (rstVal.Columns.Contains("PR_W1_1"))
                {
                    string strTableName = "wgn";
                    if (mSwatFunctions.AccessTableExists2(ref Module1.cnSwatInput, ref strTableName))
                    {
                        string strSQL = "DROP TABLE wgn;";
                        cmd = new OleDb.OleDbCommand(strSQL, Module1.cnSwatInput);
                        cmd.CommandTimeout = 30;
                        cmd.ExecuteNonQuery();
                    }
                    // The range table is replaced only when the parameter database is a different
                    // file from the default one; if they were the same file, the DROP would delete
                    // the table the following SELECT INTO reads from.
                    if (!(string.Compare(Module1.strSWATAppPath + @"\Databases\SWAT2012.mdb", Module1.m_wsnSwatGDB, false) == 0))
                    {
                        if (Module1.cnSwatParam.State == System.Data.ConnectionState.Closed)
                        {
                            Module1.cnSwatParam.Open();
                        }
                        string strSQL = "DROP TABLE " + strRangeTable + ";";
                        cmd = new OleDb.OleDbCommand(strSQL, Module1.cnSwatParam);
                        cmd.CommandTimeout = 30;
                        cmd.ExecuteNonQuery();
                        // SELECT INTO ... IN runs on the default-database connection and writes a
                        // new table into the file named by m_wsnSwatGDB, so the DROP before it is
                        // needed to free the name.
                        strSQL = "SELECT * INTO " + strRangeTable + " IN '" + Module1.m_wsnSwatGDB + "' FROM " + strRangeTable + ";";
                        cmd = new OleDb.OleDbCommand(strSQL, cnSWAT2012Default);
                        cmd.CommandTimeout = 30;
                        cmd.ExecuteNonQuery();

                    }
                    mWriteInputFiles.wgn();
                }
            }
            else
            {
                // Each range row names a variable in CRNAME, with square brackets removed to form
                // the column name to look for. For example, CRNAME "[X]" with REPEAT_VAR 1 checks
                // column X, while "X" with REPEAT_VAR 3 checks X1, X2 and X3.
                for (i = 0; i <= rstRange.Rows.Count - 1; i++)
                {
                    string strVarName = System.Convert.ToString(rstRange.Rows[i]["CRNAME"]);
                    strVarName = Strings.Replace(strVarName, "[", "", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
                    strVarName = Strings.Replace(strVarName, "]", "", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
                    // Uses Visual Basic object equality, so a REPEAT_VAR stored as 1 in any
                    // numeric type counts as a single, unsuffixed column.
                    if (Microsoft.VisualBasic.CompilerServices.Operators.ConditionalCompareObjectEqual(rstRange.Rows[i]["REPEAT_VAR"], 1, false))
                    {
                        if (!rstVal.Columns.Contains(strVarName))
                        {
                            // The key keeps the CRNAME text as stored, brackets included, and that
                            // key later becomes the column name in ALTER TABLE.
                            ht.Add(rstRange.Rows[i]["CRNAME"], rstRange.Rows[i]);
                        }
                    }
                    else
                    {
                        int j = 0;
                        // With REPEAT_VAR 0 or negative the inner loop does not run and no column
                        // is added for that variable.
                        int value = (System.Convert.ToInt32(rstRange.Rows[i]["REPEAT_VAR"]));
                        for (j = 1; j <= value; j++)
                        {
                            if (!rstVal.Columns.Contains(strVarName + System.Convert.ToString(j)))
                            {
                                ht.Add(System.Convert.ToString(rstRange.Rows[i]["CRNAME"]) + System.Convert.ToString(j), rstRange.Rows[i]);
                            }
                        }
                    }
                }
                // Only the column set was needed, so the project rows are released before the
                // ALTER statements run.
                rstVal = null;
                if (ht.Count > 0)
                {
                    foreach (System.Collections.DictionaryEntry de_loopVariable in ht)
                    {
                        de = default(System.Collections.DictionaryEntry);
                        de = de_loopVariable;
                        string strVar = System.Convert.ToString(de.Key);
                        string strType = System.Convert.ToString(((System.Data.DataRow)de.Value)["FORMAT"]);
                        // The FORMAT text of the range row is used verbatim as the Jet column type
                        // in the new column definition.
                        string strSQL = "ALTER TABLE " + strValTable + " ADD COLUMN " + strVar + " " + strType + ";";
                        cmd = new OleDb.OleDbCommand(strSQL, Module1.cnSwatInput);
                        cmd.CommandTimeout = 30;
                        cmd.ExecuteNonQuery();

                        // Takes the range row recorded for this column key, so a repeated
                        // variable (key "X3") uses the row of its base CRNAME "X".
                        double Default = Convert.ToDouble(((System.Data.DataRow)de.Value)["Default"]);

                        // The column type decides how the default is written. For INTEGER the
                        // value is floored with Conversion.Int, so 2.7 gives 2 and -2.5 gives -3.
                        // For TEXT columns the value is an empty string. For any other type the
                        // double is written. Default is converted before this choice, so a
                        // non-numeric Default throws even for a text column.
                        if (string.Compare(strType, "INTEGER", false) == 0)
                        {
                            // Math.Round only turns the already-floored value into a whole double;
                            // Convert.ToInt32 throws OverflowException if it is outside the int
                            // range.
                            int iDefault = Convert.ToInt32(Math.Round(Conversion.Int(Default)));
                            // The UPDATE has no WHERE clause, so every existing row receives the
                            // default in the new column.
                            strSQL = "UPDATE " + strValTable + " SET " + strVar + " = " + Convert.ToString(iDefault) + ";";
                            cmd = new OleDb.OleDbCommand(strSQL, Module1.cnSwatInput);
                            cmd.CommandTimeout = 30;
                            cmd.ExecuteNonQuery();
                        }
                        else if (string.Compare(Strings.Left(strType, 4), "TEXT", false) == 0)
                        {
                            strSQL = "UPDATE " + strValTable + " SET " + strVar + " = '';";
                            cmd = new OleDb.OleDbCommand(strSQL, Module1.cnSwatInput);
                            cmd.CommandTimeout = 30;
                            cmd.ExecuteNonQuery();
                        }
                        else
                        {
                            // The default is written with the invariant culture so the SQL
                            // always uses a dot as decimal separator.
                            strSQL = "UPDATE " + strValTable + " SET " + strVar + " = " + Convert.ToString(Default, System.Globalization.CultureInfo.InvariantCulture) + ";";
                            cmd = new OleDb.OleDbCommand(strSQL, Module1.cnSwatInput);
                            cmd.CommandTimeout = 30;
                            cmd.ExecuteNonQuery();
                        }
                    }
                }
            }

            // The checkbox is ticked by default. It refreshes the range table for any table, so a
            // wgn update with the box ticked drops and recopies the range table a second time.
            if (chkRangeTables.Checked)
            {
                // The same same-file guard as above keeps the copy from dropping the source table
                // when the parameter database is SWAT2012.mdb itself.
                if (!(string.Compare(Module1.strSWATAppPath + @"\Databases\SWAT2012.mdb", Module1.m_wsnSwatGDB) == 0))
                {
                    if (Module1.cnSwatParam.State == System.Data.ConnectionState.Closed)
                    {
                        Module1.cnSwatParam.Open();
                    }
                    string strSQL = "DROP TABLE " + strRangeTable + ";";
                    cmd = new OleDb.OleDbCommand(strSQL, Module1.cnSwatParam);
                    cmd.CommandTimeout = 30;
                    cmd.ExecuteNonQuery();
                    strSQL = "SELECT * INTO " + strRangeTable + " IN '" + Module1.m_wsnSwatGDB + "' FROM " + strRangeTable + ";";
                    cmd = new OleDb.OleDbCommand(strSQL, cnSWAT2012Default);
                    cmd.CommandTimeout = 30;
                    cmd.ExecuteNonQuery();
                }
            }
        }

        #endregion

        #region event handling

        /// <summary>
        /// Runs the update for each selected item and then refreshes a fixed set of support tables.
        /// An exception at any step ends the whole run; changes already executed stay in place,
        /// because no transaction is used.
        /// </summary>
        private void cmdUpdate_Click(object sender, System.EventArgs e)
        {
            OleDb.OleDbCommand cmd;
            // The switch below sets strRangeTable for each of the sixteen names that Load can add,
            // so every list item gets its own range table.
            string strRangeTable = null;
            try
            {
                string strTableName;

                // SelectedItems follows display order. With nothing selected the loop is skipped,
                // but the support-table steps below still run.
                for (int i = 0; i <= (lstTables.SelectedItems.Count - 1); i++)
                {
                    string strTable = System.Convert.ToString(lstTables.SelectedItems[i]);

                    string switchVar = strTable;
                    if (string.Compare(switchVar, "sol", false) == 0)
                    {
                        strRangeTable = "solrng";
                    }
                    else if (string.Compare(switchVar, "wgn", false) == 0)
                    {
                        strRangeTable = "wgnrng";
                    }
                    else if (string.Compare(switchVar, "sub", false) == 0)
                    {
                        strRangeTable = "subrng";
                    }
                    else if (string.Compare(switchVar, "hru", false) == 0)
                    {
                        strRangeTable = "hrurng";
                    }
                    else if (string.Compare(switchVar, "rte", false) == 0)
                    {
                        strRangeTable = "rterng";
                    }
                    else if (string.Compare(switchVar, "gw", false) == 0)
                    {
                        strRangeTable = "gwrng";
                    }
                    else if (string.Compare(switchVar, "wus", false) == 0)
                    {
                        strRangeTable = "wusrng";
                    }
                    else if (string.Compare(switchVar, "mgt", false) == 0)
                    {
                        strRangeTable = "mgt1rng";
                    }
                    else if (string.Compare(switchVar, "chm", false) == 0)
                    {
                        strRangeTable = "chmrng";
                    }
                    else if (string.Compare(switchVar, "pnd", false) == 0)
                    {
                        strRangeTable = "pndrng";
                    }
                    else if (string.Compare(switchVar, "swq", false) == 0)
                    {
                        strRangeTable = "swqrng";
                    }
                    else if (string.Compare(switchVar, "bsn", false) == 0)
                    {
                        strRangeTable = "bsnrng";
                    }
                    else if (string.Compare(switchVar, "wwq", false) == 0)
                    {
                        strRangeTable = "wwqrng";
                    }
                    else if (string.Compare(switchVar, "res", false) == 0)
                    {
                        strRangeTable = "resrng";
                    }
                    else if (string.Compare(switchVar, "sep", false) == 0)
                    {
                        strRangeTable = "seprng";
                    }
                    else if (string.Compare(switchVar, "ops", false) == 0)
                    {
                        strRangeTable = "opsrng";
                    }

                    // mgt is split over mgt1 and mgt2, each checked against its own range table;
                    // the mgt1rng name chosen above is not used on this path.
                    if (string.Compare(strTable, "mgt", false) == 0)
                    {
                        // Each half of the management data is checked against its own range table;
                        // the name is passed through a local because CheckTable takes it by ref.
                        strTableName = "mgt1rng";
                        CheckTable("mgt1", ref strTableName);
                        strTableName = "mgt2rng";
                        CheckTable("mgt2", ref strTableName);
                    }
                    else
                    {
                        // The range table name for this item comes from the switch above.
                        CheckTable(strTable, ref strRangeTable);
                    }
                }
                // CheckTable may have opened cnSwatParam or left it closed, so it is opened before
                // the table is probed through it.
                if (Module1.cnSwatParam.State == System.Data.ConnectionState.Closed)
                {
                    Module1.cnSwatParam.Open();
                }
                strTableName = "lidrng";
                // lidrng is only copied when it is absent, so an existing copy in the parameter
                // database is never replaced.
                if (!(mSwatFunctions.AccessTableExists2(ref Module1.cnSwatParam, ref strTableName)))
                {
                    strRangeTable = "lidrng";
                    string strSQL = "SELECT * INTO " + strRangeTable + " IN '" + Module1.m_wsnSwatGDB + "' FROM " + strRangeTable + ";";
                    cmd = new OleDb.OleDbCommand(strSQL, cnSWAT2012Default);
                    cmd.CommandTimeout = 30;
                    cmd.ExecuteNonQuery();
                }
                if (Module1.cnSwatParam.State == System.Data.ConnectionState.Closed)
                {
                    Module1.cnSwatParam.Open();
                }
                strTableName = "ElevationBandrng";
                if (!(mSwatFunctions.AccessTableExists2(ref Module1.cnSwatParam, ref strTableName)))
                {
                    strRangeTable = "ElevationBandrng";
                    string strSQL = "SELECT * INTO " + strRangeTable + " IN '" + Module1.m_wsnSwatGDB + "' FROM " + strRangeTable + ";";
                    cmd = new OleDb.OleDbCommand(strSQL, cnSWAT2012Default);
                    cmd.CommandTimeout = 30;
                    cmd.ExecuteNonQuery();
                }
                strTableName = "ElevationBand";
                // ElevationBand is created in the project database from the structure of
                // ElevationBandrng, which the step before has made sure exists.
                if (!(mSwatFunctions.AccessTableExists2(ref Module1.cnSwatInput, ref strTableName)))
                {
                    mWriteInputFiles.CreateTableStructure("ElevationBandrng", "ElevationBand");
                }
                if (Module1.cnSwatParam.State == System.Data.ConnectionState.Closed)
                {
                    Module1.cnSwatParam.Open();
                }
                // Unlike lidrng, tblOutputVars is always replaced: it is dropped when present and
                // then copied again from the default database.
                strTableName = "tblOutputVars";
                if (mSwatFunctions.AccessTableExists2(ref Module1.cnSwatParam, ref strTableName))
                {
                    string strSQL = "DROP TABLE tblOutputVars;";
                    cmd = new OleDb.OleDbCommand(strSQL, Module1.cnSwatParam);
                    cmd.CommandTimeout = 30;
                    cmd.ExecuteNonQuery();
                }
                {
                    string strSQL = "SELECT * INTO tblOutputVars IN '" + Module1.m_wsnSwatGDB + "' FROM tblOutputVars;";
                    cmd = new OleDb.OleDbCommand(strSQL, cnSWAT2012Default);
                    cmd.CommandTimeout = 30;
                    cmd.ExecuteNonQuery();
                }
                // The shared parameter connection is closed and reopened, so it is open when the
                // handler returns.
                Module1.cnSwatParam.Close();
                Module1.cnSwatParam.Open();

                Interaction.MsgBox("SWAT Project Database Updated!", Microsoft.VisualBasic.MsgBoxStyle.Information, "ArcSWAT");
            }
            catch (System.Exception ex)
            {
                // The exception message is shown in place of the success message, and items after
                // the failing step are not processed.
                Interaction.MsgBox(ex.Message, Microsoft.VisualBasic.MsgBoxStyle.Information, "ArcSWAT");
            }
        }
        #endregion

        #region constructor
        /// <summary>
        /// Load and FormClosing are wired here, while the Click handler for cmdUpdate is attached
        /// by its property setter when InitializeComponent assigns the button.
        /// </summary>
        public frmUpdateDatabase()
        {
            this.FormClosing += new FormClosingEventHandler(frmUpdateDatabase_FormClosing);
            this.Load += new EventHandler(frmUpdateDatabase_Load);
            this.InitializeComponent();
        }
        #endregion




        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
    [System.Diagnostics.DebuggerStepThrough()]
    private void InitializeComponent()
    {
        System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmUpdateDatabase));
        this.Label1 = new System.Windows.Forms.Label();
        this.lstTables = new System.Windows.Forms.ListBox();
        this.cmdUpdate = new System.Windows.Forms.Button();
        this.chkRangeTables = new System.Windows.Forms.CheckBox();
        this.SuspendLayout();
        // 
        // Label1
        // 
        this.Label1.AutoSize = true;
        this.Label1.Location = new System.Drawing.Point(12, 9);
        this.Label1.Name = "Label1";
        this.Label1.Size = new System.Drawing.Size(157, 13);
        this.Label1.TabIndex = 0;
        this.Label1.Text = "Select SWAT Tables to Update";
        // 
        // lstTables
        // 
        this.lstTables.FormattingEnabled = true;
        this.lstTables.Location = new System.Drawing.Point(15, 25);
        this.lstTables.Name = "lstTables";
        this.lstTables.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended;
        this.lstTables.Size = new System.Drawing.Size(77, 212);
        this.lstTables.TabIndex = 1;
        // 
        // cmdUpdate
        // 
        this.cmdUpdate.Location = new System.Drawing.Point(98, 214);
        this.cmdUpdate.Name = "cmdUpdate";
        this.cmdUpdate.Size = new System.Drawing.Size(110, 23);
        this.cmdUpdate.TabIndex = 2;
        this.cmdUpdate.Text = "Update Database";
        this.cmdUpdate.UseVisualStyleBackColor = true;
        // 
        // chkRangeTables
        // 
        this.chkRangeTables.AutoSize = true;
        this.chkRangeTables.Checked = true;
        this.chkRangeTables.CheckState = System.Windows.Forms.CheckState.Checked;
        this.chkRangeTables.Location = new System.Drawing.Point(98, 191);
        this.chkRangeTables.Name = "chkRangeTables";
        this.chkRangeTables.Size = new System.Drawing.Size(166, 17);
        this.chkRangeTables.TabIndex = 3;
        this.chkRangeTables.Text = "Update SWAT Range Tables";
        this.chkRangeTables.UseVisualStyleBackColor = true;
        // 
        // frmUpdateDatabase
        // 
        this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        this.ClientSize = new System.Drawing.Size(267, 255);
        this.Controls.Add(this.chkRangeTables);
        this.Controls.Add(this.cmdUpdate);
        this.Controls.Add(this.lstTables);
        this.Controls.Add(this.Label1);
        this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
        this.Name = "frmUpdateDatabase";
        this.Text = "Update Database";
        this.ResumeLayout(false);
        this.PerformLayout();

    }
    }

}
