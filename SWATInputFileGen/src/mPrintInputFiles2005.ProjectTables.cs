using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using Microsoft.VisualBasic;
using OleDb;

namespace SWAT_InputFileGen
{
    /// <summary>
    /// The model's text input files written from the project tables: one file per subbasin
    /// (<sub>0000.ext), per HRU (<sub><hru>.ext) or per watershed, each a title line and then one
    /// line per column of the row, the value and then the column's name. Repeated columns (SOL_Z1,
    /// SOL_Z2, …) of the layered and monthly files go on one line, 12 characters per value.
    /// Not a VB module (its init would clash with mWriteInputFiles.init in the commands): VB callers
    /// name it or import it (Imports SWAT_InputFileGen.mPrintInputFiles2005).
    /// </summary>
    public static partial class mPrintInputFiles2005
    {
        // The columns that say which subbasin/HRU a row belongs to: they go in the title line.
        private static readonly string[] sKeys = { "SUBBASIN", "HRU", "LANDUSE", "SOIL", "SLOPE_CD" };
        // The lake water quality variables of the res table (.lwq); the others go to .res.
        private static readonly string[] sLwq = { "IRES1", "IRES2", "PSETLR1", "PSETLR2", "NSETLR1", "NSETLR2", "CHLAR", "SECCIR", "RES_ORGP", "RES_SOLP", "RES_ORGN", "RES_NO3", "RES_NH3", "RES_NO2" };
        // The columns of the ten parameter fields (MGT1I…MGT10I) of each management operation,
        // by operation code, as the model's management file documents them.
        private static readonly string[] sMgtOps = {
            ",,,,,,,,,", "PLANT_ID,,CURYR_MAT,HEAT_UNITS,LAI_INIT,BIO_INIT,HI_TARG,BIO_TARG,CNOP,", ",IRR_SC,,IRR_AMT,IRR_SALT,IRR_EFM,IRR_SQ,,,IRR_NO",
            "FERT_ID,,,FRT_KG,FRT_SURFACE,,,,,", "PEST_ID,,,PST_KG,PST_DEP,,,,,", ",,,CNOP,HI_OVR,FRAC_HARVK,,,,", "TILLAGE_ID,,,CNOP,,,,,,",
            ",,,HARVEFF,HI_OVR,,,,,", ",,,,,,,,,", "GRZ_DAYS,MANURE_ID,,BIO_EAT,BIO_TRMP,MANURE_KG,,,,",
            "WSTRS_ID,IRR_SCA,,AUTO_WSTRS,IRR_EFF,IRR_MX,IRR_ASQ,,,IRR_NOA", "AFERT_ID,NSTRESS,,AUTO_NSTRS,AUTO_NAPP,AUTO_NYR,AUTO_EFF,AFRT_SURFACE,,",
            ",,,SWEEPEFF,FR_CURB,,,,,", "IMP_TRIG,,,,,,,,,", "FERT_DAYS,CFRT_ID,IFRT_FREQ,CFRT_KG,,,,,,", "CPST_ID,PEST_DAYS,IPEST_FREQ,CPST_KG,,,,,,",
            ",,,BURN_FRLB,,,,,,", ",,,,,,,,," };
        // Field widths and decimals of an operation line: month, day, heat units, code, MGT1I…MGT10I.
        private static readonly int[] iMgtWidth = { 2, 2, 8, 2, 4, 3, 2, 12, 6, 11, 4, 6, 5, 6 };
        private static readonly int[] iMgtDec = { -1, -1, 3, -1, -1, -1, -1, 5, 2, 5, 2, 2, 2, -1 };
        // fig.fig command names by code.
        private static readonly string[] sFigCmd = "finish,subbasin,route,routres,transfer,add,rechour,recmon,recyear,save,recday,reccnst,structure,apex,saveconc".Split(',');
        // The watershed files file.cio names, with their names in it.
        private static readonly string[] sCioFiles = { "fig.fig", "FIGFILE", "basins.bsn", "BSNFILE", "basins.wwq", "WWQFILE", "crop.dat", "PLANTDB", "till.dat", "TILLDB", "pest.dat", "PESTDB", "fert.dat", "FERTDB", "urban.dat", "URBANDB", "septwq.dat", "SEPTDB", "*.pcp", "PCPFILE", "*.tmp", "TMPFILE", "*.slr", "SLRFILE", "*.hmd", "RHFILE", "*.wnd", "WNDFILE" };

