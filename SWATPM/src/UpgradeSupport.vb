' Keeps one shared instance each of the ArcMap, TLI and ArcCatalog application classes, created by
' the module's field initializers, for any code in this assembly to use.
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports VB = Microsoft.VisualBasic

Namespace SWAT_PM
Module UpgradeSupport

	Friend esriArcMapApplication_definst As ESRI.ArcGIS.ArcMap.Application = New ESRI.ArcGIS.ArcMap.Application()
	Friend TLITLIApplication_definst As TLI.TLIApplication = New TLI.TLIApplication()
	Friend esriArcCatalogApplication_definst As ESRI.ArcGIS.ArcCatalog.Application = New ESRI.ArcGIS.ArcCatalog.Application()
End Module
End Namespace
