Imports OleDb 'Provides classes for accessing a database from a managed environment
Imports System.Math 'Provides constants and static methods for trigonometric, logarithmic, and other common mathematical functions
Imports System.Collections.Generic 'Defines interfaces and classes that define strongly typed generic collections
Imports SWAT_InputFileGen.Module1


Namespace SWAT_InputFileEdit
''' <summary>
''' Dialog that lists the subbasins from the point source or inlet table named by mType. OK opens
''' frmPointSrcEdit for the chosen subbasin.
''' </summary>
Public Class frmSelPtSrc
    Public dsPtSrcInput As DataSet 'Represents an in-memory cache of data.
    Public adpPtSrcInput As OleDbDataAdapter 'Represents a set of data commands and a database connection that are used to fill the DataSet and update a data source.
    Public cbPtSrcInput As OleDbCommandBuilder
    Public cmdPtSrcInput As OleDbCommand 'Represents an SQL statement or stored procedure to execute against a data source.
    Public tbPtSrc As DataTable 'Represents one table of in-memory data.
    Public mLabelText As String 'Allows the label caption in frmSelPtSrc to be set dynamically, e.g. "Select Point Source" or "Select Inlet".
    ''' <summary>
    ''' Must be set before the form loads, because Load puts it into the SELECT as the table name.
    ''' </summary>
    Public mType As String 'Allows the SQL statement in frmSelPtSrc to be modified with "pp" for point source and "ppi" for inlet.

    Private Sub frmSelPtSrc_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim iLastRow As Integer 'The index of the table's last row.

        ' Replaces the shared module connection, so other forms that use cnSwatInput afterwards
        ' use this one.
        cnSwatInput = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_wsnOutGDB) 'Loads a connection to the Tables of the current project geodatabase.
        cnSwatInput.Open() 'Opens a database connection.
        cmdPtSrcInput = New OleDbCommand("SELECT * FROM " & mType & ";", cnSwatInput) 'Stores the point source table to cmdPtSrcInput object.
        cmdPtSrcInput.CommandTimeout = 30 'Determines the waiting time (30 seconds) before terminating the attempt to execute the SQL statement.
        adpPtSrcInput = New OleDbDataAdapter 'Creates new OleDbDataAdapter.
        adpPtSrcInput.SelectCommand = cmdPtSrcInput 'Sets a SQL statement used to select records in the data source.
        dsPtSrcInput = New DataSet 'Creates a new DataSet.
        adpPtSrcInput.Fill(dsPtSrcInput, "tblPtSrc") 'Adds the selected records, from ADO.NET DataAdapter, to the rows in a DataTable object.
        tbPtSrc = dsPtSrcInput.Tables("tblPtSrc") 'Stores DataTable values to tbPtSrc object.
        ' Clearing the list also removes the designer's "Inactive"/"Active" items, so only
        ' subbasin numbers remain.
        cboSubbasin.Items.Clear() 'Removes all items in cboSubbasin.
        ' Holds -1 for an empty table, so the loop below adds nothing.
        iLastRow = tbPtSrc.Rows.Count - 1 'Stores the index of the last DataTable row in tbPtSrc. 

        'Populate the Subbasin items in cboSubbasin from DataTable values.
        For i = 0 To iLastRow
            cboSubbasin.Items.Add(tbPtSrc.Rows(i).Item("SUBBASIN"))
        Next i

        'Sets the label caption in frmSelPtSrc
        lblSelect.Text = mLabelText

        'Check whether the DataTable is empty or not. 
        If tbPtSrc.Rows.Count < 1 Then
            ' The message is chosen from the form caption, not from mType or mLabelText.
            If frmSelPtSrcForm.Text = "Select Inlet" Then
                MsgBox("There are no inlets in the watershed.", vbInformation, "ArcSWAT")
            Else
                MsgBox("There are no point sources in the watershed.", vbInformation, "ArcSWAT")
            End If
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' The chosen subbasin goes into module-level valCurrPtSrc before the edit form is created.
        valCurrPtSrc = cboSubbasin.SelectedItem 'Sets selected cboSubbasin value to valCurrPtSrc.

        ' Any mType other than "pp" opens the inlet version.
        If mType = "pp" Then 'Open frmPointSrcEdit form with point source options
            frmPointSrcEditForm = New frmPointSrcEdit()
            frmPointSrcEditForm.Text = "Edit Point Source Inputs" 'Sets the text to Edit Point Source Inputs.
            frmPointSrcEditForm.mLabelText = "Select Point Source Data Type" 'Sets the label caption form value.
            frmPointSrcEditForm.mType = "pp" 'Sets the SQL statement value.
            ' ShowDialog blocks until the edit form closes. This dialog then stays open for
            ' another pick.
            frmPointSrcEditForm.ShowDialog() 'Show the form.
        Else 'Open frmPointSrcEdit form with inlet options
            frmPointSrcEditForm = New frmPointSrcEdit()
            frmPointSrcEditForm.Text = "Edit Inlet Inputs" 'Sets the text to Edit Inlet Inputs.
            frmPointSrcEditForm.mLabelText = "Select Inlet Data Type" 'Sets the label caption form value.
            frmPointSrcEditForm.mType = "ppi" 'Sets the SQL statement value.
            frmPointSrcEditForm.ShowDialog() 'Show the form.
        End If
    End Sub

    Private Sub cmdcancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Closes the connection opened in Load.
        cnSwatInput.Close() 'Closes the database connection.
        ' Closes whichever form is active, which is this dialog while its own Cancel button is
        ' being clicked.
        Me.Close() 'Close the form.
    End Sub

    Private Sub cboSubbasin_SelectedValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboSubbasin.SelectedValueChanged
        'Enable cmdOK button when cboSubbasin is selected.
        If cboSubbasin.Text <> "" Then
            cmdOK.Enabled = True
            Exit Sub
        End If
        'Disable cmdOK button when cboSubbasin has no value.
        cmdOK.Enabled = False
    End Sub

    ''' <summary>
    ''' Activated runs after Load has shown its message, so an empty table closes the dialog as soon
    ''' as it appears. It also runs again each time the dialog is reactivated.
    ''' </summary>
    Private Sub frmSelPtSrc_Activated(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        'Check whether the DataTable is empty or not. 
        If tbPtSrc.Rows.Count < 1 Then
            'Close the connection
            cnSwatInput.Close()
            'Close the form
            Me.Close()
        End If
    End Sub
End Class
End Namespace