        /// <summary>A value as the files show it: numbers with a point, whatever the culture.</summary>
        private static string Text(object v)
        {
            if (v == null || v is DBNull) return "";
            if (v is double || v is float || v is decimal) return Convert.ToDouble(v).ToString("0.0#####", CultureInfo.InvariantCulture);
            if (v is DateTime) return ((DateTime)v).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture);
            return Convert.ToString(v, CultureInfo.InvariantCulture).Trim();
        }

        private static object Col(DataRow dr, string sCol)
        {
            return dr.Table.Columns.Contains(sCol) ? dr[sCol] : null;
        }

        /// <summary>The title line: the file kind, the row's keys, the date and the version.</summary>
        private static string Title(string sKind, DataRow dr)
        {
            string strLine = " " + sKind;
            foreach (string sKey in sKeys)
                if (dr != null && dr.Table.Columns.Contains(sKey)) strLine += " " + sKey + ":" + Text(dr[sKey]);
            return strLine + " " + DateTime.Now.ToString("d", CultureInfo.InvariantCulture) + " " + Module1.strArcSWAT_V;
        }

        /// <summary>The 9-digit name of the row's file: its subbasin, and its HRU when bHru (whole
        /// numbers also where the table keeps them as Double, as res does).</summary>
        private static string Fname(DataRow dr, bool bHru)
        {
            return mSwatFunctions.sStringFname(Convert.ToInt64(dr["SUBBASIN"]).ToString(), bHru ? Convert.ToInt64(dr["HRU"]).ToString() : "0");
        }

        /// <summary>One line per column of the row (keys and OID aside) that fTake accepts: the value
        /// right-aligned in 16, then "| NAME". With bLayers, NAME1, NAME2, … go on one line.</summary>
        private static void Vars(List<string> lines, DataRow dr, bool bLayers, Func<string, bool> fTake)
        {
            DataColumnCollection cols = dr.Table.Columns;
            HashSet<string> done = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            foreach (DataColumn col in cols)
            {
                string sName = col.ColumnName;
                if (done.Contains(sName) || sName.ToUpper() == "OID" || sName.ToUpper() == "OBJECTID" || sKeys.Contains(sName.ToUpper()) || (fTake != null && !fTake(sName))) continue;
                string sBase = sName.Substring(0, sName.Length - 1);
                if (bLayers && sName.Length > 1 && sName.EndsWith("1") && cols.Contains(sBase + "2"))
                {
                    string strLine = (" " + sBase).PadRight(26) + ":";
                    for (int J = 1; cols.Contains(sBase + J); J++)
                    {
                        strLine += Text(dr[sBase + J]).PadLeft(12);
                        done.Add(sBase + J);
                    }
                    lines.Add(strLine);
                }
                else lines.Add(Text(dr[col]).PadLeft(16) + "    | " + sName);
            }
        }

        private static void WriteFile(string sFolder, string sFile, List<string> lines)
        {
            File.WriteAllLines((string.IsNullOrEmpty(sFolder) ? Module1.m_wsnTextInOut : sFolder.TrimEnd('\\')) + "\\" + sFile, lines.ToArray());
        }

