using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using ESRI.ArcGIS.Framework;
using Microsoft.VisualBasic;
using OleDb;

namespace SWAT_InputFileGen
{
	/// <summary>
	/// The table writers the commands and frmUpdateDatabase call. Each builds its project table from
	/// its range table of the SWAT parameter database (CreateTableStructure), one row per subbasin,
	/// HRU or reach, each column filled from the project's data where the writer has it (hrus of the
	/// HRU definition, Watershed and Reach of the delineation, the weather station tables, usersoil,
	/// userwgn, crop, urban) and from the range table's Default elsewhere; then it writes the model's
	/// text files into TxtInOut (mPrintInputFiles2005) and sets its flag, which enables the next
	/// command. A writer that fails says so and leaves its flag down.
	/// </summary>
	[Microsoft.VisualBasic.CompilerServices.StandardModule]
	public sealed class mWriteInputFiles
	{
		/// <summary>The project of the caption: its paths, and the project and parameter databases
		/// opened as cnSwatInput and cnSwatParam.</summary>
		public static void init(IApplication pApp)
		{
			Module1.m_pApp = pApp;
			Module1.m_wsnOutGDB = pApp.Caption;
			Module1.m_wsnProject = mSwatFunctions.FileDir(ref Module1.m_wsnOutGDB);
			mSwatFunctions.SetTxtInOutPath();
			Module1.cnSwatInput = Open(Module1.cnSwatInput, Module1.m_wsnOutGDB);
			Module1.m_wsnSwatGDB = Convert.ToString(Select(Module1.cnSwatInput, "SELECT SwatGDB FROM MasterProgress;").Rows[0][0]);
			Module1.cnSwatParam = Open(Module1.cnSwatParam, Module1.m_wsnSwatGDB);
			mPrintInputFiles2005.init(pApp);
		}

		private static OleDbConnection Open(OleDbConnection cn, string sDb)
		{
			if (cn != null) cn.Close();
			cn = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + sDb);
			cn.Open();
			return cn;
		}

		private static DataTable Select(OleDbConnection cn, string strSQL)
		{
			DataTable tb = new DataTable();
			new OleDbDataAdapter(new OleDbCommand(strSQL, cn)).Fill(tb);
			return tb;
		}

		/// <summary>A table of the project database, or null when it has none of that name.</summary>
		private static DataTable Input(string strTable)
		{
			return mSwatFunctions.AccessTableExists2(ref Module1.cnSwatInput, ref strTable) ? Select(Module1.cnSwatInput, "SELECT * FROM " + strTable + ";") : null;
		}

		private static DataTable Param(string strTable)
		{
			return Select(Module1.cnSwatParam, "SELECT * FROM " + strTable + ";");
		}

		/// <summary>The first row of tb whose sCol is value (text, any case), or null.</summary>
		private static DataRow Find(DataTable tb, string sCol, object value)
		{
			return tb == null ? null : tb.Rows.Cast<DataRow>().FirstOrDefault(r => string.Equals(Convert.ToString(r[sCol]).Trim(), Convert.ToString(value).Trim(), StringComparison.OrdinalIgnoreCase));
		}

		/// <summary>The columns a range table lists: CRNAME (CRNAME1..n when REPEAT_VAR > 1), FORMAT,
		/// Default.</summary>
		private static List<Tuple<string, string, object>> RangeColumns(string strRangeTable)
		{
			List<Tuple<string, string, object>> cols = new List<Tuple<string, string, object>>();
			foreach (DataRow dr in Param(strRangeTable).Rows)
			{
				int iRepeat = dr["REPEAT_VAR"] is DBNull ? 1 : Convert.ToInt32(dr["REPEAT_VAR"]);
				for (int J = 1; J <= iRepeat; J++)
					cols.Add(Tuple.Create(Convert.ToString(dr["CRNAME"]) + (iRepeat > 1 ? J.ToString() : ""), Convert.ToString(dr["FORMAT"]), dr["Default"]));
			}
			return cols;
		}

