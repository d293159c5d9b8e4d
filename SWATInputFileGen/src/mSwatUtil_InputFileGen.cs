using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ESRI.ArcGIS.ArcMapUI;
using ESRI.ArcGIS.Carto;
using ESRI.ArcGIS.DataSourcesGDB;
using ESRI.ArcGIS.Geodatabase;
using ESRI.ArcGIS.Geometry;

namespace SWAT_InputFileGen
{
	/// <summary>
	/// Workspace and map helpers of the input table writer.
	/// </summary>
	[StandardModule]
	public sealed class mSwatUtil_InputFileGen
	{
		/// <summary>
		/// Opens the personal geodatabase at connString; on error a message and null.
		/// </summary>
		public static IWorkspace openAccessWorkspace(string connString)
		{
			try
			{
				IWorkspaceFactory pWorkspaceFactory = new AccessWorkspaceFactoryClass();
				return pWorkspaceFactory.OpenFromFile(connString, 0);
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Interaction.MsgBox(Information.Err().Description, MsgBoxStyle.Information, "openAccessWorkspace");
				ProjectData.ClearProjectError();
				return null;
			}
		}

		/// <summary>
		/// The spatial reference of the "Watershed" layer of the focus map; null when there is no
		/// such layer or its coordinate system is unknown.
		/// </summary>
		public static ISpatialReference GiveSpatRef()
		{
			IMap pMap = ((IMxDocument)Module1.m_pApp.Document).FocusMap;
			for (int i = 0; i < pMap.LayerCount; i++)
			{
				IFeatureLayer pFeatureLayer = pMap.Layer(i) as IFeatureLayer;
				if (pFeatureLayer != null && pFeatureLayer.Name == "Watershed" && pFeatureLayer.FeatureClass != null)
				{
					ISpatialReference pSpatRef = ((IGeoDataset)pFeatureLayer.FeatureClass).SpatialReference;
					if (pSpatRef is IUnknownCoordinateSystem)
					{
						return null;
					}
					return pSpatRef;
				}
			}
			return null;
		}
	}
}
