Imports System.Windows.Forms

Partial Public Class WatershedDelineationTests

    <Fact>
    Public Sub SavedProjectReopensWithItsStepsDone()
        Dim sWork As String = Nothing
        Dim frm As Form = StreamsDefined(sWork)
        Dim sDem As String = Ctl(frm, "txtDemPath").Text
        Dim sArea As String = Ctl(frm, "txtThresholdArea").Text
        ' Exiting hides the delineation form so the project save that follows runs with no
        ' delineation form showing.
        Press(frm, "cmdExit")
        Command("SWAT_PM2.comSaveProj").OnClick()

        ' A new session: the settings are only in the map document.
        gxdic.RemoveAll()
        gxe_btnIDClicked = 0
        m_App.OpenDocument(Local(sWork & "\Basin.mxd"))
        ' The DEM path comes back only through OpenDocument, which hands each persisting extension
        ' its stream from the .mxd.
        Assert.Equal(sDem, CStr(gxdic.Item(mxePST.ePST_txtDemPath)))
        Assert.Equal(CInt(mxeBTN.mxeBTN_strDef), CInt(gxe_btnIDClicked))

        ' The form reopens on the restored settings: steps up to outlet selection are enabled,
        ' while subbasin parameters still wait for outlets.
        Command("SWAT_WD.ComAutoDelin").OnClick()
        frm = Shown("Watershed Delineation")
        Assert.Equal(sDem, Ctl(frm, "txtDemPath").Text)
        Assert.Equal(sArea, Ctl(frm, "txtThresholdArea").Text)
        For Each s As String In {"cmdFlowDirAndAcc", "cmdStream", "cmdSelect"}
            Assert.True(Ctl(frm, s).Enabled, s)
        Next
        Assert.False(Ctl(frm, "cmdCalSubbainParam").Enabled)
        Assert.Equal("End of stream preprocessing.", m_User.Messages.Last())
    End Sub

End Class