		/// <summary>Makes strTable in the project database (anew) with the columns of strRangeTable.</summary>
		public static void CreateTableStructure(string strRangeTable, string strTable)
		{
			if (mSwatFunctions.AccessTableExists2(ref Module1.cnSwatInput, ref strTable))
				new OleDbCommand("DROP TABLE " + strTable + ";", Module1.cnSwatInput).ExecuteNonQuery();
			new OleDbCommand("CREATE TABLE " + strTable + " (OID COUNTER, " + string.Join(", ", RangeColumns(strRangeTable).Select(c => "[" + c.Item1 + "] " + c.Item2)) + ");", Module1.cnSwatInput).ExecuteNonQuery();
		}

		/// <summary>The values of one row: the pairs given (name, value, …), then the columns of the
		/// data rows (the first that has a name wins; a missing row gives nothing).</summary>
		private static Dictionary<string, object> Row(object[] pairs, params DataRow[] drs)
		{
			Dictionary<string, object> row = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
			for (int I = 0; I < pairs.Length; I += 2)
				row[(string)pairs[I]] = pairs[I + 1];
			foreach (DataRow dr in drs.Where(d => d != null))
				foreach (DataColumn col in dr.Table.Columns)
					if (!row.ContainsKey(col.ColumnName)) row[col.ColumnName] = dr[col];
			return row;
		}

		/// <summary>Builds strTable from strRangeTable with one row per entry of rows (a column the
		/// entry has no value for takes the range table's Default) and reads it back, ordered.</summary>
		private static DataTable WriteTable(string strRangeTable, string strTable, IEnumerable<Dictionary<string, object>> rows, string strOrder)
		{
			CreateTableStructure(strRangeTable, strTable);
			List<Tuple<string, string, object>> cols = RangeColumns(strRangeTable);
			string strSQL = "INSERT INTO " + strTable + " (" + string.Join(", ", cols.Select(c => "[" + c.Item1 + "]")) + ") VALUES (" + string.Join(", ", cols.Select(c => "?")) + ");";
			foreach (Dictionary<string, object> row in rows)
			{
				OleDbCommand cmd = new OleDbCommand(strSQL, Module1.cnSwatInput);
				foreach (Tuple<string, string, object> col in cols)
				{
					object value;
					if (!row.TryGetValue(col.Item1, out value) || value == null || value is DBNull) value = col.Item3;
					cmd.Parameters.AddWithValue("@" + col.Item1, value);
				}
				cmd.ExecuteNonQuery();
			}
			return Select(Module1.cnSwatInput, "SELECT * FROM " + strTable + (strOrder == "" ? "" : " ORDER BY " + strOrder) + ";");
		}

		/// <summary>Runs a writer; a failure is reported and gives False.</summary>
		private static bool Write(string sName, Action job)
		{
			try
			{
				job();
				return true;
			}
			catch (Exception ex)
			{
				Interaction.MsgBox(ex.Message + ": In writing the " + sName + " table", MsgBoxStyle.Information, "ArcSWAT");
				return false;
			}
		}

		private static DataTable Hrus() { return Select(Module1.cnSwatInput, "SELECT * FROM hrus ORDER BY SUBBASIN, HRU;"); }
		private static DataTable Subbasins() { return Select(Module1.cnSwatInput, "SELECT * FROM Watershed ORDER BY Subbasin;"); }

		/// <summary>One row per HRU: the HRU's keys (its slope class as SLOPE_CD), the pairs given and
		/// the data rows that fData finds for it.</summary>
		private static IEnumerable<Dictionary<string, object>> PerHru(Func<DataRow, object[]> fPairs, Func<DataRow, DataRow[]> fData)
		{
			return Hrus().Rows.Cast<DataRow>().Select(dr => Row(new object[] { "SLOPE_CD", dr["SLP"] }.Concat(fPairs(dr)).ToArray(), new[] { dr }.Concat(fData(dr)).ToArray()));
		}

		private static IEnumerable<Dictionary<string, object>> PerSubbasin()
		{
			return Subbasins().Rows.Cast<DataRow>().Select(dr => Row(new object[] { "SUBBASIN", dr["Subbasin"] }));
		}

