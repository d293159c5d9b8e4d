using System;
using System.Data;
using System.IO;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ESRI.ArcGIS.DataSourcesFile;
using ESRI.ArcGIS.DataSourcesGDB;
using ESRI.ArcGIS.Framework;
using ESRI.ArcGIS.Geodatabase;
using ESRI.ArcGIS.Geometry;
using OleDb;
using Path = System.IO.Path;

namespace SWAT_InputFileGen
{
	/// <summary>
	/// Weather Data Definition: the weather generator stations (userwgn of the SWAT parameter
	/// database) and, for rainfall, temperature, solar radiation, relative humidity and wind speed,
	/// Simulation or gages from a location table (ID, NAME, LAT, LONG, ELEVATION; each gage's data
	/// table NAME.txt beside it: the start date yyyymmdd, then one value a day, "max,min" for
	/// temperature). OK gives each subbasin the nearest station of each kind (tables SubWgn, SubPcp,
	/// SubTmp, SubSlr, SubHmd, SubWnd: Subbasin, Station, MinRec = the station's ID, OrderID = its
	/// place in the station table, MinDist), keeps the gages (tables pcp, tmp, slr, hmd, wnd: ID,
	/// NAME, LAT, LONG, ELEVATION, OrderID, DataFile, TSType = the interval asked with frmTSTypeData),
	/// puts them in MonitoringPoint and sets MasterProgress DoneWeather = 1.
	/// </summary>
	public partial class frmWeatherDataDefinition
	{
		// The kinds of data: table name, MonitoringPoint type, the title frmTSTypeData takes.
		private static readonly string[] sTables = { "pcp", "tmp", "slr", "hmd", "wnd" };
		private static readonly string[] sTypes = { "RNG", "TMPG", "SLRG", "RLHG", "WNDG" };
		private static readonly string[] sTitles = { "Precipitation Data", "Temperature Data", "Solar Radiation Data", "Relative Humidity Data", "Wind Speed Data" };
		private readonly int[] iTSType = { 16, 16, 16, 16, 16 };

		public frmWeatherDataDefinition()
		{
			InitializeComponent();
		}

		public void init(IApplication pApp)
		{
			Module1.m_pApp = pApp;
		}

		private RadioButton[] Gages() { return new[] { optPcpGages, optTmpGages, optSlrGages, optHmdGages, optWndGages }; }
		private TextBox[] Tables() { return new[] { txtPcp, txtTmp, txtSlr, txtHmd, txtWnd }; }

		private void cmdPcp_Click(object sender, EventArgs e) { OpenLocationTable(0); }
		private void cmdTmp_Click(object sender, EventArgs e) { OpenLocationTable(1); }
		private void cmdSlr_Click(object sender, EventArgs e) { OpenLocationTable(2); }
		private void cmdHmd_Click(object sender, EventArgs e) { OpenLocationTable(3); }
		private void cmdWnd_Click(object sender, EventArgs e) { OpenLocationTable(4); }

		/// <summary>
		/// Picks the location table of a kind of data, then asks the type of its time series.
		/// </summary>
		private void OpenLocationTable(int k)
		{
			OpenFileDialog dlg = new OpenFileDialog();
			dlg.Title = "Select Location Table";
			dlg.Filter = "Location table (*.txt;*.dbf)|*.txt;*.dbf";
			if (dlg.ShowDialog(this) != DialogResult.OK)
			{
				return;
			}
			Tables()[k].Text = dlg.FileName;
			Gages()[k].Checked = true;
			Module1.frmTSTypeDataForm = new frmTSTypeData();
			Module1.frmTSTypeDataForm.Text = sTitles[k];
			Module1.frmTSTypeDataForm.ShowDialog(this);
			iTSType[k] = Module1.WGTSType;
			if (k == 0)
			{
				// An interval under "1 Day" (16) is sub-daily rainfall.
				Module1.bSubDayPrecip = Module1.WGTSType < 16;
			}
		}

		private void cmdCancel_Click(object sender, EventArgs e)
		{
			this.Close();
		}

