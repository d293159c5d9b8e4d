/*
 * Writes fixed-width text input files from table rows: lup.dat with one extra file per listed
 * name, till.dat, pest.dat, fert.dat, urban.dat, crop.dat, septwq.dat and one .sno file per
 * subbasin. Writing goes through Visual Basic file numbers: 1 for the main file, and 2 for the
 * per-name files of PrintLupFile and for the .sno file. No other code may hold those numbers open
 * during a call. The till, pest, fert, urban, crop and septwq writers build their file in the
 * folder FileDir returns for m_wsnSwatGDB, then copy it over the same name in m_wsnTextInOut;
 * PrintUrban and PrintCrop also write a comma-separated name list under m_wsnProject. Paths and
 * the OleDb connection come from static fields of mRunSwat_Variables, which must be set before
 * these methods run.
 */
using System;
using System.IO;
using System.Data;
using OleDb;
using Microsoft.VisualBasic;
using ESRI.ArcGIS.Framework;
using System.Runtime.InteropServices;
using Scripting;
using mInputFileEdit_Functions = SWAT_InputFileGen.mSwatFunctions;
using mRunSwat_Variables = SWAT_InputFileGen.Module1;
using File = System.IO.File;
using CompareMethod = Microsoft.VisualBasic.CompareMethod;

namespace SWAT_InputFileGen
{
    public static partial class mPrintInputFiles2005
    {
        /// <summary>
        /// Host application reference; init overwrites it on every call.
        /// </summary>
        private static IApplication m_App;