		/// <summary>fig.fig from the reaches: each subbasin, then upstream first each reach's inflow
		/// (its subbasin added to the routed reaches that flow into it and to the records of its point
		/// sources and inlets, pp and ppi, by their TYPE) routed through the reach, then through the
		/// subbasin's reservoir where res has one.</summary>
		public static void fig()
		{
			Module1.bFig = Write("FIG", () =>
			{
				DataTable tbFig = new DataTable(), tbRes = Input("res");
				foreach (string sCol in new[] { "ICODE", "IHOUT", "INUM1", "INUM2" }) tbFig.Columns.Add(sCol, typeof(int));
				tbFig.Columns.Add("FILES");
				List<Tuple<DataRow, string>> recs = new List<Tuple<DataRow, string>>();
				foreach (string sPP in new[] { "pp", "ppi" })
				{
					DataTable tbPP = Input(sPP);
					if (tbPP != null) recs.AddRange(tbPP.Rows.Cast<DataRow>().Select(r => Tuple.Create(r, sPP)));
				}
				List<int[]> reaches = Select(Module1.cnSwatInput, "SELECT Subbasin, SubbasinR FROM Reach ORDER BY Subbasin;").Rows.Cast<DataRow>().Select(r => new[] { Convert.ToInt32(r[0]), Convert.ToInt32(r[1]) }).ToList();
				Dictionary<int, int> dicHyd = new Dictionary<int, int>();
				foreach (int[] r in reaches)
				{
					dicHyd[r[0]] = tbFig.Rows.Count + 1;
					tbFig.Rows.Add(1, dicHyd[r[0]], r[0]);
				}
				List<int[]> todo = new List<int[]>(reaches);
				while (todo.Count > 0)
				{
					int[] reach = todo.First(r => !todo.Any(u => u[1] == r[0]));
					int iIn = dicHyd[reach[0]];
					foreach (int[] u in reaches.Where(u => u[1] == reach[0]))
					{
						tbFig.Rows.Add(5, tbFig.Rows.Count + 1, iIn, dicHyd[u[0]]);
						iIn = tbFig.Rows.Count;
					}
					foreach (Tuple<DataRow, string> rec in recs.Where(r => Convert.ToInt32(r.Item1["SUBBASIN"]) == reach[0]))
					{
						tbFig.Rows.Add(rec.Item1["TYPE"], tbFig.Rows.Count + 1, reach[0], null, mPrintInputFiles2005.PpFile(rec.Item1, rec.Item2));
						tbFig.Rows.Add(5, tbFig.Rows.Count + 1, iIn, tbFig.Rows.Count);
						iIn = tbFig.Rows.Count;
					}
					tbFig.Rows.Add(2, tbFig.Rows.Count + 1, reach[0], iIn);
					if (tbRes != null && tbRes.Rows.Cast<DataRow>().Any(r => Convert.ToInt32(r["SUBBASIN"]) == reach[0]))
						tbFig.Rows.Add(3, tbFig.Rows.Count + 1, reach[0], tbFig.Rows.Count);
					dicHyd[reach[0]] = tbFig.Rows.Count;
					todo.Remove(reach);
				}
				mPrintInputFiles2005.PrintFigFile(tbFig);
			});
		}

		/// <summary>sol: per HRU, the soil's layers from usersoil (by name).</summary>
		public static void sol()
		{
			Module1.bSol = Write("SOL", () =>
			{
				DataTable tbSoil = Param("usersoil");
				mPrintInputFiles2005.PrintSolFile(WriteTable("solrng", "sol", PerHru(dr => new object[] { "SNAM", dr["SOIL"] }, dr => new[] { Find(tbSoil, "SNAM", dr["SOIL"]) }), "SUBBASIN, HRU"));
			});
		}

		/// <summary>wgn: per subbasin, its weather generator station (SubWgn) from userwgn.</summary>
		public static void wgn()
		{
			Module1.bWgn = Write("WGN", () =>
			{
				DataTable tbWgn = Param("userwgn");
				mPrintInputFiles2005.PrintWgnFile(WriteTable("wgnrng", "wgn", Input("SubWgn").Rows.Cast<DataRow>().Select(dr => Row(new object[] { "SUBBASIN", dr["Subbasin"] }, Find(tbWgn, "STATION", dr["Station"]))), "SUBBASIN"));
			});
		}