		private void cmdOK_Click(object sender, EventArgs e)
		{
			try
			{
				DataTable[] pGages = new DataTable[5];
				for (int k = 0; k < 5; k++)
				{
					if (!Gages()[k].Checked)
					{
						continue;
					}
					if (Strings.Trim(Tables()[k].Text) == "")
					{
						Interaction.MsgBox("Please select the location table of the " + sTitles[k] + ".", MsgBoxStyle.Exclamation, "ArcSWAT");
						return;
					}
					pGages[k] = ReadLocationTable(Tables()[k].Text, sTitles[k]);
					if (pGages[k] == null)
					{
						return;
					}
				}

				DataTable pWgn = new DataTable();
				using (OleDbConnection cn = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Module1.m_wsnSwatGDB))
				{
					new OleDbDataAdapter(new OleDbCommand("SELECT OBJECTID AS ID, STATION AS NAME, WLATITUDE AS LAT, WLONGITUDE AS LONG, WELEV AS ELEVATION FROM userwgn ORDER BY OBJECTID;", cn)).Fill(pWgn);
				}
				if (pWgn.Rows.Count == 0)
				{
					Interaction.MsgBox("The userwgn table of the SWAT database holds no weather generator station.", MsgBoxStyle.Exclamation, "ArcSWAT");
					return;
				}

				using (OleDbConnection cn = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Module1.m_wsnOutGDB))
				{
					cn.Open();
					DataTable pSubs = new DataTable();
					new OleDbDataAdapter(new OleDbCommand("SELECT Subbasin, Lat, Long_ FROM Watershed ORDER BY Subbasin;", cn)).Fill(pSubs);
					WriteAssignment(cn, "SubWgn", pSubs, pWgn);
					for (int k = 0; k < 5; k++)
					{
						string strTable = sTables[k];
						DropTable(cn, strTable);
						DropTable(cn, "Sub" + Strings.StrConv(strTable, VbStrConv.ProperCase));
						if (pGages[k] == null)
						{
							continue;
						}
						new OleDbCommand("CREATE TABLE " + strTable + " (ID INTEGER, NAME TEXT(50), LAT DOUBLE, LONG DOUBLE, ELEVATION DOUBLE, OrderID INTEGER, DataFile TEXT(255), TSType INTEGER);", cn).ExecuteNonQuery();
						string strFolder = Path.GetDirectoryName(Tables()[k].Text.Replace('\\', '/')).Replace('/', '\\');
						for (int i = 0; i < pGages[k].Rows.Count; i++)
						{
							DataRow r = pGages[k].Rows[i];
							OleDbCommand cmd = new OleDbCommand("INSERT INTO " + strTable + " (ID, NAME, LAT, LONG, ELEVATION, OrderID, DataFile, TSType) VALUES (?, ?, ?, ?, ?, ?, ?, ?);", cn);
							cmd.Parameters.AddWithValue("ID", Conversions.ToInteger(r["ID"]));
							cmd.Parameters.AddWithValue("NAME", Conversions.ToString(r["NAME"]));
							cmd.Parameters.AddWithValue("LAT", Conversions.ToDouble(r["LAT"]));
							cmd.Parameters.AddWithValue("LONG", Conversions.ToDouble(r["LONG"]));
							cmd.Parameters.AddWithValue("ELEVATION", Conversions.ToDouble(r["ELEVATION"]));
							cmd.Parameters.AddWithValue("OrderID", i + 1);
							cmd.Parameters.AddWithValue("DataFile", strFolder + "\\" + Conversions.ToString(r["NAME"]) + ".txt");
							cmd.Parameters.AddWithValue("TSType", iTSType[k]);
							cmd.ExecuteNonQuery();
						}
						WriteAssignment(cn, "Sub" + Strings.StrConv(strTable, VbStrConv.ProperCase), pSubs, pGages[k]);
					}
				}

				AddMonitoringPoints(pGages);