        public static void init(IApplication pApp)
        {
            m_App = pApp;
        }
        /// <summary>
        /// Binds the native entry point "main" of myphu.dll as Main. Each of the four strings is
        /// marshaled with VBByRefStr, so the native side gets a writable ANSI buffer and any change
        /// it makes is copied back into the caller's variable. The result comes back as a double,
        /// and SetLastError lets Marshal.GetLastWin32Error read the native error code after a call.
        /// </summary>
        [DllImport("myphu.dll", EntryPoint = "main", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
        private static extern double Main([MarshalAs(UnmanagedType.VBByRefStr)] ref string Luse, [MarshalAs(UnmanagedType.VBByRefStr)] ref string Y, [MarshalAs(UnmanagedType.VBByRefStr)] ref string X,
        [MarshalAs(UnmanagedType.VBByRefStr)] ref string DataPath);

        private const string strArcSWAT_V = "ArcSWAT 2009.93.7";

        /// <summary>
        /// Writes lup.dat in m_wsnTextInOut with one line per row of pLupListTable, in table order.
        /// For each row it also writes the file named in that row's FNAM column, listing the rows
        /// of pLupTable with the same FNAM. Any error shows a message box naming this method, and
        /// the finally block closes both file numbers in every case.
        /// </summary>
        public static void PrintLupFile(DataTable pLupTable, DataTable pLupListTable)
        {
            int I;
            int J;
            int K;
            DataRow[] lupRows;
            string strTemp;
            string strHruFile;
            try{
            // OpenMode.Output creates lup.dat or truncates an existing one.
            Microsoft.VisualBasic.FileSystem.FileOpen(1, mRunSwat_Variables.m_wsnTextInOut + "\\lup.dat", OpenMode.Output, OpenAccess.Default, OpenShare.Default, -1);
            for (I = 0; I <= pLupListTable.Rows.Count - 1; I++)
            {
                strTemp = "";
                // The first field is a 1-based sequence number: row index 0 writes "1" and index 4
                // writes "5", each passed through StringRight with width 5.
                strTemp = mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.CompilerServices.Conversions.ToString(I + 1), 5);
                // K holds MO here, then IYEAR, then serves as the loop index over lupRows. Each
                // value is printed right after it is read, so reusing K loses nothing.
                K = Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(pLupListTable.Rows[I]["MO"]);
                strTemp += mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.CompilerServices.Conversions.ToString(K), 5);
                J = Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(pLupListTable.Rows[I]["IDAY"]);
                strTemp += mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.CompilerServices.Conversions.ToString(J), 5);
                K = Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(pLupListTable.Rows[I]["IYEAR"]);
                strTemp += mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.CompilerServices.Conversions.ToString(K), 5);
                // FNAM is used twice: as the fifth field of the lup.dat line at width 14, and as
                // the name of the file created next in m_wsnTextInOut.
                strHruFile = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(pLupListTable.Rows[I]["FNAM"]);
                strTemp += mInputFileEdit_Functions.StringRight(strHruFile, 14);
                Microsoft.VisualBasic.FileSystem.PrintLine(1, strTemp);
                // File number 2 is opened while number 1 stays open, and it is closed at the end
                // of each pass so the next name can reuse it. If a name repeats in pLupListTable,
                // its file is recreated with the same rows and lup.dat gets a second line for it.
                Microsoft.VisualBasic.FileSystem.FileOpen(2, mRunSwat_Variables.m_wsnTextInOut + "\\" + strHruFile, Microsoft.VisualBasic.OpenMode.Output, Microsoft.VisualBasic.OpenAccess.Default, Microsoft.VisualBasic.OpenShare.Default, -1);
                strTemp = strHruFile + " file for hru fraction reset";
                Microsoft.VisualBasic.FileSystem.PrintLine(2, strTemp);
                //
                lupRows = pLupTable.Select("FNAM = '" + strHruFile.Replace("'", "''") + "'", "IYEAR ASC, MO ASC, IDAY ASC");
                // Each matching row gives one line: HRU_WS at width 6, then HRU_FR at width 9 with
                // six decimals, so 0.25 becomes "0.250000". With no matching rows, the file holds
                // only its header line.
                for (K = 0; K <= lupRows.Length - 1; K++)
                {
                    strTemp = mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.CompilerServices.Conversions.ToString(lupRows[K]["HRU_WS"]), 6);
                    strTemp += mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.Strings.Format(lupRows[K]["HRU_FR"], "0.000000"), 9);
                    Microsoft.VisualBasic.FileSystem.PrintLine(2, strTemp);
                }
                Microsoft.VisualBasic.FileSystem.FileClose(2);
            }
            Microsoft.VisualBasic.FileSystem.FileClose(1);
            // Returning here still runs the finally block below.
            return;
            }
            catch (Exception ex)
            {
            // A failure on any row ends the whole run; files finished before it stay on disk.
            Microsoft.VisualBasic.Interaction.MsgBox(ex.Message + ": In PrintLupFile", MsgBoxStyle.Information, "ArcSWAT");
            }
            finally
            {
            // Both numbers are closed on success and on failure, so later writers that reuse 1 or
            // 2 do not find them open.
            Microsoft.VisualBasic.FileSystem.FileClose(1);
            Microsoft.VisualBasic.FileSystem.FileClose(2);
            }
        }

        /// <summary>
        /// Writes one line per row of tbTill to till.dat, then copies that file into
        /// m_wsnTextInOut. Fields are read by position, columns 1 to 4, so the table's column order
        /// must match; column 0 is not written. FileOpen runs before the try, so a failure to
        /// create the file reaches the caller, while later failures are dropped after file number 1
        /// is closed.
        /// </summary>
        public static void PrintTill(DataTable tbTill)
         {
            int I;
            DataRow dr;
            string strLine;
            string strText;
            int I1;
            // FileDir receives m_wsnSwatGDB by ref, and till.dat is placed in the folder path it
            // returns.
            string strFile = mInputFileEdit_Functions.FileDir(ref mRunSwat_Variables.m_wsnSwatGDB) + "\\till.dat";
            Microsoft.VisualBasic.FileSystem.FileOpen(1, strFile, Microsoft.VisualBasic.OpenMode.Output, Microsoft.VisualBasic.OpenAccess.Default, Microsoft.VisualBasic.OpenShare.Default, -1);
         try{
            for (I = 0; I <= tbTill.Rows.Count - 1; I++)
            {
                dr = tbTill.Rows[I];
                strText = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(dr[1]);
                // The padding count is the width minus the text length, so a two-character value
                // gets SpaceString(2) in front of it in this width-4 field. Four spaces follow as
                // a gap before the next field.
                strLine = mInputFileEdit_Functions.SpaceString(4 - strText.Length) + strText + "    ";
                strText = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(dr[2]);
                I1 = strText.Length;
                // Here the text comes before its padding, so this field sits at the left of its
                // width-8 slot, followed by an eight-space gap.
                strLine += strText + mInputFileEdit_Functions.SpaceString(8 - I1) + "        ";
                // The "0.000" pattern always gives three decimals: 2.5 becomes "2.500", which is
                // five characters long, so SpaceString(3) goes in front.
                strText = Microsoft.VisualBasic.Strings.Format(dr[3], "0.000");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(8 - I1) + strText + "        ";
                strText = Microsoft.VisualBasic.Strings.Format(dr[4], "0.000");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(8 - I1) + strText;
                //
                Microsoft.VisualBasic.FileSystem.PrintLine(1, strLine);
            }
            // The file must be closed before the copy so its buffered lines reach the disk and the
            // handle is released.
            Microsoft.VisualBasic.FileSystem.FileClose(1);

            // Sets the attributes of the m_wsnTextInOut path itself to Normal before copying into
            // it.
            File.SetAttributes(mRunSwat_Variables.m_wsnTextInOut, FileAttributes.Normal);
            // With overwrite set to true, an existing till.dat in m_wsnTextInOut is replaced.
            System.IO.File.Copy(strFile, mRunSwat_Variables.m_wsnTextInOut + "\\till.dat", true);
            Microsoft.VisualBasic.FileSystem.FileClose(1);
         }
         catch(Exception ex)
         {
            // The exception is dropped without a message, so the caller gets no sign that till.dat
            // was not written or copied.
            Microsoft.VisualBasic.FileSystem.FileClose(1);
         }
        }

        /// <summary>
        /// Writes pest.dat the same way as PrintTill: one line per row from columns 1 to 8, read by
        /// position, then a copy over pest.dat in m_wsnTextInOut. Each field has SpaceString(width
        /// minus length) put in front of it, and no separator spaces are added, so the widths alone
        /// set the column positions.
        /// </summary>
        public static void PrintPest(DataTable tbPest)
        {
            int I;
            DataRow dr;
            string strLine;
            string strText;
            int I1;
            string strFile = mInputFileEdit_Functions.FileDir(ref mRunSwat_Variables.m_wsnSwatGDB) + "\\pest.dat";
            Microsoft.VisualBasic.FileSystem.FileOpen(1, strFile, Microsoft.VisualBasic.OpenMode.Output, Microsoft.VisualBasic.OpenAccess.Default, Microsoft.VisualBasic.OpenShare.Default, -1);
         try{
            for (I = 0; I <= tbPest.Rows.Count - 1; I++)
            {
                dr = tbPest.Rows[I];
                strText = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(dr[1]);
                // Field widths in order are 3, 17, 10, 5, 8, 8, 5 and 11. Column 1 has width 3, so
                // a one-character value gets SpaceString(2) in front.
                strLine = mInputFileEdit_Functions.SpaceString(3 - strText.Length) + strText;
                strText = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(dr[2]);
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(17 - I1) + strText;
                //
                strText = Microsoft.VisualBasic.Strings.Format(dr[3], "0.0");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(10 - I1) + strText;
                //
                strText = Microsoft.VisualBasic.Strings.Format(dr[4], "0.00");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(5 - I1) + strText;
                //
                strText = Microsoft.VisualBasic.Strings.Format(dr[5], "0.0");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(8 - I1) + strText;
                //
                strText = Microsoft.VisualBasic.Strings.Format(dr[6], "0.0");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(8 - I1) + strText;
                //
                strText = Microsoft.VisualBasic.Strings.Format(dr[7], "0.00");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(5 - I1) + strText;
                //
                strText = Microsoft.VisualBasic.Strings.Format(dr[8], "0.000");
                I1 = strText.Length;
                //
                strLine += mInputFileEdit_Functions.SpaceString(11 - I1) + strText;
                //
                Microsoft.VisualBasic.FileSystem.PrintLine(1, strLine);
            }
            // Closing flushes the buffered lines before the copy reads the file.
            Microsoft.VisualBasic.FileSystem.FileClose(1);

            File.SetAttributes(mRunSwat_Variables.m_wsnTextInOut, FileAttributes.Normal);
            System.IO.File.Copy(strFile, mRunSwat_Variables.m_wsnTextInOut + "\\pest.dat", true);
            Microsoft.VisualBasic.FileSystem.FileClose(1);
         }
         catch(Exception ex)
         {
            // Failures after the open are dropped once file number 1 is closed.
            Microsoft.VisualBasic.FileSystem.FileClose(1);
         }
        }

        /// <summary>
        /// Writes fert.dat from columns 1 to 10 of each row, one line per row, then copies it over
        /// fert.dat in m_wsnTextInOut. Column 1 is padded to width 4. Column 2 follows one space at
        /// width 8. Columns 3 to 7 and 10 use "0.000" at width 8, and columns 8 and 9 use a
        /// scientific pattern at width 5.
        /// </summary>
        public static void PrintFert(DataTable tbFert)
        {
            int I;
            DataRow dr;
            string strLine;
            string strText;
            int I1;
            string strFile = mInputFileEdit_Functions.FileDir(ref mRunSwat_Variables.m_wsnSwatGDB) + "\\fert.dat";
            Microsoft.VisualBasic.FileSystem.FileOpen(1, strFile, Microsoft.VisualBasic.OpenMode.Output, Microsoft.VisualBasic.OpenAccess.Default, Microsoft.VisualBasic.OpenShare.Default, -1);
         try{
            for (I = 0; I <= tbFert.Rows.Count - 1; I++)
            {
                dr = tbFert.Rows[I];
                strText = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(dr[1]);
                strLine = mInputFileEdit_Functions.SpaceString(4 - strText.Length) + strText;
                strText = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(dr[2]);
                I1 = strText.Length;
                // A single space always separates the first two fields and comes before column 2's
                // padding.
                strLine += " " + mInputFileEdit_Functions.SpaceString(8 - I1) + strText;
                //
                strText = Microsoft.VisualBasic.Strings.Format(dr[3], "0.000");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(8 - I1) + strText;
                //
                strText = Microsoft.VisualBasic.Strings.Format(dr[4], "0.000");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(8 - I1) + strText;
                //
                strText = Microsoft.VisualBasic.Strings.Format(dr[5], "0.000");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(8 - I1) + strText;
                //
                strText = Microsoft.VisualBasic.Strings.Format(dr[6], "0.000");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(8 - I1) + strText;
                //
                strText = Microsoft.VisualBasic.Strings.Format(dr[7], "0.000");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(8 - I1) + strText;
                //
                strText = Microsoft.VisualBasic.Strings.Format(dr[8], "#.00E+00");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(5 - I1) + strText;
                //
                strText = Microsoft.VisualBasic.Strings.Format(dr[9], "#.00E+00");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(5 - I1) + strText;
                //
                strText = Microsoft.VisualBasic.Strings.Format(dr[10], "0.000");
                I1 = strText.Length;
                //
                strLine += mInputFileEdit_Functions.SpaceString(8 - I1) + strText;
                Microsoft.VisualBasic.FileSystem.PrintLine(1, strLine);
            }
            // Closing flushes the file before the copy.
            Microsoft.VisualBasic.FileSystem.FileClose(1);

            File.SetAttributes(mRunSwat_Variables.m_wsnTextInOut, FileAttributes.Normal);
            System.IO.File.Copy(strFile, mRunSwat_Variables.m_wsnTextInOut + "\\fert.dat", true);
            Microsoft.VisualBasic.FileSystem.FileClose(1);
         }
         catch(Exception ex)
         {
            Microsoft.VisualBasic.FileSystem.FileClose(1);
         }
        }

        /// <summary>
        /// Writes urban.dat with two lines per row and copies it over urban.dat in m_wsnTextInOut.
        /// It then writes UrbanLu.txt under m_wsnProject\Watershed\text: a header line, then IUNUM,
        /// URBNAME and URBFLNM for each row. urban.dat reads fields by position and UrbanLu.txt
        /// reads them by name, so both the column order and those three names must hold. Any
        /// failure after the first open closes file number 1 and is dropped.
        /// </summary>
        public static void PrintUrban(DataTable tbUrban)
        {
            int I;
            DataRow dr;
            string strLine;
            string strText;
            int I1;
            string strFile = mInputFileEdit_Functions.FileDir(ref mRunSwat_Variables.m_wsnSwatGDB) + "\\urban.dat";
            Microsoft.VisualBasic.FileSystem.FileOpen(1, strFile, Microsoft.VisualBasic.OpenMode.Output, Microsoft.VisualBasic.OpenAccess.Default, Microsoft.VisualBasic.OpenShare.Default, -1);
         try{
            for (I = 0; I <= tbUrban.Rows.Count - 1; I++)
            {
                dr = tbUrban.Rows[I];
                strText = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(dr[1]);
                // First line: column 1 at width 3, then a space and column 2 at width 4, then a
                // space and column 3 at width 55.
                strLine = mInputFileEdit_Functions.SpaceString(3 - strText.Length) + strText;
                strText = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(dr[2]);
                I1 = strText.Length;
                strLine += " " + mInputFileEdit_Functions.SpaceString(4 - I1) + strText;
                strText = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(dr[3]);
                I1 = strText.Length;
                // Column 3 has width 55, so a 20-character text gets SpaceString(35) in front of
                // it.
                strLine += " " + mInputFileEdit_Functions.SpaceString(55 - I1) + strText;
                //
                strText = Microsoft.VisualBasic.Strings.Format(dr[4], "0.000");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(8 - I1) + strText;
                //
                strText = Microsoft.VisualBasic.Strings.Format(dr[5], "0.000");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(8 - I1) + strText;
                Microsoft.VisualBasic.FileSystem.PrintLine(1, strLine);

                //
                strLine = "    ";
                strText = Microsoft.VisualBasic.Strings.Format(dr[6], "0.000");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(8 - I1) + strText;
                //
                strText = Microsoft.VisualBasic.Strings.Format(dr[7], "0.000");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(8 - I1) + strText;
                //
                strText = Microsoft.VisualBasic.Strings.Format(dr[8], "0.000");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(8 - I1) + strText;
                //
                strText = Microsoft.VisualBasic.Strings.Format(dr[9], "0.000");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(8 - I1) + strText;
                //
                strText = Microsoft.VisualBasic.Strings.Format(dr[10], "0.000");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(8 - I1) + strText;
                //
                strText = Microsoft.VisualBasic.Strings.Format(dr[11], "0.000");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(8 - I1) + strText;
                //
                strText = Microsoft.VisualBasic.Strings.Format(dr[12], "0.000");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(8 - I1) + strText;

                //
                strText = Microsoft.VisualBasic.Strings.Format(dr[18], "0.0");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(6 - I1) + strText;
                //
                Microsoft.VisualBasic.FileSystem.PrintLine(1, strLine);
            }
            Microsoft.VisualBasic.FileSystem.FileClose(1);

            // The copy runs only after urban.dat has been closed.
            File.SetAttributes(mRunSwat_Variables.m_wsnTextInOut, FileAttributes.Normal);
            System.IO.File.Copy(strFile, mRunSwat_Variables.m_wsnTextInOut + "\\urban.dat", true);
            // File number 1 is reused for the list, which is why urban.dat had to be closed first.
            strFile = mRunSwat_Variables.m_wsnProject + "\\Watershed\\text\\UrbanLu.txt";
            Microsoft.VisualBasic.FileSystem.FileOpen(1, strFile, Microsoft.VisualBasic.OpenMode.Output, Microsoft.VisualBasic.OpenAccess.Default, Microsoft.VisualBasic.OpenShare.Default, -1);
            // The header names the three columns in the order each line gives them.
            strLine = "IUNUM, URBNAME, URBFLNM";
            Microsoft.VisualBasic.FileSystem.PrintLine(1, strLine);
            for (I = 0; I <= tbUrban.Rows.Count - 1; I++)
            {
                dr = tbUrban.Rows[I];
                // The + operators join the row objects and strings into one string. A DBNull field
                // adds nothing, so its place between the commas is left empty.
                strLine = dr["IUNUM"] + ", " + dr["URBNAME"] + ", " + dr["URBFLNM"];
                Microsoft.VisualBasic.FileSystem.PrintLine(1, strLine);
            }
            Microsoft.VisualBasic.FileSystem.FileClose(1);
            
            Microsoft.VisualBasic.FileSystem.FileClose(1);
         }
         catch(Exception ex)
         {
            Microsoft.VisualBasic.FileSystem.FileClose(1);
         }
        }

        /// <summary>
        /// Writes crop.dat with five lines per row of tbCrop and copies it over crop.dat in
        /// m_wsnTextInOut. It then writes CropLu.txt under m_wsnProject\Watershed\text, listing
        /// ICNUM, CPNM and CROPNAME for each row. crop.dat reads fields by position and skips
        /// columns 0, 4 and 34 to 39. After the first field on each line, fields are separated by
        /// two spaces.
        /// </summary>
        public static void PrintCrop(DataTable tbCrop)
        {
            int I;
            DataRow dr;
            string strLine;
            string strText;
            int I1;
            string strFile = mInputFileEdit_Functions.FileDir(ref mRunSwat_Variables.m_wsnSwatGDB) + "\\crop.dat";
            Microsoft.VisualBasic.FileSystem.FileOpen(1, strFile, Microsoft.VisualBasic.OpenMode.Output, Microsoft.VisualBasic.OpenAccess.Default, Microsoft.VisualBasic.OpenShare.Default, -1);
         try{
            for (I = 0; I <= tbCrop.Rows.Count - 1; I++)
            {
                dr = tbCrop.Rows[I];
                strText = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(dr[1]);
                // First line: column 1 at width 4, then two spaces and column 2 at width 4, then
                // two spaces and column 3 at width 2.
                strLine = mInputFileEdit_Functions.SpaceString(4 - strText.Length) + strText;
                strText = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(dr[2]);
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(4 - I1) + strText;
                strText = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(dr[3]);
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(2 - I1) + strText;
                Microsoft.VisualBasic.FileSystem.PrintLine(1, strLine);
                //
                strLine = " ";
                strText = Microsoft.VisualBasic.Strings.Format(dr[5], "0.00");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(6 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[6], "0.00");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(5 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[7], "0.00");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(6 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[8], "0.00");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(5 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[9], "0.00");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(5 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[10], "0.00");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(5 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[11], "0.00");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(5 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[12], "0.00");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(5 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[13], "0.00");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(6 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[14], "0.00");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(5 - I1) + strText;
                //
                Microsoft.VisualBasic.FileSystem.PrintLine(1, strLine);

                //
                strLine = " ";
                strText = Microsoft.VisualBasic.Strings.Format(dr[15], "0.00");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(6 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[16], "0.00");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(6 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[17], "0.0000");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(7 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[18], "0.0000");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(7 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[19], "0.0000");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(7 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[20], "0.0000");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(7 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[21], "0.0000");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(7 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[22], "0.0000");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(7 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[23], "0.0000");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(7 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[24], "0.0000");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(7 - I1) + strText;

                //
                Microsoft.VisualBasic.FileSystem.PrintLine(1, strLine);

                //
                strLine = " ";
                strText = Microsoft.VisualBasic.Strings.Format(dr[25], "0.000");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(6 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[26], "0.0000");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(7 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[27], "0.0000");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(7 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[28], "0.00");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(5 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[29], "0.000");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(6 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[30], "0.00");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(6 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[31], "0.00");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(8 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[32], "0.00");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(7 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[33], "0.0000");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(7 - I1) + strText;

                //
                strText = Microsoft.VisualBasic.Strings.Format(dr[40], "0.000");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(6 - I1) + strText;
                Microsoft.VisualBasic.FileSystem.PrintLine(1, strLine);

                //
                strLine = " ";
                strText = Microsoft.VisualBasic.Strings.Format(dr[41], "0.000");
                I1 = strText.Length;
                strLine += mInputFileEdit_Functions.SpaceString(6 - I1) + strText;
                // The "0" pattern rounds to a whole number, so 3.6 becomes "4" and column 42 is
                // written as an integer at width 4.
                strText = Microsoft.VisualBasic.Strings.Format(dr[42], "0");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(4 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[43], "0.00");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(6 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[44], "0.000");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(6 - I1) + strText;
                strText = Microsoft.VisualBasic.Strings.Format(dr[45], "0.000");
                I1 = strText.Length;
                strLine += "  " + mInputFileEdit_Functions.SpaceString(6 - I1) + strText;

                //
                Microsoft.VisualBasic.FileSystem.PrintLine(1, strLine);
            }
            // crop.dat must be closed before the copy and before file number 1 is reused for
            // CropLu.txt.
            Microsoft.VisualBasic.FileSystem.FileClose(1);

            File.SetAttributes(mRunSwat_Variables.m_wsnTextInOut, FileAttributes.Normal);
            System.IO.File.Copy(strFile, mRunSwat_Variables.m_wsnTextInOut + "\\crop.dat", true);

            strFile = mRunSwat_Variables.m_wsnProject + "\\Watershed\\text\\CropLu.txt";
            Microsoft.VisualBasic.FileSystem.FileOpen(1, strFile, Microsoft.VisualBasic.OpenMode.Output, Microsoft.VisualBasic.OpenAccess.Default, Microsoft.VisualBasic.OpenShare.Default, -1);
            strLine = "ICNUM, CPNM, CROPNAME";
            Microsoft.VisualBasic.FileSystem.PrintLine(1, strLine);
            for (I = 0; I <= tbCrop.Rows.Count - 1; I++)
            {
                dr = tbCrop.Rows[I];
                // Fields here are read by name, unlike the positional reads for crop.dat.
                strLine = dr["ICNUM"] + ", " + dr["CPNM"] + ", " + dr["CROPNAME"];
                Microsoft.VisualBasic.FileSystem.PrintLine(1, strLine);
            }
            Microsoft.VisualBasic.FileSystem.FileClose(1);

            Microsoft.VisualBasic.FileSystem.FileClose(1);
         }
         catch(Exception ex)
         {
            Microsoft.VisualBasic.FileSystem.FileClose(1);
         }
        }

        /// <summary>
        /// Writes septwq.dat: four fixed header lines, then three lines per row of tbSeptic, with
        /// fields read by column name. The file is then copied over septwq.dat in m_wsnTextInOut.
        /// Failures after the open close file number 1 and are dropped.
        /// </summary>
        public static void PrintSeptWq(DataTable tbSeptic)
        {
            int I;
            DataRow dr;
            string strLine;
            string strFile = mInputFileEdit_Functions.FileDir(ref mRunSwat_Variables.m_wsnSwatGDB) + "\\septwq.dat";
            Microsoft.VisualBasic.FileSystem.FileOpen(1, strFile, Microsoft.VisualBasic.OpenMode.Output, Microsoft.VisualBasic.OpenAccess.Default, Microsoft.VisualBasic.OpenShare.Default, -1);
         try{
    		// The header lines are written before any row, so an empty table still produces a file
    		// with just these four lines.
    		strLine = "!!Variablesinorder:  idspttype (Septic type (1-conventional,2-advanced,3-failing)";
    		Microsoft.VisualBasic.FileSystem.PrintLine(1, strLine);
    		strLine = "      Q,BOD,TSS,TN,NH4,N03,NO2,OrgN,TP,Po4,";
    		Microsoft.VisualBasic.FileSystem.PrintLine(1, strLine);
    		strLine = "    Org P,F.Coli";
    		Microsoft.VisualBasic.FileSystem.PrintLine(1, strLine);
    		// A fixed ruler line of column numbers, written as is.
    		strLine = "           1         2         3         4         5         6         7         8";
    		Microsoft.VisualBasic.FileSystem.PrintLine(1, strLine);
            for (I = 0; I <= tbSeptic.Rows.Count - 1; I++)
            {
                dr = tbSeptic.Rows[I];
                // First row line: IST at width 3, SPTNAME at width 5, a space, SPTFULLNAME through
                // StringLeft with width 70, then IDSPTTYPE at width 3.
                strLine = mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.CompilerServices.Conversions.ToString(dr["IST"]), 3);
                strLine += mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.CompilerServices.Conversions.ToString(dr["SPTNAME"]), 5);
                strLine += " " + mInputFileEdit_Functions.StringLeft(Microsoft.VisualBasic.CompilerServices.Conversions.ToString(dr["SPTFULLNAME"]), 70);
                // The "##0" pattern prints at least one digit and no decimals: 2 gives "2" and 0
                // gives "0".
                strLine += mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.Strings.Format(dr["IDSPTTYPE"], "##0"), 3);
                Microsoft.VisualBasic.FileSystem.PrintLine(1, strLine);
                // Second row line: SPTQ at width 12, then nine more fields at width 8, all using
                // "###0.000", so 12.5 becomes "12.500".
                strLine = mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.Strings.Format(dr["SPTQ"], "###0.000"), 12);
                strLine += mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.Strings.Format(dr["BOD"], "###0.000"), 8);
                strLine += mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.Strings.Format(dr["TSS"], "###0.000"), 8);
                strLine += mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.Strings.Format(dr["TN"], "###0.000"), 8);
                strLine += mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.Strings.Format(dr["NH4"], "###0.000"), 8);
                strLine += mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.Strings.Format(dr["NO3"], "###0.000"), 8);
                strLine += mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.Strings.Format(dr["NO2"], "###0.000"), 8);
                strLine += mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.Strings.Format(dr["ORGN"], "###0.000"), 8);
                strLine += mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.Strings.Format(dr["TP"], "###0.000"), 8);
                strLine += mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.Strings.Format(dr["PO4"], "###0.000"), 8);
                Microsoft.VisualBasic.FileSystem.PrintLine(1, strLine);
                // Third row line: ORGP at width 12, then FCOLI with one decimal at width 11, so
                // 1000000 becomes "1000000.0".
                strLine = mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.Strings.Format(dr["ORGP"], "###0.000"), 12);
                strLine += mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.Strings.Format(dr["FCOLI"], "########0.0"), 11);
                Microsoft.VisualBasic.FileSystem.PrintLine(1, strLine);
            }
            Microsoft.VisualBasic.FileSystem.FileClose(1);

            File.SetAttributes(mRunSwat_Variables.m_wsnTextInOut, FileAttributes.Normal);
            System.IO.File.Copy(strFile, mRunSwat_Variables.m_wsnTextInOut + "\\septwq.dat", true);
            Microsoft.VisualBasic.FileSystem.FileClose(1);
         }
         catch(Exception ex)
         {
            Microsoft.VisualBasic.FileSystem.FileClose(1);
         }
        }

 /// <summary>
 /// Reads the sno rows for subbasin intSub through cnSwatInput. It writes five lines of ten values
 /// from the first matching row into a .sno file in m_wsnTextInOut, creating that folder if it is
 /// missing. The query runs before the try, so a database error reaches the caller; later failures
 /// close file number 2 and show the message.
 /// </summary>
 public static void PrintSnoFile(int intSub)
    {
        // Prints the snow melt file. Each call is for a subbasin. An entry exists for each sno file location

        OleDbDataAdapter adptr;
        OleDbCommand cmd;
        int J;
        DataRow[] dr;
        //
        FileSystemObject tmpObj = new FileSystemObjectClass();
        // intSub is an int, so the text added to the SQL is only digits with an optional minus
        // sign.
        cmd = new OleDbCommand("SELECT * FROM sno WHERE SUBBASIN = " + Microsoft.VisualBasic.CompilerServices.Conversions.ToString(intSub) + ";", mRunSwat_Variables.cnSwatInput);
        adptr = new OleDbDataAdapter(cmd);
        DataTable tbSnow = new DataTable();
        // Fill opens cnSwatInput if it is closed and closes it again afterward; a connection that
        // was already open stays open.
        adptr.Fill(tbSnow);
    try{
        // Applies the same filter again to the filled table; dr[0] below is the first match. With
        // no match, dr is empty, dr[0] throws, and the catch reports it.
        dr = tbSnow.Select("SUBBASIN = " + Microsoft.VisualBasic.CompilerServices.Conversions.ToString(intSub));
        
        string intStr = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(intSub);
        // The base name comes from sStringFname. An empty result ends the call before any folder
        // or file is created.
        string strTemp = mInputFileEdit_Functions.sStringFname(intStr);
        if (Microsoft.VisualBasic.Strings.StrComp(strTemp, "", CompareMethod.Binary) == 0)
        {
            return;
        }
        strTemp = strTemp + ".sno";
        
        // check if output directory exists. If not, create output directory
        tmpObj = (FileSystemObject)Microsoft.VisualBasic.Interaction.CreateObject("Scripting.FileSystemObject", "");
        if (tmpObj.FolderExists(mRunSwat_Variables.m_wsnTextInOut) != true)
            tmpObj.CreateFolder(mRunSwat_Variables.m_wsnTextInOut);
        
        // Create the .sno file. Fill it with the values from the file location that correspond to the subbasin
        string strString;
        string strFname = mRunSwat_Variables.m_wsnTextInOut + "\\" + strTemp;
        // Output mode creates or truncates the .sno file. Number 2 is used, so nothing else may
        // hold number 2 open during this call.
        Microsoft.VisualBasic.FileSystem.FileOpen(2, strFname, Microsoft.VisualBasic.OpenMode.Output, Microsoft.VisualBasic.OpenAccess.Default, Microsoft.VisualBasic.OpenShare.Default, -1);
        strString = "";
        // Each of the five loops reads the columns made from one prefix plus 1 to 10 (SFTMP1 to
        // SFTMP10 here). Each value is formatted "#0.000" and joined at width 8, so -1.5 becomes
        // "-1.500", and each prefix gives one line of ten fields.
        for (J = 1; J <= 10; J++)
        {
            strString = strString + mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.Strings.Format(dr[0]["SFTMP" + Microsoft.VisualBasic.CompilerServices.Conversions.ToString(J)], "#0.000"), 8);
        }
        Microsoft.VisualBasic.FileSystem.PrintLine(2, strString);
        strString = "";
        // The second line uses SMTMP1 to SMTMP10; the loops that follow use SMFMX, SMFMN and TIMP
        // in the same way.
        for (J = 1; J <= 10; J++)
        {
            strString = strString + mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.Strings.Format(dr[0]["SMTMP" + Microsoft.VisualBasic.CompilerServices.Conversions.ToString(J)], "#0.000"), 8);
        }
        Microsoft.VisualBasic.FileSystem.PrintLine(2, strString);
        strString = "";
        for (J = 1; J <= 10; J++)
        {
            strString = strString + mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.Strings.Format(dr[0]["SMFMX" + Microsoft.VisualBasic.CompilerServices.Conversions.ToString(J)], "#0.000"), 8);
        }
        Microsoft.VisualBasic.FileSystem.PrintLine(2, strString);
        strString = "";
        for (J = 1; J <= 10; J++)
        {
            strString = strString + mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.Strings.Format(dr[0]["SMFMN" + Microsoft.VisualBasic.CompilerServices.Conversions.ToString(J)], "#0.000"), 8);
        }
        Microsoft.VisualBasic.FileSystem.PrintLine(2, strString);
        strString = "";
        for (J = 1; J <= 10; J++)
        {
            strString = strString + mInputFileEdit_Functions.StringRight(Microsoft.VisualBasic.Strings.Format(dr[0]["TIMP" + Microsoft.VisualBasic.CompilerServices.Conversions.ToString(J)], "#0.000"), 8);
        }
        Microsoft.VisualBasic.FileSystem.PrintLine(2, strString);
        // Closing flushes all five lines to the .sno file.
        Microsoft.VisualBasic.FileSystem.FileClose(2);
    }
    catch(Exception ex)
    {
        // File number 2 is closed before the message box, so a failure part-way through writing
        // does not leave it open.
        Microsoft.VisualBasic.FileSystem.FileClose(2);
        Microsoft.VisualBasic.Interaction.MsgBox(ex.Message,MsgBoxStyle.Information,"ArcSWAT");
    }
    }
    }
}