		/// <summary>sub: per subbasin, its area, position, tributary channel, HRU count and gages.</summary>
		public static void subb()
		{
			Module1.bSub = Write("SUB", () =>
			{
				DataTable tbHru = Hrus(), tbPcp = Input("SubPcp"), tbTmp = Input("SubTmp");
				DataRow[] none = new DataRow[0];
				WriteTable("subrng", "sub", Subbasins().Rows.Cast<DataRow>().Select(dr => Row(new object[] {
					"SUBBASIN", dr["Subbasin"], "SUB_KM", Convert.ToDouble(dr["Area"]) / 100, "SUB_LAT", dr["Lat"], "SUB_ELEV", dr["Elev"],
					"HRUTOT", tbHru.Select("SUBBASIN = " + dr["Subbasin"]).Length, "CH_L1", Convert.ToDouble(dr["Len1"]) / 1000, "CH_S1", Convert.ToDouble(dr["Slo1"]) / 100, "CH_W1", dr["Wid1"],
					"IRGAGE", Gage(tbPcp, dr), "ITGAGE", Gage(tbTmp, dr) })), "SUBBASIN");
				PrintSub();
			});
		}

		private static object Gage(DataTable tbSubGage, DataRow drSub)
		{
			DataRow dr = Find(tbSubGage, "Subbasin", drSub["Subbasin"]);
			return dr == null ? null : dr["OrderID"];
		}

		/// <summary>The .sub files, with the .ops and .sep files of the HRUs once those tables exist.</summary>
		private static void PrintSub()
		{
			mPrintInputFiles2005.PrintSubFile(Input("sub"), Input("ops"), Input("sep"));
		}

		/// <summary>hru: per HRU, its share and slope, its subbasin's slope length; Manning's n of
		/// the land cover (crop OV_N) when Write All's defaults were chosen.</summary>
		public static void hru()
		{
			Module1.bHru = Write("HRU", () =>
			{
				DataTable tbSub = Subbasins(), tbCrop = Param("crop");
				mPrintInputFiles2005.PrintHruFile(WriteTable("hrurng", "hru", PerHru(dr => new object[] {
					"HRU_SLP", Convert.ToDouble(dr["SLOPE"]) / 100, "SLSUBBSN", Find(tbSub, "Subbasin", dr["SUBBASIN"])["Sll"],
					"OV_N", Module1.bDefaults && Find(tbCrop, "CPNM", dr["LANDUSE"]) != null ? Find(tbCrop, "CPNM", dr["LANDUSE"])["OV_N"] : null }, dr => new DataRow[0]), "SUBBASIN, HRU"));
			});
		}

		/// <summary>rte: per reach, its width, depth, slope and length.</summary>
		public static void rte()
		{
			Module1.bRte = Write("RTE", () =>
			{
				mPrintInputFiles2005.PrintRteFile(WriteTable("rterng", "rte", Select(Module1.cnSwatInput, "SELECT * FROM Reach ORDER BY Subbasin;").Rows.Cast<DataRow>().Select(dr => Row(new object[] {
					"SUBBASIN", dr["Subbasin"], "CH_W2", dr["Wid2"], "CH_D", dr["Dep2"], "CH_S2", Convert.ToDouble(dr["Slo2"]) / 100, "CH_L2", Convert.ToDouble(dr["Len2"]) / 1000 })), "SUBBASIN"));
			});
		}

		public static void gw()
		{
			Module1.bGw = Write("GW", () => mPrintInputFiles2005.PrintGwFile(WriteTable("gwrng", "gw", PerHru(dr => new object[0], dr => new DataRow[0]), "SUBBASIN, HRU")));
		}

		public static void wus()
		{
			Module1.bWus = Write("WUS", () => mPrintInputFiles2005.PrintWusFile(WriteTable("wusrng", "wus", PerSubbasin(), "SUBBASIN")));
		}