				ITable pTable = ((IFeatureWorkspace)mSwatUtil_InputFileGen.openAccessWorkspace(Module1.m_wsnOutGDB)).OpenTable("MasterProgress");
				IRow pRow = pTable.Search(null, false).NextRow();
				pRow.set_Value(pRow.Fields.FindField("DoneWeather"), 1);
				pRow.Store();
				Module1.bWeat = true;

				Interaction.MsgBox("Weather data definition completed successfully.", MsgBoxStyle.Information, "ArcSWAT");
				this.Close();
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Interaction.MsgBox("Error:" + Conversions.ToString(Information.Err().Number) + "-" + Information.Err().Description + "\r\n" + Information.Err().Source, MsgBoxStyle.OkOnly, "ArcSWAT");
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// The gages of a location table (.txt with a header line, or .dbf): ID, NAME, LAT, LONG,
		/// ELEVATION; null after a message when a field or a gage's data table is missing.
		/// </summary>
		private static DataTable ReadLocationTable(string strPath, string sTitle)
		{
			string sPath = strPath.Replace('\\', '/');
			string strFolder = Path.GetDirectoryName(sPath).Replace('/', '\\');
			string strName = Path.GetFileName(sPath);
			DataTable pTable = new DataTable();
			if (Path.GetExtension(strName).ToLower() == ".dbf")
			{
				ITable pDbf = ((IFeatureWorkspace)new ShapefileWorkspaceFactoryClass().OpenFromFile(strFolder, 0)).OpenTable(Path.GetFileNameWithoutExtension(strName));
				for (int i = 0; i < pDbf.Fields.FieldCount; i++)
				{
					pTable.Columns.Add(pDbf.Fields.Field(i).Name);
				}
				ICursor pCursor = pDbf.Search(null, false);
				for (IRow pRow = pCursor.NextRow(); pRow != null; pRow = pCursor.NextRow())
				{
					object[] values = new object[pDbf.Fields.FieldCount];
					for (int i = 0; i < values.Length; i++)
					{
						values[i] = pRow.get_Value(i);
					}
					pTable.Rows.Add(values);
				}
			}
			else
			{
				using (OleDbConnection cn = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + strFolder + ";Extended Properties='text;HDR=Yes;FMT=Delimited'"))
				{
					new OleDbDataAdapter(new OleDbCommand("SELECT * FROM " + strName + ";", cn)).Fill(pTable);
				}
			}
			foreach (string strField in new[] { "ID", "NAME", "LAT", "LONG", "ELEVATION" })
			{
				if (!pTable.Columns.Contains(strField))
				{
					Interaction.MsgBox("The location table of the " + sTitle + " has no field " + strField + ". It needs the fields ID, NAME, LAT, LONG and ELEVATION.", MsgBoxStyle.Exclamation, "ArcSWAT");
					return null;
				}
			}
			if (pTable.Rows.Count == 0)
			{
				Interaction.MsgBox("The location table of the " + sTitle + " holds no gage.", MsgBoxStyle.Exclamation, "ArcSWAT");
				return null;
			}
			foreach (DataRow r in pTable.Rows)
			{
				string strData = strFolder + "\\" + Conversions.ToString(r["NAME"]) + ".txt";
				if (!File.Exists(strData.Replace('\\', '/')))
				{
					Interaction.MsgBox("The data table of gage " + Conversions.ToString(r["NAME"]) + " was not found: " + strData, MsgBoxStyle.Exclamation, "ArcSWAT");
					return null;
				}
			}
			return pTable;
		}

