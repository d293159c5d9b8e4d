using System;
using Microsoft.VisualBasic;
using OleDb;

namespace SWAT_InputFileGen
{
	/// <summary>
	/// Path and database helpers of the input table writer, shared with 004 and 006 (which import
	/// SWAT_InputFileGen.mSwatFunctions).
	/// </summary>
	[Microsoft.VisualBasic.CompilerServices.StandardModule]
	public sealed class mSwatFunctions
	{
		/// <summary>
		/// The text before the last backslash: "C:\data\dem.tif" gives "C:\data"; null when there is
		/// none.
		/// </summary>
		public static string FileDir(ref string sPath)
		{
			int i = sPath == null ? -1 : sPath.LastIndexOf('\\');
			if (i > 0)
			{
				return sPath.Substring(0, i);
			}
			return null;
		}

		/// <summary>
		/// The part after the last backslash, quotes removed: "C:\data\dem.tif" gives "dem.tif", or
		/// "dem" with bNoExtension (only a three-letter extension is removed).
		/// </summary>
		public static string FileName(string sFilePath, [System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue(false)] ref bool bNoExtension)
		{
			sFilePath = sFilePath.Trim('"', '\'');
			string sOut = sFilePath.Substring(sFilePath.LastIndexOf('\\') + 1);
			if (bNoExtension && sOut.Length > 3 && sOut[sOut.Length - 4] == '.')
			{
				return sOut.Substring(0, sOut.Length - 4);
			}
			return sOut;
		}

		/// <summary>
		/// Whether the database of the connection (opened here if it is closed) holds a table named
		/// strTable (any case, as in Access).
		/// </summary>
		public static bool AccessTableExists2(ref OleDbConnection cn, ref string strTable)
		{
			if (cn.State != System.Data.ConnectionState.Open)
			{
				cn.Open();
			}
			return cn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, new object[] { null, null, strTable, "TABLE" }).Rows.Count > 0;
		}

		/// <summary>
		/// The folder of a file path, with its closing backslash: the path split at its backslashes
		/// and joined again without the last part ("C:\data\soil.dbf" gives "C:\data\").
		/// </summary>
		public static string SplitandJoin(string sPath)
		{
			string[] parts = Strings.Split(sPath, "\\");
			Array.Resize(ref parts, parts.Length - 1);
			return Strings.Join(parts, "\\") + "\\";
		}

		/// <summary>The text right-aligned in a field of iWidth characters (its last iWidth
		/// characters when longer): ("12", 5) gives "   12".</summary>
		public static string StringRight(string sText, int iWidth)
		{
			return Strings.Right(Strings.Space(iWidth) + sText, iWidth);
		}

		/// <summary>The text left-aligned in a field of iWidth characters (its first iWidth
		/// characters when longer).</summary>
		public static string StringLeft(string sText, int iWidth)
		{
			return Strings.Left(sText + Strings.Space(iWidth), iWidth);
		}

		/// <summary>iCount spaces; none when iCount is 0 or less.</summary>
		public static string SpaceString(int iCount)
		{
			return new string(' ', Math.Max(iCount, 0));
		}

		/// <summary>The model's 9-digit file name: the subbasin in 5 digits and the HRU in 4
		/// ("0000" for a subbasin file): ("9") gives "000090000", ("9", "1") "000090001".</summary>
		public static string sStringFname(string sSub, string sHru = "0")
		{
			return sSub.Trim().PadLeft(5, '0') + sHru.Trim().PadLeft(4, '0');
		}

		/// <summary>Gives the database of cn a table sDestTable with the rows of the table
		/// sSourceTable of the database sSourceMdb (an existing one is replaced).</summary>
		public static void CreateLinkedAccessTable(OleDbConnection cn, string sSourceMdb, string sSourceTable, string sDestTable)
		{
			try
			{
				if (cn.State != System.Data.ConnectionState.Open)
				{
					cn.Open();
				}
				try
				{
					new OleDbCommand("DROP TABLE " + sDestTable + ";", cn).ExecuteNonQuery();
				}
				catch (Exception)
				{
				}
				new OleDbCommand("SELECT * INTO " + sDestTable + " FROM " + sSourceTable + " IN '" + sSourceMdb + "';", cn).ExecuteNonQuery();
			}
			catch (Exception ex)
			{
				Interaction.MsgBox(ex.Message, MsgBoxStyle.Information, "ArcSWAT");
			}
		}

		/// <summary>The project's default scenario input folder, Scenarios\Default\TxtInOut, into
		/// m_wsnTextInOut.</summary>
		public static void SetTxtInOutPath()
		{
			Module1.m_wsnTextInOut = Module1.m_wsnProject + "\\Scenarios\\Default\\TxtInOut";
		}
	}
}