		/// <summary>mgt1 and mgt2: per HRU its land cover (crop ICNUM) or urban land type (urban
		/// IUNUM) with the curve number of its soil's hydrologic group; a land cover of the crop table
		/// gets the operations of defaultmgt. False when a land use is in neither table.</summary>
		public static bool mgt()
		{
			Module1.bMgt = Write("MGT", () =>
			{
				DataTable tbHru = Hrus(), tbCrop = Param("crop"), tbUrban = Param("urban"), tbSol = Input("sol"), tbOps = Param("defaultmgt");
				foreach (DataRow dr in tbHru.Rows)
					if (Find(tbCrop, "CPNM", dr["LANDUSE"]) == null && Find(tbUrban, "URBNAME", dr["LANDUSE"]) == null)
						throw new Exception("The land use " + dr["LANDUSE"] + " of subbasin " + dr["SUBBASIN"] + ", HRU " + dr["HRU"] + " is in neither the crop nor the urban table");
				Func<DataRow, DataRow> fCrop = dr => Find(tbCrop, "CPNM", dr["LANDUSE"]);
				Func<DataRow, DataRow> fUrban = dr => Find(tbUrban, "URBNAME", dr["LANDUSE"]);
				DataTable tbMgt1 = WriteTable("mgt1rng", "mgt1", PerHru(dr => new object[] {
					"PLANT_ID", fCrop(dr) == null ? null : fCrop(dr)["ICNUM"], "IURBAN", fUrban(dr) == null ? null : (object)1, "URBLU", fUrban(dr) == null ? null : fUrban(dr)["IUNUM"],
					"CN2", CurveNumber(fCrop(dr) ?? fUrban(dr), tbSol == null ? new DataRow[0] : tbSol.Select("SUBBASIN = " + dr["SUBBASIN"] + " AND HRU = " + dr["HRU"])) }, dr => new DataRow[0]), "SUBBASIN, HRU");
				DataTable tbMgt2 = WriteTable("mgt2rng", "mgt2", tbHru.Rows.Cast<DataRow>().Where(dr => fCrop(dr) != null).SelectMany(dr => tbOps.Rows.Cast<DataRow>().Select(op =>
					Row(new object[] { "SLOPE_CD", dr["SLP"], "PLANT_ID", fCrop(dr)["ICNUM"] }, dr, op))), "SUBBASIN, HRU, [YEAR], [MONTH], [DAY], OP_NUM");
				mPrintInputFiles2005.PrintMGTFile(tbMgt1, tbMgt2);
			});
			return Module1.bMgt;
		}

		/// <summary>CN2A…CN2D of the land use's row by the hydrologic group of the HRU's soil.</summary>
		private static object CurveNumber(DataRow drLu, DataRow[] drSol)
		{
			string sCol = "CN2" + (drSol.Length == 0 ? "" : Convert.ToString(drSol[0]["HYDGRP"]).Trim());
			return drLu.Table.Columns.Contains(sCol) && sCol.Length == 4 ? drLu[sCol] : null;
		}

		public static void chm()
		{
			Module1.bChm = Write("CHM", () => mPrintInputFiles2005.PrintChmFile(WriteTable("chmrng", "chm", PerHru(dr => new object[0], dr => new DataRow[0]), "SUBBASIN, HRU")));
		}

		public static void pnd()
		{
			Module1.bPnd = Write("PND", () => mPrintInputFiles2005.PrintPndFile(WriteTable("pndrng", "pnd", PerSubbasin(), "SUBBASIN")));
		}

		/// <summary>lid: per subbasin, the low impact development variables (lidrng's defaults).</summary>
		public static void lid()
		{
			Write("LID", () => mPrintInputFiles2005.PrintLidFile(WriteTable("lidrng", "lid", PerSubbasin(), "SUBBASIN")));
		}

		public static void swq()
		{
			Module1.bSwq = Write("SWQ", () => mPrintInputFiles2005.PrintSwqFile(WriteTable("swqrng", "swq", PerSubbasin(), "SUBBASIN")));
		}

		public static void sep()
		{
			Module1.bSep = Write("SEP", () =>
			{
				mPrintInputFiles2005.PrintSepFile(WriteTable("seprng", "sep", PerHru(dr => new object[0], dr => new DataRow[0]), "SUBBASIN, HRU"));
				PrintSub();
			});
		}

		/// <summary>ops: the scheduled operations, none until they are edited.</summary>
		public static void ops()
		{
			Module1.bOps = Write("OPS", () =>
			{
				mPrintInputFiles2005.PrintOpsFile(Hrus(), WriteTable("opsrng", "ops", new Dictionary<string, object>[0], "SUBBASIN, HRU, [IYEAR], [MONTH], [DAY], MGT_OP"));
				PrintSub();
			});
		}

		public static void bsn()
		{
			Module1.bBsn = Write("BSN", () => mPrintInputFiles2005.PrintBsnFile(WriteTable("bsnrng", "bsn", new[] { Row(new object[0]) }, "")));
		}

