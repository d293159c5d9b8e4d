Namespace SWAT_RunSwat
''' <summary>
''' Auto Calibration and Uncertainty Analysis: the Sensitivity Analysis form (frmSa) with the runs of
''' a calibration (iclb 2) on the observed data, written to and run in the scenario's
''' TxtInOut\AutoCal folder, where ReRun Calibrated Model finds bestpar.out.
''' </summary>
Partial Public Class frmAutoCal

End Class
End Namespace
