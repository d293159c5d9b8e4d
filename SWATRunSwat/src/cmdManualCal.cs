/*
 * Provides the "Manual Calibration Helper" command in the SWAT Tools category, which shows the
 * manual calibration form modally. Unlike the commands that scan scenario folders, its Enabled
 * state rests only on the shared mRunSwat_Variables.bSwatRun flag, so it turns on once other code
 * sets that flag. OnCreate stores the host application in the shared m_pApp field.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using ESRI.ArcGIS.Framework;
using ESRI.ArcGIS.SystemUI;
using ESRI.ArcGIS.ADF.CATIDs;

using Microsoft.VisualBasic;

namespace SWAT_RunSwat
{
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("D506F63F-C054-4E1B-B0D4-3B10D4B232CC")]
    [ProgId("SWAT_RunSWAT.cmdManualCal")]
    [ComClass("D506F63F-C054-4E1B-B0D4-3B10D4B232CC", "7555D3DB-5E55-48CD-A3E2-C75C1382A6B8", "AE296043-CA30-49C8-83D0-7E3E5B5BC41B")]
    public class cmdManualCal : ICommand
    {

        public cmdManualCal()
        {
        }

        public int Bitmap
        {
            get
            {
                int Bitmap = default;
                return Bitmap;
            }
        }

        public string Caption
        {
            get
            {
                string Caption = "Manual Calibration Helper";
                return Caption;
            }
        }

        public string Category
        {
            get
            {
                string Category = "SWAT Tools";
                return Category;
            }
        }

        public bool Checked
        {
            get
            {
                bool Checked = default;
                return Checked;
            }
        }

        public bool Enabled
        {
            get
            {
                bool Enabled;
                // No disk or database check is made here; the result simply mirrors bSwatRun each
                // time the host polls.
                if (mRunSwat_Variables.bSwatRun)
                    Enabled = true;
                else
                    Enabled = false;

                return Enabled;
            }
        }

        public int HelpContextID
        {
            get
            {
                int HelpContextID = default;
                return HelpContextID;
            }
        }

        public string HelpFile
        {
            get
            {
                string HelpFile = default;
                return HelpFile;
            }
        }

        public string Message
        {
            get
            {
                string Message = default;
                return Message;
            }
        }

        public string Name
        {
            get
            {
                string Name = "Manual Calibration Helper";
                return Name;
            }
        }

        public void OnClick()
        {
            // Each click replaces the form held in frmManualCalForm with a new instance before
            // showing it modally.
            mRunSwat_Variables.frmManualCalForm = new frmManualCal();
            mRunSwat_Variables.frmManualCalForm.ShowDialog();
        }

        /// <summary>
        /// The cast to IApplication throws if the host passes another object type; each command in
        /// this set writes the same shared m_pApp.
        /// </summary>
        public void OnCreate(object hook)
        {
            // Set hook reference
            mRunSwat_Variables.m_pApp = (IApplication)hook;
        }

        public string Tooltip
        {
            get
            {
                string Tooltip = default;
                return Tooltip;
            }
        }

    }
}