		public static void wwq()
		{
			Module1.bWwq = Write("WWQ", () => mPrintInputFiles2005.PrintWwqFile(WriteTable("wwqrng", "wwq", new[] { Row(new object[0]) }, "")));
		}

		/// <summary>The gages' records (each gage's DataFile: its first day as yyyymmdd, then a line a
		/// day with the day's values, comma-separated) as the model's weather file strFile in TxtInOut:
		/// the gage names, their latitude, longitude and elevation, then a line a day, yyyyddd and each
		/// gage's values in fields of 5. dtStart and dtEnd get the first and last day. Without gages
		/// an earlier gages' strFile is removed, as PrintCioFile names every weather file there.</summary>
		private static void WriteGageFile(DataTable tbGage, string strFile, ref DateTime dtStart, ref DateTime dtEnd)
		{
			string strPath = Module1.m_wsnTextInOut + "\\" + strFile;
			if (tbGage == null || tbGage.Rows.Count == 0)
			{
				System.IO.File.Delete(strPath);
				return;
			}
			System.Globalization.CultureInfo ci = System.Globalization.CultureInfo.InvariantCulture;
			List<DataRow> gages = tbGage.Rows.Cast<DataRow>().ToList();
			List<string[]> data = gages.Select(r => System.IO.File.ReadAllLines(Convert.ToString(r["DataFile"]))).ToList();
			DateTime dtFirst = DateTime.ParseExact(data[0][0].Trim(), "yyyyMMdd", ci);
			int iDays = data.Min(d => d.Length - 1);
			using (System.IO.StreamWriter sw = new System.IO.StreamWriter(strPath))
			{
				sw.WriteLine("Station  " + string.Join(",", gages.Select(r => r["NAME"])) + ",");
				foreach (string[] sHead in new[] { new[] { "Lati   ", "LAT" }, new[] { "Long   ", "LONG" }, new[] { "Elev   ", "ELEVATION" } })
					sw.WriteLine(sHead[0] + string.Concat(gages.Select(r => Convert.ToDouble(r[sHead[1]]).ToString("0.0", ci).PadLeft(5))));
				for (int I = 1; I <= iDays; I++)
					sw.WriteLine(dtFirst.AddDays(I - 1).ToString("yyyy", ci) + dtFirst.AddDays(I - 1).DayOfYear.ToString("000") + string.Concat(data.SelectMany(d => d[I].Split(',')).Select(v => double.Parse(v, ci).ToString("0.0", ci).PadLeft(5))));
			}
			dtStart = dtFirst;
			dtEnd = dtFirst.AddDays(iDays - 1);
		}

		/// <summary>cio: the period and options, each weather variable from gages where Weather
		/// Stations chose gages (their count), else simulated.</summary>
		public static void cio()
		{
			Module1.bCio = Write("CIO", () =>
			{
				DataTable tbPcp = Input("pcp"), tbTmp = Input("tmp");
				List<object> pairs = new List<object> { "NRGAGE", tbPcp == null ? null : (object)tbPcp.Rows.Count, "NTGAGE", tbTmp == null ? null : (object)tbTmp.Rows.Count };
				string[] sVars = { "PCPSIM", "pcp", "TMPSIM", "tmp", "SLRSIM", "slr", "RHSIM", "hmd", "WNDSIM", "wnd" };
				for (int I = 0; I < sVars.Length; I += 2)
					pairs.AddRange(new object[] { sVars[I], Input(sVars[I + 1]) == null ? null : (object)1 });
				DateTime dtStart = DateTime.MinValue, dtEnd = DateTime.MinValue;
				WriteGageFile(tbPcp, "pcp1.pcp", ref dtStart, ref dtEnd);
				WriteGageFile(tbTmp, "tmp1.tmp", ref dtStart, ref dtEnd);
				if (dtStart != DateTime.MinValue)
					pairs.AddRange(new object[] { "IYR", dtStart.Year, "IDAF", dtStart.DayOfYear, "NBYR", dtEnd.Year - dtStart.Year + 1, "IDAL", dtEnd.DayOfYear });
				mPrintInputFiles2005.PrintCioFile(WriteTable("ciorng", "cio", new[] { Row(pairs.ToArray()) }, ""));
			});
		}
	}
}