		/// <summary>
		/// Writes strTable: for each subbasin the nearest station (by latitude and longitude) of
		/// pStations, its ID (MinRec), its place in the table (OrderID) and the distance.
		/// </summary>
		internal static void WriteAssignment(OleDbConnection cn, string strTable, DataTable pSubs, DataTable pStations)
		{
			DropTable(cn, strTable);
			new OleDbCommand("CREATE TABLE " + strTable + " (Subbasin INTEGER, Station TEXT(50), MinRec INTEGER, OrderID INTEGER, MinDist DOUBLE);", cn).ExecuteNonQuery();
			foreach (DataRow pSub in pSubs.Rows)
			{
				int iNearest = 0;
				double dMin = double.MaxValue;
				for (int i = 0; i < pStations.Rows.Count; i++)
				{
					double dLat = Conversions.ToDouble(pStations.Rows[i]["LAT"]) - Conversions.ToDouble(pSub["Lat"]);
					double dLong = Conversions.ToDouble(pStations.Rows[i]["LONG"]) - Conversions.ToDouble(pSub["Long_"]);
					double dDist = Math.Sqrt(dLat * dLat + dLong * dLong);
					if (dDist < dMin)
					{
						dMin = dDist;
						iNearest = i;
					}
				}
				OleDbCommand cmd = new OleDbCommand("INSERT INTO " + strTable + " (Subbasin, Station, MinRec, OrderID, MinDist) VALUES (?, ?, ?, ?, ?);", cn);
				cmd.Parameters.AddWithValue("Subbasin", Conversions.ToInteger(pSub["Subbasin"]));
				cmd.Parameters.AddWithValue("Station", Conversions.ToString(pStations.Rows[iNearest]["NAME"]));
				cmd.Parameters.AddWithValue("MinRec", Conversions.ToInteger(pStations.Rows[iNearest]["ID"]));
				cmd.Parameters.AddWithValue("OrderID", iNearest + 1);
				cmd.Parameters.AddWithValue("MinDist", dMin);
				cmd.ExecuteNonQuery();
			}
		}

		private static void DropTable(OleDbConnection cn, string strTable)
		{
			if (mSwatFunctions.AccessTableExists2(ref cn, ref strTable))
			{
				new OleDbCommand("DROP TABLE " + strTable + ";", cn).ExecuteNonQuery();
			}
		}

		/// <summary>
		/// Replaces the weather gages of MonitoringPoint with the gages given, each at its latitude
		/// and longitude taken to the watershed's coordinate system.
		/// </summary>
		private static void AddMonitoringPoints(DataTable[] pGages)
		{
			mDatabaseSetup.CleanMPTable();
			IFeatureClass pFeatureClass = ((IFeatureWorkspace)mSwatUtil_InputFileGen.openAccessWorkspace(Module1.m_wsnOutGDB)).OpenFeatureClass("MonitoringPoint");
			ISpatialReference pSpatRef = mSwatUtil_InputFileGen.GiveSpatRef();
			ISpatialReference pGeoRef = new SpatialReferenceEnvironment().CreateGeographicCoordinateSystem((int)esriSRGeoCSType.esriSRGeoCS_WGS1984);
			for (int k = 0; k < 5; k++)
			{
				if (pGages[k] == null)
				{
					continue;
				}
				foreach (DataRow r in pGages[k].Rows)
				{
					IPoint pPoint = new PointClass();
					pPoint.PutCoords(Conversions.ToDouble(r["LONG"]), Conversions.ToDouble(r["LAT"]));
					pPoint.SpatialReference = pGeoRef;
					pPoint.Project(pSpatRef);
					IFeature pFeature = pFeatureClass.CreateFeature();
					pFeature.Shape = pPoint;
					pFeature.set_Value(pFeatureClass.FindField("POINTID"), Conversions.ToInteger(r["ID"]));
					pFeature.set_Value(pFeatureClass.FindField("Xpr"), pPoint.X);
					pFeature.set_Value(pFeatureClass.FindField("Ypr"), pPoint.Y);
					pFeature.set_Value(pFeatureClass.FindField("Lat"), Conversions.ToDouble(r["LAT"]));
					pFeature.set_Value(pFeatureClass.FindField("Long_"), Conversions.ToDouble(r["LONG"]));
					pFeature.set_Value(pFeatureClass.FindField("Elev"), Conversions.ToDouble(r["ELEVATION"]));
					pFeature.set_Value(pFeatureClass.FindField("Name"), Conversions.ToString(r["NAME"]));
					pFeature.set_Value(pFeatureClass.FindField("Type"), sTypes[k]);
					pFeature.Store();
				}
			}
		}
	}
}