        /// <summary>Writes one file per row of the table (sFile for a one-row watershed table).</summary>
        private static void PrintRows(DataTable tb, string sExt, bool bHru, bool bLayers, string sFile = null, Func<string, bool> fTake = null)
        {
            try
            {
                foreach (DataRow dr in tb.Rows)
                {
                    List<string> lines = new List<string> { Title("." + sExt + " file", dr) };
                    Vars(lines, dr, bLayers, fTake);
                    WriteFile(null, sFile ?? Fname(dr, bHru) + "." + sExt, lines);
                }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message + ": In writing the ." + sExt + " files", MsgBoxStyle.Information, "ArcSWAT");
            }
        }

        public static void PrintSolFile(DataTable tbSol) { PrintRows(tbSol, "sol", true, true); }
        public static void PrintWgnFile(DataTable tbWgn) { PrintRows(tbWgn, "wgn", false, true); }
        public static void PrintHruFile(DataTable tbHru) { PrintRows(tbHru, "hru", true, false); }
        public static void PrintRteFile(DataTable tbRte) { PrintRows(tbRte, "rte", false, true); }
        public static void PrintGwFile(DataTable tbGw) { PrintRows(tbGw, "gw", true, false); }
        public static void PrintWusFile(DataTable tbWus) { PrintRows(tbWus, "wus", false, true); }
        public static void PrintChmFile(DataTable tbChm) { PrintRows(tbChm, "chm", true, true); }
        public static void PrintPndFile(DataTable tbPnd) { PrintRows(tbPnd, "pnd", false, false); }
        public static void PrintLidFile(DataTable tbLid) { PrintRows(tbLid, "lid", false, false); }
        public static void PrintSwqFile(DataTable tbSwq) { PrintRows(tbSwq, "swq", false, false); }
        public static void PrintSepFile(DataTable tbSep) { PrintRows(tbSep, "sep", true, false); }
        public static void PrintBsnFile(DataTable tbBsn) { PrintRows(tbBsn, "bsn", false, false, "basins.bsn"); }
        public static void PrintWwqFile(DataTable tbWwq) { PrintRows(tbWwq, "wwq", false, false, "basins.wwq"); }
        public static void PrintResFile(DataTable tbRes) { PrintRows(tbRes, "res", false, true, null, s => !IsLwq(s)); }
        public static void PrintLwqFile(DataTable tbRes) { PrintRows(tbRes, "lwq", false, false, null, IsLwq); }

        private static bool IsLwq(string sName)
        {
            sName = sName.ToUpper();
            return sLwq.Contains(sName) || sName.StartsWith("LKPST") || sName.StartsWith("LKSPST");
        }

        private static bool HasRows(DataTable tb, object sub, object hru)
        {
            return tb != null && tb.Rows.Cast<DataRow>().Any(r => Text(r["SUBBASIN"]) == Text(sub) && Text(r["HRU"]) == Text(hru));
        }

        /// <summary>Writes the .sub files: the row's variables, the subbasin's weather generator, pond
        /// and water use file names, then one line per HRU (HRUTOT of the row, else the HRUs of the
        /// ops and sep tables) naming its .hru .mgt .sol .chm .gw files and its .ops/.sep where those
        /// tables have rows for it.</summary>
        public static void PrintSubFile(DataTable tbSub, DataTable tbOps, DataTable tbSep)
        {
            try
            {
                foreach (DataRow dr in tbSub.Rows)
                {
                    string sSub = Fname(dr, false);
                    List<string> lines = new List<string> { Title(".sub file", dr) };
                    Vars(lines, dr, true, null);
                    foreach (string sExt in new[] { "wgn", "pnd", "wus" })
                        lines.Add((sSub + "." + sExt).PadLeft(16) + "    | " + sExt.ToUpper() + "FILE");
                    int iHrus = dr.Table.Columns.Contains("HRUTOT") ? Convert.ToInt32(dr["HRUTOT"]) : new[] { tbOps, tbSep }.Where(t => t != null)
                        .SelectMany(t => t.Rows.Cast<DataRow>()).Where(r => Text(r["SUBBASIN"]) == Text(dr["SUBBASIN"])).Select(r => Convert.ToInt32(r["HRU"])).DefaultIfEmpty(0).Max();
                    for (int h = 1; h <= iHrus; h++)
                    {
                        string f = mSwatFunctions.sStringFname(Text(dr["SUBBASIN"]), h.ToString());
                        string strLine = "";
                        foreach (string sExt in new[] { ".hru", ".mgt", ".sol", ".chm", ".gw" })
                            strLine += (f + sExt).PadRight(13);
                        strLine += (HasRows(tbOps, dr["SUBBASIN"], h) ? f + ".ops" : "").PadRight(13) + (HasRows(tbSep, dr["SUBBASIN"], h) ? f + ".sep" : "");
                        lines.Add(strLine.TrimEnd());
                    }
                    WriteFile(null, sSub + ".sub", lines);
                }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message + ": In PrintSubFile", MsgBoxStyle.Information, "ArcSWAT");
            }
        }

        /// <summary>One operation line: the fixed fields, each right-aligned in its width.</summary>
        private static string OpLine(object[] values, int[] widths, int[] decs)
        {
            string strLine = "";
            for (int I = 0; I < values.Length; I++)
            {
                object v = values[I];
                string s = v == null || v is DBNull ? "" : decs[I] >= 0 ? Convert.ToDouble(v).ToString("F" + decs[I], CultureInfo.InvariantCulture) : Convert.ToInt64(Convert.ToDouble(v)).ToString();
                strLine += (I == 13 ? "" : " ") + s.PadLeft(widths[I]);
            }
            return strLine.TrimEnd();
        }

        /// <summary>Writes the .mgt files: the mgt1 row's variables, then its HRU's mgt2 operations,
        /// year by year (the given order kept within a year), each year closed by a skip (17) line.</summary>
        public static void PrintMGTFile(DataTable tbMgt1, DataTable tbMgt2)
        {
            try
            {
                foreach (DataRow dr in tbMgt1.Rows)
                {
                    List<string> lines = new List<string> { Title(".mgt file", dr) };
                    Vars(lines, dr, false, null);
                    lines.Add("Operation Schedule:");
                    var years = tbMgt2.Rows.Cast<DataRow>().Where(r => Text(r["SUBBASIN"]) == Text(dr["SUBBASIN"]) && Text(r["HRU"]) == Text(dr["HRU"]))
                        .GroupBy(r => Convert.ToInt32(Col(r, "YEAR") ?? 1)).OrderBy(g => g.Key);
                    foreach (var year in years)
                    {
                        foreach (DataRow op in year)
                        {
                            int iOp = Convert.ToInt32(op["MGT_OP"]);
                            string[] sFields = (iOp < sMgtOps.Length ? sMgtOps[iOp] : sMgtOps[0]).Split(',');
                            object[] values = new object[] { Col(op, "MONTH"), Col(op, "DAY"), Col(op, "HUSC"), iOp }.Concat(sFields.Select(s => s == "" ? null : Col(op, s))).ToArray();
                            lines.Add(OpLine(values, iMgtWidth, iMgtDec));
                        }
                        if (Convert.ToInt32(year.Last()["MGT_OP"]) != 17) lines.Add(new string(' ', 16) + "17");
                    }
                    WriteFile(null, Fname(dr, true) + ".mgt", lines);
                }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message + ": In PrintMGTFile", MsgBoxStyle.Information, "ArcSWAT");
            }
        }

        /// <summary>Writes an .ops file for each HRU of tbHru that has scheduled operations: the title
        /// from the HRU's row, then one line per ops row in the given order: month, day, year, code,
        /// then the row's other values.</summary>
        public static void PrintOpsFile(DataTable tbHru, DataTable tbOps)
        {
            string[] sFixed = { "MONTH", "DAY", "IYEAR", "MGT_OP" };
            try
            {
                foreach (DataRow dr in tbHru.Rows)
                {
                    if (!HasRows(tbOps, dr["SUBBASIN"], dr["HRU"])) continue;
                    List<string> lines = new List<string> { Title(".ops file", dr) };
                    foreach (DataRow op in tbOps.Rows.Cast<DataRow>().Where(r => Text(r["SUBBASIN"]) == Text(dr["SUBBASIN"]) && Text(r["HRU"]) == Text(dr["HRU"])))
                    {
                        string strLine = OpLine(sFixed.Select(s => Col(op, s)).ToArray(), new[] { 2, 2, 4, 2 }, new[] { -1, -1, -1, -1 });
                        foreach (DataColumn col in tbOps.Columns)
                            if (!sFixed.Contains(col.ColumnName.ToUpper()) && !sKeys.Contains(col.ColumnName.ToUpper()) && col.ColumnName.ToUpper() != "OID")
                                strLine += " " + Text(op[col]).PadLeft(11);
                        lines.Add(strLine);
                    }
                    WriteFile(null, Fname(dr, true) + ".ops", lines);
                }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message + ": In PrintOpsFile", MsgBoxStyle.Information, "ArcSWAT");
            }
        }

        /// <summary>Writes file.cio into strFolder (TxtInOut when empty): the cio row's period and
        /// options, then the watershed files found there (fig.fig, basins.bsn, the databases, the
        /// weather files) with their names.</summary>
        public static void PrintCioFile(DataTable tbCio, string strFolder = "", string strTitle = "")
        {
            try
            {
                string sFolder = string.IsNullOrEmpty(strFolder) ? Module1.m_wsnTextInOut : strFolder.TrimEnd('\\');
                List<string> lines = new List<string> { Title("file.cio " + strTitle, null) };
                foreach (DataRow dr in tbCio.Rows)
                    Vars(lines, dr, false, null);
                for (int I = 0; I < sCioFiles.Length; I += 2)
                    foreach (string sFile in Directory.GetFiles(sFolder, sCioFiles[I]).Select(Path.GetFileName).OrderBy(s => s))
                        lines.Add(sFile.PadLeft(16) + "    | " + sCioFiles[I + 1]);
                WriteFile(sFolder, "file.cio", lines);
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message + ": In PrintCioFile", MsgBoxStyle.Information, "ArcSWAT");
            }
        }

        /// <summary>Writes fig.fig, the watershed configuration: one command per row (ICODE, IHOUT,
        /// INUM1, INUM2, INUM3, … as the table has them; the name by ICODE in columns 1–10, the numbers
        /// in 6 columns each, the code in 15–16), its files on the next line (a subbasin's .sub, a
        /// reach's .rte/.swq, a reservoir's .res/.lwq, or the row's FILES), then "finish".</summary>
        public static void PrintFigFile(DataTable tbFig)
        {
            try
            {
                List<string> lines = new List<string>();
                foreach (DataRow dr in tbFig.Rows)
                {
                    int iCode = Convert.ToInt32(dr["ICODE"]);
                    string strLine = sFigCmd[iCode].PadRight(10);
                    foreach (string sCol in new[] { "ICODE", "IHOUT", "INUM1", "INUM2", "INUM3", "INUM4" })
                        if (Col(dr, sCol) != null && !(dr[sCol] is DBNull)) strLine += Text(dr[sCol]).PadLeft(6);
                    lines.Add(strLine);
                    string f = iCode <= 3 ? mSwatFunctions.sStringFname(Text(dr["INUM1"])) : "";
                    string sFiles = Text(Col(dr, "FILES"));
                    if (sFiles == "") sFiles = iCode == 1 ? f + ".sub" : iCode == 2 ? f + ".rte" + f + ".swq" : iCode == 3 ? f + ".res" + f + ".lwq" : "";
                    if (sFiles != "") lines.Add(new string(' ', 10) + sFiles);
                }
                lines.Add("finish".PadRight(10) + "0".PadLeft(6));
                WriteFile(null, "fig.fig", lines);
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message + ": In PrintFigFile", MsgBoxStyle.Information, "ArcSWAT");
            }
        }

        /// <summary>The rows of a project table of records (measured outflows, point source loads)
        /// dated from dtStart to dtEnd (all rows when it has no DATE column), one line each.</summary>
        private static void Records(List<string> lines, OleDbConnection cn, string sTable, DateTime dtStart, DateTime dtEnd)
        {
            if (sTable == "" || !mSwatFunctions.AccessTableExists2(ref cn, ref sTable)) return;
            DataTable tb = new DataTable();
            new OleDbDataAdapter(new OleDbCommand("SELECT * FROM [" + sTable + "];", cn)).Fill(tb);
            foreach (DataRow dr in tb.Rows)
            {
                if (tb.Columns.Contains("DATE") && !(dr["DATE"] is DBNull) && (Convert.ToDateTime(dr["DATE"]) < dtStart || Convert.ToDateTime(dr["DATE"]) > dtEnd)) continue;
                lines.Add(string.Concat(tb.Columns.Cast<DataColumn>().Where(c => c.ColumnName.ToUpper() != "OID").Select(c => Text(dr[c]).PadLeft(12))));
            }
        }

        /// <summary>Writes the measured outflow files the res rows name (RESDAYO, RESMONO) from the
        /// project tables of those names (without extension), dtStart to dtEnd.</summary>
        public static void WriteRES(DateTime dtStart, DateTime dtEnd, OleDbConnection cn)
        {
            try
            {
                DataTable tbRes = new DataTable();
                new OleDbDataAdapter(new OleDbCommand("SELECT * FROM res;", cn)).Fill(tbRes);
                foreach (DataRow dr in tbRes.Rows)
                    foreach (string sCol in new[] { "RESDAYO", "RESMONO" })
                    {
                        string sFile = Text(Col(dr, sCol));
                        if (sFile == "") continue;
                        List<string> lines = new List<string> { Title(sFile, dr) };
                        Records(lines, cn, Path.GetFileNameWithoutExtension(sFile), dtStart, dtEnd);
                        WriteFile(null, sFile, lines);
                    }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message + ": In WriteRES", MsgBoxStyle.Information, "ArcSWAT");
            }
        }

        /// <summary>One point source file, <subbasin><p|i|r>.dat (by the table pp, ppi, ppr): the
        /// row's values, then for a daily (TYPE 10), monthly (7) or yearly (8) record the rows of the
        /// table its Dailyrec/Monthlyrec/Annualrec names.</summary>
        private static void PrintPp(DataRow dr, string strType, OleDbConnection cn, DateTime dtStart, DateTime dtEnd)
        {
            string sFile = PpFile(dr, strType);
            List<string> lines = new List<string> { Title(sFile, dr) };
            Vars(lines, dr, false, null);
            int iType = Convert.ToInt32(Col(dr, "TYPE") ?? 11);
            string sRec = iType == 10 ? "Dailyrec" : iType == 7 ? "Monthlyrec" : iType == 8 ? "Annualrec" : "";
            if (sRec != "") Records(lines, cn, Text(Col(dr, sRec)), dtStart, dtEnd);
            WriteFile(null, sFile, lines);
        }

        /// <summary>The name of the file of a pp, ppi or ppr row: its subbasin, then p, i or r.</summary>
        public static string PpFile(DataRow dr, string strType)
        {
            return Convert.ToInt32(dr["SUBBASIN"]) + strType.Substring(strType.Length - 1) + ".dat";
        }

        /// <summary>Writes the point source (strType "pp"), inlet ("ppi") or reservoir ("ppr") files
        /// of the project table of that name, when the project has it.</summary>
        public static void WritePP(DateTime dtStart, DateTime dtEnd, string strType, OleDbConnection cn)
        {
            try
            {
                if (!mSwatFunctions.AccessTableExists2(ref cn, ref strType)) return;
                DataTable tb = new DataTable();
                new OleDbDataAdapter(new OleDbCommand("SELECT * FROM " + strType + " ORDER BY SUBBASIN;", cn)).Fill(tb);
                foreach (DataRow dr in tb.Rows)
                    PrintPp(dr, strType, cn, dtStart, dtEnd);
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message + ": In WritePP", MsgBoxStyle.Information, "ArcSWAT");
            }
        }

        /// <summary>Writes the point source file of subbasin ptNum from its row of the project's pp
        /// table (strType "ppi": the inlet's) (the constant loads it was given).</summary>
        public static void PrintPpDatFileDefault(int ptNum, string strType = "pp")
        {
            OleDbConnection cn = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Module1.m_wsnOutGDB);
            try
            {
                cn.Open();
                OleDbCommand cmd = new OleDbCommand("SELECT * FROM " + strType + " WHERE SUBBASIN = ?;", cn);
                cmd.Parameters.AddWithValue("SUBBASIN", ptNum);
                DataTable tb = new DataTable();
                new OleDbDataAdapter(cmd).Fill(tb);
                foreach (DataRow dr in tb.Rows)
                    PrintPp(dr, strType, cn, DateTime.MinValue, DateTime.MaxValue);
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message + ": In PrintPpDatFileDefault", MsgBoxStyle.Information, "ArcSWAT");
            }
            finally
            {
                cn.Close();
            }
        }
    }
}
