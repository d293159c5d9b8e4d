''' <summary>
''' Upgrades an existing project database in place. Most table-upgrade methods add columns to one
''' table with ALTER TABLE, and sometimes drop columns first, then fill the new columns with
''' defaults through an UPDATE that has no WHERE clause. Most range methods read a whole range table
''' once and insert a descriptive row only for parameter names not already present. Input tables go
''' through cnSwatInput and parameter and range tables through cnSwatParam, and both connections
''' must be open when a method starts. Columns must exist before anything writes to them:
''' UpdateMgt2_OP_NUM and UpdateOpSch_OP_NUM fill OP_NUM, and UpdateOpSch_OP_NUM matches rows on the
''' ID column that UpdateOpSchedules_2005To2009 adds. Most methods catch exceptions and show them in
''' a message box, so a failure ends that method but not its caller, while the methods without a Try
''' pass exceptions up.
''' </summary>
Module mDatabaseUpdateFunctions

    ''' <summary>
    ''' Rebuilds sno from scratch: it drops any existing sno, creates it with SUBBASIN plus ten
    ''' numbered columns for each of five snow parameters, inserts one row per subbasin row and sets
    ''' fixed defaults in every column. Because the whole body is inside one Try, a failure after
    ''' the DROP leaves sno missing or only partly filled, and the only trace is the message box.
    ''' </summary>
    Public Sub MakeSno()
        Try
            'the sno table has different field names and has to be manually update to the new format
            Dim strSQL As String
            ' sub is read only to count its rows. No value from this result reaches sno, so
            ' dt.Rows.Count alone decides how many rows are inserted later.
            strSQL = "SELECT SUBBASIN from sub ORDER by SUBBASIN;"
            Dim cmd As New OleDb.OleDbCommand(strSQL, cnSwatInput)
            Dim da As New OleDb.OleDbDataAdapter(cmd)
            Dim dt As New DataTable
            da.Fill(dt)

            ' The table is dropped rather than altered, so any values already stored in an old sno
            ' are lost. CREATE TABLE below would fail if a table with this name still existed.
            If AccessTableExistsPM(cnSwatInput, "sno") = True Then
                strSQL = "DROP TABLE sno;"
                cmd = New OleDb.OleDbCommand(strSQL, cnSwatInput)
                cmd.CommandTimeout = 30
                cmd.ExecuteNonQuery()
            End If

            'Make sno
            strSQL = "CREATE TABLE sno (SUBBASIN Long"
            For i = 1 To 10
                strSQL = strSQL & ", SFTMP" & i & " float"
            Next
            For i = 1 To 10
                strSQL = strSQL & ", SMTMP" & i & " float"
            Next
            For i = 1 To 10
                strSQL = strSQL & ", SMFMX" & i & " float"
            Next
            For i = 1 To 10
                strSQL = strSQL & ", SMFMN" & i & " float"
            Next
            For i = 1 To 10
                strSQL = strSQL & ", TIMP" & i & " float"
            Next
            strSQL = strSQL & ");"
            cmd = New OleDb.OleDbCommand(strSQL, cnSwatInput)
            cmd.CommandTimeout = 30
            cmd.ExecuteNonQuery()

            ' SUBBASIN values come from the loop position, not from the values read from sub. With
            ' three rows in sub the statements insert 1, 2 and 3 in that order. Every other column
            ' is left empty until the UPDATE below fills it.
            For ipar = 0 To dt.Rows.Count - 1
                strSQL = "INSERT INTO SNO (SUBBASIN) VALUES (" & ipar + 1 & ");"
                cmd = New OleDb.OleDbCommand(strSQL, cnSwatInput)
                cmd.CommandTimeout = 30
                cmd.ExecuteNonQuery()
            Next
            'Update values
            strSQL = "UPDATE SNO SET SFTMP1 = 1"
            ' The loop starts at 2 because SFTMP1 is already in the seed string. This way the
            ' comma separators line up and the result reads "SET SFTMP1 = 1, SFTMP2 = 1, ...,
            ' SFTMP10 = 1, SMTMP1 = 0.5, ...".
            For i = 2 To 10
                strSQL = strSQL & ", SFTMP" & i & " = 1"
            Next
            For i = 1 To 10
                strSQL = strSQL & ", SMTMP" & i & " = 0.5"
            Next
            For i = 1 To 10
                strSQL = strSQL & ", SMFMX" & i & " = 4.5"
            Next
            For i = 1 To 10
                strSQL = strSQL & ", SMFMN" & i & " = 4.5"
            Next
            For i = 1 To 10
                strSQL = strSQL & ", TIMP" & i & " = 1"
            Next

            ' With no WHERE clause the defaults go into every sno row just inserted: 1 for SFTMP
            ' and TIMP, 0.5 for SMTMP, and 4.5 for both SMFMX and SMFMN.
            strSQL = strSQL & ";"
            cmd = New OleDb.OleDbCommand(strSQL, cnSwatInput)
            cmd.CommandTimeout = 30
            cmd.ExecuteNonQuery()


        Catch ex As Exception
            ' Any failure in the drop, create, insert or update ends up here. The method returns
            ' normally afterwards, so callers cannot tell that sno was not rebuilt.
            MsgBox(ex.Message & " Unable to upgrade the sno table.", MsgBoxStyle.Information, "ArcSWAT")
        End Try

    End Sub

    ''' <summary>
    ''' Adds SUBSNOW to the sub table, sets it to 0 in every row, and then rebuilds sno through
    ''' MakeSno. Because all three steps share one Try, MakeSno runs only when both the column add
    ''' and the update succeed.
    ''' </summary>
    Public Sub UpdateSubTable_2009_93_7()
        Try

            'Add fields
            Dim CmdSub As OleDb.OleDbCommand
            ' ALTER TABLE ADD COLUMN fails when SUBSNOW already exists. Control then jumps to the
            ' Catch, so running this twice shows a message and skips the sno rebuild.
            CmdSub = New OleDb.OleDbCommand("ALTER TABLE Sub ADD COLUMN SUBSNOW long;", cnSwatInput)
            CmdSub.CommandTimeout = 30
            CmdSub.ExecuteNonQuery()

            ' Without this UPDATE, existing sub rows would hold NULL in the new column. The
            ' statement sets 0 in every row.
            Dim strSQL = "UPDATE sub SET " & _
                      "SUBSNOW = 0;"

            CmdSub = New OleDb.OleDbCommand(strSQL, cnSwatInput)
            CmdSub.CommandTimeout = 30
            CmdSub.ExecuteNonQuery()

            'Update sno table
            Call MakeSno()

        Catch ex As Exception
            MsgBox(ex.Message & " Unable to upgrade the sub table.", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Adds ten numbered PPERCO_SUB columns to chm and sets each to 10 in every row. If one ALTER
    ''' in the loop fails, the columns added before it stay, the rest are not added, and the UPDATE
    ''' never runs.
    ''' </summary>
    Public Sub UpdateChmTable_2009_93_7()

        Try

            'Add fields
            Dim CmdChm As OleDb.OleDbCommand
            ' ipar runs from 1 to 10, so the loop adds PPERCO_SUB1 through PPERCO_SUB10 as Long
            ' columns.
            For ipar = 1 To 10
                CmdChm = New OleDb.OleDbCommand("ALTER TABLE Chm ADD COLUMN PPERCO_SUB" & ipar & " long;", cnSwatInput)
                CmdChm.CommandTimeout = 30
                CmdChm.ExecuteNonQuery()
            Next ipar

            'Update values
            Dim strSQL As String
            ' The seed names column 1 and the loop appends columns 2 to 10. The finished statement
            ' reads "UPDATE chm SET PPERCO_SUB1= 10, PPERCO_SUB2 = 10, ..., PPERCO_SUB10 = 10;".
            strSQL = "UPDATE chm SET PPERCO_SUB1= 10"
            For i = 2 To 10
                strSQL = strSQL & ", PPERCO_SUB" & i & " = 10"
            Next

            strSQL = strSQL & ";"

            CmdChm = New OleDb.OleDbCommand(strSQL, cnSwatInput)
            CmdChm.CommandTimeout = 30
            CmdChm.ExecuteNonQuery()


        Catch ex As Exception
            MsgBox(ex.Message & " Unable to upgrade the chm table.", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Adds BM_DIEOFF to the named crop table in the parameter database and sets it to 0.1 in every
    ''' row. There is no Try, so an existing column or a missing table throws to the caller.
    ''' </summary>
    Public Sub UpdateCropTableTo_V212(ByRef strTable As String)

        Dim CmdCrop As OleDb.OleDbCommand
        ' strTable is pasted directly into the SQL text. It must therefore be a plain table name
        ' that the database accepts as written. The method does not assign to it, even though it
        ' is passed ByRef.
        CmdCrop = New OleDb.OleDbCommand("ALTER TABLE " & strTable & " ADD COLUMN BM_DIEOFF float;", cnSwatParam)
        CmdCrop.CommandTimeout = 30
        CmdCrop.ExecuteNonQuery()

        Dim strSQL = "UPDATE " & strTable & " SET " & _
                  "BM_DIEOFF = 0.1;"

        CmdCrop = New OleDb.OleDbCommand(strSQL, cnSwatParam)
        CmdCrop.CommandTimeout = 30
        CmdCrop.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Adds the range row for BM_DIEOFF to croprng when no row with that CRNAME exists. Calling it
    ''' again inserts nothing, and it has no Try, so database errors reach the caller.
    ''' </summary>
    Public Sub UpdateCropRng()
        Dim daParams As New OleDb.OleDbDataAdapter
        Dim CmdParams As New OleDb.OleDbCommand("SELECT * FROM croprng;", cnSwatParam)
        Dim dtParams As New DataTable
        daParams.SelectCommand = CmdParams
        ' The whole table is loaded into memory once. Every later existence check in this method
        ' runs against this snapshot, not against the database.
        daParams.Fill(dtParams)
        Dim drPar As DataRow()
        ' DataTable.Select takes a filter expression, so the check is an exact match on the CRNAME
        ' value. An empty array means no row exists yet and the insert is needed.
        drPar = dtParams.Select("CRNAME = 'BM_DIEOFF'")
        If drPar.Length = 0 Then
            ' The new row carries CNUM 45 and the range 0 to 1. The insert names only these five
            ' columns, so croprng must accept the rest as empty or defaulted.
            CmdParams = New OleDb.OleDbCommand("INSERT INTO croprng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (45, 'BM_DIEOFF', 0, 1, 'Biomass die-off fraction')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

    End Sub
    ''' <summary>
    ''' Adds DIS_STREAM to hru and sets it to 0 in every row. There is no Try, so an existing column
    ''' throws to the caller before the UPDATE runs.
    ''' </summary>
    Public Sub UpdateHruTableTo_V212()

        Dim CmdHru As OleDb.OleDbCommand
        CmdHru = New OleDb.OleDbCommand("ALTER TABLE Hru ADD COLUMN DIS_STREAM float;", cnSwatInput)
        CmdHru.CommandTimeout = 30
        CmdHru.ExecuteNonQuery()

        Dim strSQL = "UPDATE hru SET " & _
                  "DIS_STREAM = 0;"

        CmdHru = New OleDb.OleDbCommand(strSQL, cnSwatInput)
        CmdHru.CommandTimeout = 30
        CmdHru.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Adds LAT_ORGN and LAT_ORGP to gw and zeroes both in every row. If the first ALTER fails, the
    ''' second one and the UPDATE are skipped. If only the second fails, LAT_ORGN stays added but is
    ''' never filled.
    ''' </summary>
    Public Sub UpdateGWTable_2009_93_7()

        Try

            'Add fields
            Dim CmdGw As OleDb.OleDbCommand
            CmdGw = New OleDb.OleDbCommand("ALTER TABLE Gw ADD COLUMN LAT_ORGN float;", cnSwatInput)
            CmdGw.CommandTimeout = 30
            CmdGw.ExecuteNonQuery()

            CmdGw = New OleDb.OleDbCommand("ALTER TABLE Gw ADD COLUMN LAT_ORGP float;", cnSwatInput)
            CmdGw.CommandTimeout = 30
            CmdGw.ExecuteNonQuery()

            'Update values
            Dim strSQL = "UPDATE gw SET " & _
                      "LAT_ORGN = 0, " & _
                      "LAT_ORGP = 0;"

            CmdGw = New OleDb.OleDbCommand(strSQL, cnSwatInput)
            CmdGw.CommandTimeout = 30
            CmdGw.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox(ex.Message & " Unable to upgrade the gw table to SWAT 2009.93.7", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Adds eight columns to hru and fills them with defaults. CF and CFH get 1.0, CFDEC gets 0.055
    ''' and the five concentration columns get 0. The ALTERs run one after another, so a failure
    ''' partway leaves the earlier columns in place and skips the UPDATE.
    ''' </summary>
    Public Sub UpdateHruTable_2009_93_7()

        Try

            'Add fields
            Dim CmdHru As OleDb.OleDbCommand
            CmdHru = New OleDb.OleDbCommand("ALTER TABLE Hru ADD COLUMN CF float;", cnSwatInput)
            CmdHru.CommandTimeout = 30
            CmdHru.ExecuteNonQuery()

            CmdHru = New OleDb.OleDbCommand("ALTER TABLE Hru ADD COLUMN CFH float;", cnSwatInput)
            CmdHru.CommandTimeout = 30
            CmdHru.ExecuteNonQuery()

            CmdHru = New OleDb.OleDbCommand("ALTER TABLE Hru ADD COLUMN CFDEC float;", cnSwatInput)
            CmdHru.CommandTimeout = 30
            CmdHru.ExecuteNonQuery()

            CmdHru = New OleDb.OleDbCommand("ALTER TABLE Hru ADD COLUMN SED_CON float;", cnSwatInput)
            CmdHru.CommandTimeout = 30
            CmdHru.ExecuteNonQuery()

            CmdHru = New OleDb.OleDbCommand("ALTER TABLE Hru ADD COLUMN ORGN_CON float;", cnSwatInput)
            CmdHru.CommandTimeout = 30
            CmdHru.ExecuteNonQuery()

            CmdHru = New OleDb.OleDbCommand("ALTER TABLE Hru ADD COLUMN ORGP_CON float;", cnSwatInput)
            CmdHru.CommandTimeout = 30
            CmdHru.ExecuteNonQuery()

            CmdHru = New OleDb.OleDbCommand("ALTER TABLE Hru ADD COLUMN SOLN_CON float;", cnSwatInput)
            CmdHru.CommandTimeout = 30
            CmdHru.ExecuteNonQuery()

            CmdHru = New OleDb.OleDbCommand("ALTER TABLE Hru ADD COLUMN SOLP_CON float;", cnSwatInput)
            CmdHru.CommandTimeout = 30
            CmdHru.ExecuteNonQuery()

            'Update values
            Dim strSQL = "UPDATE hru SET " & _
                      "CF = 1.0, " & _
                      "CFH = 1.0, " & _
                      "CFDEC = 0.055, " & _
                      "SED_CON = 0, " & _
                      "ORGN_CON = 0, " & _
                      "ORGP_CON = 0, " & _
                      "SOLN_CON = 0, " & _
                      "SOLP_CON = 0;"

            ' This one UPDATE covers all eight columns added above. It therefore depends on every
            ' ALTER having succeeded, because naming a missing column makes it fail.
            CmdHru = New OleDb.OleDbCommand(strSQL, cnSwatInput)
            CmdHru.CommandTimeout = 30
            CmdHru.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox(ex.Message & " Unable to upgrade the hru table to SWAT 2009.", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Adds EVPOT to hru and sets it to 0.5 in every row. The whole method shares one Try, so a
    ''' second run fails at the ALTER and shows the message instead.
    ''' </summary>
    Public Sub UpdateHruTable_2005To2009()

        Try

            'Add fields
            Dim CmdHru As OleDb.OleDbCommand
            CmdHru = New OleDb.OleDbCommand("ALTER TABLE Hru ADD COLUMN EVPOT float;", cnSwatInput)
            CmdHru.CommandTimeout = 30
            CmdHru.ExecuteNonQuery()

            Dim strSQL = "UPDATE hru SET " & _
                      "EVPOT = 0.5;"

            CmdHru = New OleDb.OleDbCommand(strSQL, cnSwatInput)
            CmdHru.CommandTimeout = 30
            CmdHru.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox(ex.Message & " Unable to upgrade the hru table to SWAT 2009. Plesae check if your SWAT 2005 tables are in the  latest ArcSWAT 2.3.4 format.", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Inserts the DIS_STREAM row into hrurng, with range 0 to 100000, when no row has that HNAME.
    ''' There is no Try, so errors go to the caller.
    ''' </summary>
    Public Sub UpdateHruRng()

        Dim daParams As New OleDb.OleDbDataAdapter
        Dim CmdParams As New OleDb.OleDbCommand("SELECT * FROM hrurng;", cnSwatParam)
        Dim dtParams As New DataTable
        daParams.SelectCommand = CmdParams
        daParams.Fill(dtParams)
        Dim drPar As DataRow()
        ' hrurng keys parameters by HNAME, unlike most other range tables here, which use CRNAME.
        drPar = dtParams.Select("HNAME = 'DIS_STREAM'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO hrurng (HNAME, MIN_, MAX_, DEF) VALUES ('DIS_STREAM', 0, 100000, 'Average distance to stream (m)')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

    End Sub
    ''' <summary>
    ''' Adds the LAT_ORGN and LAT_ORGP rows to gwrng when they are missing. Each name is checked
    ''' separately, so running it again fills in only the one that is absent.
    ''' </summary>
    Public Sub UpdateGwRng_2009_93_7()

        Try
            Dim daParams As New OleDb.OleDbDataAdapter
            Dim CmdParams As New OleDb.OleDbCommand("SELECT * FROM gwrng;", cnSwatParam)
            Dim dtParams As New DataTable
            daParams.SelectCommand = CmdParams
            daParams.Fill(dtParams)
            Dim drPar As DataRow()

            ' Both checks use the snapshot filled above. That causes no duplicates because each
            ' name is checked and inserted at most once per call.
            drPar = dtParams.Select("CRNAME = 'LAT_ORGN'")
            If drPar.Length = 0 Then
                ' Both new gwrng rows are written with CNUM 14 and POS 14 and a range of 0 to 200.
                ' They differ only in CRNAME and description.
                CmdParams = New OleDb.OleDbCommand("INSERT INTO gwrng (CNUM, CRNAME, MIN_, MAX_, POS, DEF) VALUES (14, 'LAT_ORGN', 0, 200, 14, 'Organic N in the base flow (mg/l)')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'LAT_ORGP'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO gwrng (CNUM, CRNAME, MIN_, MAX_, POS, DEF) VALUES (14, 'LAT_ORGP', 0, 200, 14, 'Organic P in the base flow (mg/l)')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

        Catch ex As Exception
            MsgBox(ex.Message & ": Unable to updated gwrng table.", MsgBoxStyle.Information, "ArcSWAT")
        End Try

    End Sub
    ''' <summary>
    ''' Adds a single chmrng row named PPERCO_SUB, with range 10 to 17.5, when none exists. It also
    ''' supplies MOFLAG, TYPE, FORMAT and TITLE values that the other range inserts here leave out.
    ''' </summary>
    Public Sub UpdateChmRng_2009_93_7()

        Try
            Dim daParams As New OleDb.OleDbDataAdapter
            Dim CmdParams As New OleDb.OleDbCommand("SELECT * FROM chmrng;", cnSwatParam)
            Dim dtParams As New DataTable
            daParams.SelectCommand = CmdParams
            daParams.Fill(dtParams)
            Dim drPar As DataRow()

            ' Only the name PPERCO_SUB is looked up, without a number. The check therefore does
            ' not depend on the ten numbered chm columns.
            drPar = dtParams.Select("CRNAME = 'PPERCO_SUB'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO chmrng (CRNAME, MIN_, MAX_, MOFLAG, TYPE, FORMAT, TITLE, DEF) VALUES ('PPERCO_SUB', 10, 17.5, 0, 0, 0, 'a', '[OPTIONAL] Phosphorus percolation coefficient.')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

        Catch ex As Exception
            MsgBox(ex.Message & ": Unable to updated chmrng table.", MsgBoxStyle.Information, "ArcSWAT")
        End Try

    End Sub
    ''' <summary>
    ''' Inserts the nine hrurng rows that describe EVPOT and the eight columns added by
    ''' UpdateHruTable_2009_93_7. Each row is inserted only if its HNAME is missing from the
    ''' snapshot.
    ''' </summary>
    Public Sub UpdateHruRng_2009()
        Try

            'check if the table has been updated and add necessary records to hrurng

            Dim daParams As New OleDb.OleDbDataAdapter
            Dim CmdParams As New OleDb.OleDbCommand("SELECT * FROM hrurng;", cnSwatParam)
            Dim dtParams As New DataTable
            daParams.SelectCommand = CmdParams
            daParams.Fill(dtParams)
            Dim drPar As DataRow()

            ' EVPOT is inserted without FORMAT and POS. The other eight rows below set both to 0.
            drPar = dtParams.Select("HNAME = 'EVPOT'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO hrurng (HNAME, MIN_, MAX_, DEF) VALUES ('EVPOT', 0, 2, 'Pothole evaporation coefficient')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            ' CF gets a range of 0.5 to 1. Note that the hru default written by
            ' UpdateHruTable_2009_93_7 is 1.0, which is the top of this range.
            drPar = dtParams.Select("HNAME = 'CF'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO hrurng (HNAME, MIN_, MAX_, FORMAT, POS, DEF) VALUES ('CF', 0.5, 1, 0, 0, 'Decomposition response to soil temperature and moisture')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("HNAME = 'CFH'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO hrurng (HNAME, MIN_, MAX_, FORMAT, POS, DEF) VALUES ('CFH', 0.5, 1.5, 0, 0, 'Maximum humification rate')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("HNAME = 'CFDEC'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO hrurng (HNAME, MIN_, MAX_, FORMAT, POS, DEF) VALUES ('CFDEC', 0.5, 1, 0, 0, 'Undistrurbed soil turnover rate under optimum soil water and temperature')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            ' Runs the same check and insert for each concentration parameter. SED_CON allows 0 to
            ' 5000, ORGN_CON 0 to 100, ORGP_CON 0 to 50, SOLN_CON 0 to 10 and SOLP_CON 0 to 3.
            drPar = dtParams.Select("HNAME = 'SED_CON'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO hrurng (HNAME, MIN_, MAX_, FORMAT, POS, DEF) VALUES ('SED_CON', 0, 5000, 0, 0, 'Sediment concentration in runoff, after urban BMP is applied')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("HNAME = 'ORGN_CON'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO hrurng (HNAME, MIN_, MAX_, FORMAT, POS, DEF) VALUES ('ORGN_CON', 0, 100, 0, 0, 'Organic nitrogen concentration in runoff, after urban BMP is applied')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("HNAME = 'ORGP_CON'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO hrurng (HNAME, MIN_, MAX_, FORMAT, POS, DEF) VALUES ('ORGP_CON', 0, 50, 0, 0, 'Organic phosphorus concentration in runoff, after urban BMP is applied')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("HNAME = 'SOLN_CON'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO hrurng (HNAME, MIN_, MAX_, FORMAT, POS, DEF) VALUES ('SOLN_CON', 0, 10, 0, 0, 'Soluble nitrogen concentration un runoff, after urban BMP is applied')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("HNAME = 'SOLP_CON'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO hrurng (HNAME, MIN_, MAX_, FORMAT, POS, DEF) VALUES ('SOLP_CON', 0, 3, 0, 0, 'Soluble phosphorus concentration un runoff, after urban BMP is applied')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

        Catch ex As Exception
            MsgBox(ex.Message & ": Unable to updated hrurng table.", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Adds seventeen columns to bsn and zeroes all of them in every row. There is no Try, so the
    ''' first ALTER that fails throws to the caller and leaves the earlier columns added but
    ''' unfilled.
    ''' </summary>
    Public Sub UpdateBSNTableto_V212()

        Dim CmdBSN As OleDb.OleDbCommand
        CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN DORM_HR float;", cnSwatInput)
        CmdBSN.CommandTimeout = 30
        CmdBSN.ExecuteNonQuery()

        CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN SMXCO float;", cnSwatInput)
        CmdBSN.CommandTimeout = 30
        CmdBSN.ExecuteNonQuery()

        CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN FIXCO float;", cnSwatInput)
        CmdBSN.CommandTimeout = 30
        CmdBSN.ExecuteNonQuery()

        CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN NFIXMX float;", cnSwatInput)
        CmdBSN.CommandTimeout = 30
        CmdBSN.ExecuteNonQuery()

        CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN ANION_EXCL_BSN float;", cnSwatInput)
        CmdBSN.CommandTimeout = 30
        CmdBSN.ExecuteNonQuery()

        CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN CH_ONCO_BSN float;", cnSwatInput)
        CmdBSN.CommandTimeout = 30
        CmdBSN.ExecuteNonQuery()

        CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN CH_OPCO_BSN float;", cnSwatInput)
        CmdBSN.CommandTimeout = 30
        CmdBSN.ExecuteNonQuery()

        CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN HLIFE_NGW_BSN float;", cnSwatInput)
        CmdBSN.CommandTimeout = 30
        CmdBSN.ExecuteNonQuery()

        CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN RCN_SUB_BSN float;", cnSwatInput)
        CmdBSN.CommandTimeout = 30
        CmdBSN.ExecuteNonQuery()

        CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN BC1_BSN float;", cnSwatInput)
        CmdBSN.CommandTimeout = 30
        CmdBSN.ExecuteNonQuery()

        CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN BC2_BSN float;", cnSwatInput)
        CmdBSN.CommandTimeout = 30
        CmdBSN.ExecuteNonQuery()

        CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN BC3_BSN float;", cnSwatInput)
        CmdBSN.CommandTimeout = 30
        CmdBSN.ExecuteNonQuery()

        CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN BC4_BSN float;", cnSwatInput)
        CmdBSN.CommandTimeout = 30
        CmdBSN.ExecuteNonQuery()

        CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN DECR_MIN float;", cnSwatInput)
        CmdBSN.CommandTimeout = 30
        CmdBSN.ExecuteNonQuery()

        CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN ICFAC float;", cnSwatInput)
        CmdBSN.CommandTimeout = 30
        CmdBSN.ExecuteNonQuery()

        CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN RSD_COVCO float;", cnSwatInput)
        CmdBSN.CommandTimeout = 30
        CmdBSN.ExecuteNonQuery()

        CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN BUFF_CF float;", cnSwatInput)
        CmdBSN.CommandTimeout = 30
        CmdBSN.ExecuteNonQuery()

        ' The UPDATE lists exactly the seventeen columns added above. It fails as a whole if any
        ' of them is missing.
        Dim strSQL = "UPDATE bsn SET " & _
                     "DORM_HR = 0, " & _
                     "SMXCO = 0, " & _
                     "FIXCO = 0, " & _
                     "NFIXMX = 0, " & _
                     "ANION_EXCL_BSN = 0, " & _
                     "CH_ONCO_BSN = 0, " & _
                     "CH_OPCO_BSN = 0, " & _
                     "HLIFE_NGW_BSN = 0, " & _
                     "RCN_SUB_BSN = 0, " & _
                     "BC1_BSN = 0, " & _
                     "BC2_BSN = 0, " & _
                     "BC3_BSN = 0, " & _
                     "BC4_BSN = 0, " & _
                     "DECR_MIN = 0, " & _
                     "ICFAC = 0, " & _
                     "RSD_COVCO = 0, " & _
                     "BUFF_CF = 0;"

        CmdBSN = New OleDb.OleDbCommand(strSQL, cnSwatInput)
        CmdBSN.CommandTimeout = 30
        CmdBSN.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Drops BUFF_CF from bsn, adds seven columns and zeroes them. The drop runs first, so a table
    ''' without BUFF_CF fails at once and nothing else in the method runs.
    ''' </summary>
    Public Sub UpdateBSNTable_2005To2009()

        Try

            'Delete fields
            Dim CmdBSN As OleDb.OleDbCommand
            ' This removes BUFF_CF, one of the seventeen columns UpdateBSNTableto_V212 adds. Its
            ' old values are discarded with it.
            CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn DROP COLUMN BUFF_CF;", cnSwatInput)
            CmdBSN.CommandTimeout = 30
            CmdBSN.ExecuteNonQuery()

            'Add fields
            CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN VCRIT float;", cnSwatInput)
            CmdBSN.CommandTimeout = 30
            CmdBSN.ExecuteNonQuery()

            ' CSWAT is added as Long. The other six columns added here are float.
            CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN CSWAT Long;", cnSwatInput)
            CmdBSN.CommandTimeout = 30
            CmdBSN.ExecuteNonQuery()

            CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN RES_STLR_CO float;", cnSwatInput)
            CmdBSN.CommandTimeout = 30
            CmdBSN.ExecuteNonQuery()

            CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN RAMMO_SUB float;", cnSwatInput)
            CmdBSN.CommandTimeout = 30
            CmdBSN.ExecuteNonQuery()

            CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN RCN_SUB float;", cnSwatInput)
            CmdBSN.CommandTimeout = 30
            CmdBSN.ExecuteNonQuery()

            CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN DRYDEP_NH4 float;", cnSwatInput)
            CmdBSN.CommandTimeout = 30
            CmdBSN.ExecuteNonQuery()

            CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN DRYDEP_NO3 float;", cnSwatInput)
            CmdBSN.CommandTimeout = 30
            CmdBSN.ExecuteNonQuery()


            ' The statement also writes FIXCO, which this method does not add. It therefore needs
            ' FIXCO to exist already, as UpdateBSNTableto_V212 leaves it, and any stored FIXCO
            ' values are reset to 0.
            Dim strSQL = "UPDATE bsn SET " & _
                "VCRIT = 0, " & _
                "CSWAT = 0, " & _
                "FIXCO = 0, " & _
                "RES_STLR_CO = 0, " & _
                "RAMMO_SUB = 0, " & _
                "RCN_SUB = 0, " & _
                "DRYDEP_NH4 = 0, " & _
                "DRYDEP_NO3 = 0;"


            CmdBSN = New OleDb.OleDbCommand(strSQL, cnSwatInput)
            CmdBSN.CommandTimeout = 30
            CmdBSN.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox(ex.Message & " Unable to upgrade the bsn table to SWAT 2009. Plesae check if your SWAT 2005 tables are in the  latest ArcSWAT 2.3.4 format.", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Adds ten columns to bsn and fills each with its own default. The ALTERs run in sequence and
    ''' the UPDATE sets all ten at once, so one failure leaves the new columns empty.
    ''' </summary>
    Public Sub UpdateBSNTable_2009_93_5To2009_93_6()

        Try

            'Add fields
            Dim CmdBSN As OleDb.OleDbCommand
            CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN BFLO_DIST float;", cnSwatInput)
            CmdBSN.CommandTimeout = 30
            CmdBSN.ExecuteNonQuery()

            ' IUH is the only Long among these ten columns. Its default of 1 falls inside the 1 to
            ' 2 range that UpdateBsnRng_2009 records.
            CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN IUH Long;", cnSwatInput)
            CmdBSN.CommandTimeout = 30
            CmdBSN.ExecuteNonQuery()

            CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN UHALPHA float;", cnSwatInput)
            CmdBSN.CommandTimeout = 30
            CmdBSN.ExecuteNonQuery()

            CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN EROS_SPL float;", cnSwatInput)
            CmdBSN.CommandTimeout = 30
            CmdBSN.ExecuteNonQuery()

            CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN RILL_MULT float;", cnSwatInput)
            CmdBSN.CommandTimeout = 30
            CmdBSN.ExecuteNonQuery()

            CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN EROS_EXPO float;", cnSwatInput)
            CmdBSN.CommandTimeout = 30
            CmdBSN.ExecuteNonQuery()

            CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN SUBD_CHSED float;", cnSwatInput)
            CmdBSN.CommandTimeout = 30
            CmdBSN.ExecuteNonQuery()

            CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN C_FACTOR float;", cnSwatInput)
            CmdBSN.CommandTimeout = 30
            CmdBSN.ExecuteNonQuery()

            CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN CH_D50 float;", cnSwatInput)
            CmdBSN.CommandTimeout = 30
            CmdBSN.ExecuteNonQuery()

            CmdBSN = New OleDb.OleDbCommand("ALTER TABLE bsn ADD COLUMN SIG_G float;", cnSwatInput)
            CmdBSN.CommandTimeout = 30
            CmdBSN.ExecuteNonQuery()

            ' Defaults written to every row are BFLO_DIST 0.75, IUH 1, UHALPHA 5, EROS_SPL 1,
            ' RILL_MULT 0.7, EROS_EXPO 1.2, SUBD_CHSED 0, C_FACTOR 0.03, CH_D50 50 and SIG_G 1.57.
            Dim strSQL = "UPDATE bsn SET " & _
                "BFLO_DIST = 0.75, " & _
                "IUH = 1, " & _
                "UHALPHA = 5, " & _
                "EROS_SPL = 1, " & _
                "RILL_MULT = 0.7, " & _
                "EROS_EXPO = 1.2, " & _
                "SUBD_CHSED = 0, " & _
                "C_FACTOR = 0.03, " & _
                "CH_D50 = 50, " & _
                "SIG_G = 1.57;"

            CmdBSN = New OleDb.OleDbCommand(strSQL, cnSwatInput)
            CmdBSN.CommandTimeout = 30
            CmdBSN.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox(ex.Message & " Unable to upgrade the bsn table to SWAT 2009.93.6. Plesae check if your SWAT 2009 tables are in the  latest ArcSWAT 2009.93.5 format.", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Adds the seventeen bsnrng rows that match the columns from UpdateBSNTableto_V212, each only
    ''' when its CRNAME is missing. There is no Try, so the first failed insert throws to the caller
    ''' and leaves the earlier inserts in place.
    ''' </summary>
    Public Sub UpdateBsnRng()

        'check if the table has been updated and add necessary records to bsnrng

        Dim daParams As New OleDb.OleDbDataAdapter
        Dim CmdParams As New OleDb.OleDbCommand("SELECT * FROM bsnrng;", cnSwatParam)
        Dim dtParams As New DataTable
        daParams.SelectCommand = CmdParams
        ' Loads the snapshot once. The seventeen Select calls below each test one name against it.
        daParams.Fill(dtParams)
        Dim drPar As DataRow()

        drPar = dtParams.Select("CRNAME = 'DORM_HR'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('DORM_HR', 0, 24, 'Time threshold used to define dormancy')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'SMXCO'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('SMXCO', 0, 10, 'Adjustment factor for maximum curve number S factor')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'FIXCO'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('FIXCO', 0, 1, 'Nitrogen fixation coefficient')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'NFIXMX'")
        If drPar.Length = 0 Then
            ' NFIXMX is the only one of these seventeen rows whose minimum is 1 rather than 0 or a
            ' fraction.
            CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('NFIXMX', 1, 20, 'Maximum daily-n fixation (kg/ha)')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'ANION_EXCL_BSN'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('ANION_EXCL_BSN', 0.01, 1, 'Fraction of porosity from which anions are excluded')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'CH_ONCO_BSN'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('CH_ONCO_BSN', 0, 100, 'Channel organic nitrogen concentration in basin (ppm)')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'CH_OPCO_BSN'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('CH_OPCO_BSN', 0, 100, 'Channel organic phosphorus concentration in basin (ppm)')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'HLIFE_NGW_BSN'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('HLIFE_NGW_BSN', 0, 500, 'Half-life of nitrogen in groundwater (days)')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'RCN_SUB_BSN'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('RCN_SUB_BSN', 0, 2, 'Concentration of nitrate in precipitation (ppm)')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'BC1_BSN'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('BC1_BSN', 0.1, 1, 'Rate constant for biological oxidation of NH3 (1/day)')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'BC2_BSN'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('BC2_BSN', 0.2, 2, 'Rate constant for biological oxidation NO2 to NO3  (1/day)')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'BC3_BSN'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('BC3_BSN', 0.02, 4, 'Rate constant for hydrolosis of organic nitrogen to ammonia (1/day)')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'BC4_BSN'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('BC4_BSN', 0.01, 0.7, 'Rate constant for decay of organic phosphorus to dissolved phosphorus (1/day)')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'DECR_MIN'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('DECR_MIN', 0, 0.5, 'Minimum daily residue decay')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'ICFAC'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('ICFAC', 0, 1, 'C-factor method')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'RSD_COVCO'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('RSD_COVCO', 0.1, 0.5, 'Residue cover factor for computing fraction of cover')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        ' BUFF_CF's range row is still added here, although UpdateBSNTable_2005To2009 drops that
        ' column from bsn. The two methods touch different databases.
        drPar = dtParams.Select("CRNAME = 'BUFF_CF'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('BUFF_CF', 0, 1, 'Fraction of amount channelized or not impacted from flow over the buffer')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

    End Sub
    ''' <summary>
    ''' Inserts seventeen bsnrng rows. Seven describe the columns from UpdateBSNTable_2005To2009 and
    ''' ten describe those from UpdateBSNTable_2009_93_5To2009_93_6, each added only when its CRNAME
    ''' is absent. An exception stops the remaining inserts, and the message box reports it.
    ''' </summary>
    Public Sub UpdateBsnRng_2009()

        Try

            'check if the table has been updated and add necessary records to bsnrng

            Dim daParams As New OleDb.OleDbDataAdapter
            Dim CmdParams As New OleDb.OleDbCommand("SELECT * FROM bsnrng;", cnSwatParam)
            Dim dtParams As New DataTable
            daParams.SelectCommand = CmdParams
            daParams.Fill(dtParams)
            Dim drPar As DataRow()

            drPar = dtParams.Select("CRNAME = 'VCRIT'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('VCRIT', 0, 10, 'Critical velocity')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'CSWAT'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('CSWAT', 0, 1, 'Code for new carbon routines')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'RES_STLR_CO'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('RES_STLR_CO', 0, 1, 'Reservoir sediment settling coefficient')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'RAMMO_SUB'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('RAMMO_SUB', 0, 1, 'Atmospheric deposition of ammonium (mg/l)')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'RCN_SUB'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('RCN_SUB', 0, 2, 'Atmospheric deposition of nitrate (mg/l)')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'DRYDEP_NH4'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('DRYDEP_NH4', 0, 1, 'Atmospheric dry deposition of ammonium (kg/ha/yr)')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'DRYDEP_NO3'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('DRYDEP_NO3', 0, 7, 'Atmospheric dry deposition of nitrates (kg/ha/yr)')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'BFLO_DIST'")
            If drPar.Length = 0 Then
                ' The description text carries the meaning of the end values 0 and 1, so it is
                ' stored together with the numeric range.
                CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('BFLO_DIST', 0, 1, 'Baseflow distribution factor for subdaily simulation. 1:profile of baseflow in a day follows rainfall pattern, 0:baseflow evenly distributed to each time step during a day')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'IUH'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('IUH', 1, 2, 'Unit hydrograph method: 1=triangular UH, 2=gamma function UH')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'UHALPHA'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('UHALPHA', 0.5, 10, 'Alpha coefficient for gamma function unit hydrograph. Required if iuh=2 is selected')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'EROS_SPL'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('EROS_SPL', 0.9, 3.1, 'The splash erosion coefficient ')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'RILL_MULT'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('RILL_MULT', 0.5, 2, 'Multiplier to USLE_K for soil susceptible to rill erosion ')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'EROS_EXPO'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('EROS_EXPO', 1.5, 3, 'An exponent in the overland flow erosion equation')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'SUBD_CHSED'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('SUBD_CHSED', 0, 2, 'Instream sediment routing method')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'C_FACTOR'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('C_FACTOR', 0.001, 0.45, 'Scaling parameter for Cover and management factor in ANSWERS erosion model')", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'CH_D50'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('CH_D50', 10, 100, 'Median particle diameter of main channel bed [mm]')", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'SIG_G'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('SIG_G', 1, 5, 'Geometric standard deviation of particle sizes')", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

        Catch ex As Exception
            MsgBox(ex.Message & ": Unable to update bsnrng table.", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Adds twelve float columns to rte and zeroes them in every row. There is no Try, so an
    ''' existing column throws to the caller.
    ''' </summary>
    Public Sub UpdateRteTableTo_V212()
        Dim CmdRTE As OleDb.OleDbCommand

        CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte ADD COLUMN ICANAL float;", cnSwatInput)
        CmdRTE.CommandTimeout = 30
        CmdRTE.ExecuteNonQuery()

        CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte ADD COLUMN CH_ONCO float;", cnSwatInput)
        CmdRTE.CommandTimeout = 30
        CmdRTE.ExecuteNonQuery()

        CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte ADD COLUMN CH_OPCO float;", cnSwatInput)
        CmdRTE.CommandTimeout = 30
        CmdRTE.ExecuteNonQuery()

        CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte ADD COLUMN CH_SAN float;", cnSwatInput)
        CmdRTE.CommandTimeout = 30
        CmdRTE.ExecuteNonQuery()

        CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte ADD COLUMN CH_SIL float;", cnSwatInput)
        CmdRTE.CommandTimeout = 30
        CmdRTE.ExecuteNonQuery()

        CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte ADD COLUMN CH_CLA float;", cnSwatInput)
        CmdRTE.CommandTimeout = 30
        CmdRTE.ExecuteNonQuery()

        CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte ADD COLUMN CH_VEG float;", cnSwatInput)
        CmdRTE.CommandTimeout = 30
        CmdRTE.ExecuteNonQuery()

        CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte ADD COLUMN CH_RCUR float;", cnSwatInput)
        CmdRTE.CommandTimeout = 30
        CmdRTE.ExecuteNonQuery()

        CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte ADD COLUMN CH_SS float;", cnSwatInput)
        CmdRTE.CommandTimeout = 30
        CmdRTE.ExecuteNonQuery()

        CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte ADD COLUMN CH_FPR float;", cnSwatInput)
        CmdRTE.CommandTimeout = 30
        CmdRTE.ExecuteNonQuery()

        CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte ADD COLUMN CH_EQN float;", cnSwatInput)
        CmdRTE.CommandTimeout = 30
        CmdRTE.ExecuteNonQuery()

        CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte ADD COLUMN CH_CRHT float;", cnSwatInput)
        CmdRTE.CommandTimeout = 30
        CmdRTE.ExecuteNonQuery()

        ' One statement fills all twelve new columns. If any column is missing, no value is
        ' written.
        Dim strSQL = "UPDATE rte SET " & _
                      "ICANAL = 0, " & _
                      "CH_ONCO = 0, " & _
                      "CH_OPCO = 0, " & _
                      "CH_SAN = 0, " & _
                      "CH_SIL = 0, " & _
                      "CH_CLA = 0, " & _
                      "CH_VEG = 0, " & _
                      "CH_RCUR = 0, " & _
                      "CH_SS = 0, " & _
                      "CH_FPR = 0, " & _
                      "CH_EQN = 0, " & _
                      "CH_CRHT = 0;"

        CmdRTE = New OleDb.OleDbCommand(strSQL, cnSwatInput)
        CmdRTE.CommandTimeout = 30
        CmdRTE.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Restructures rte. It drops nine columns, adds nine bank and bed columns and twelve monthly
    ''' columns, re-adds CH_EQN, and zeroes everything it added. All of this runs in one Try, so a
    ''' failure partway leaves the table half converted and shows the message.
    ''' </summary>
    Public Sub UpdateRteTable_2005To2009()

        Try

            'Delete fields
            Dim CmdRTE As OleDb.OleDbCommand
            ' These drops remove nine of the columns that UpdateRteTableTo_V212 adds, CH_EQN among
            ' them. A table that lacks any one of them stops the method at that drop.
            CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte DROP COLUMN CH_SAN;", cnSwatInput)
            CmdRTE.CommandTimeout = 30
            CmdRTE.ExecuteNonQuery()
            CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte DROP COLUMN CH_SIL;", cnSwatInput)
            CmdRTE.CommandTimeout = 30
            CmdRTE.ExecuteNonQuery()
            CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte DROP COLUMN CH_CLA;", cnSwatInput)
            CmdRTE.CommandTimeout = 30
            CmdRTE.ExecuteNonQuery()
            CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte DROP COLUMN CH_VEG;", cnSwatInput)
            CmdRTE.CommandTimeout = 30
            CmdRTE.ExecuteNonQuery()
            CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte DROP COLUMN CH_RCUR;", cnSwatInput)
            CmdRTE.CommandTimeout = 30
            CmdRTE.ExecuteNonQuery()
            CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte DROP COLUMN CH_SS;", cnSwatInput)
            CmdRTE.CommandTimeout = 30
            CmdRTE.ExecuteNonQuery()
            CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte DROP COLUMN CH_FPR;", cnSwatInput)
            CmdRTE.CommandTimeout = 30
            CmdRTE.ExecuteNonQuery()
            CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte DROP COLUMN CH_EQN;", cnSwatInput)
            CmdRTE.CommandTimeout = 30
            CmdRTE.ExecuteNonQuery()
            CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte DROP COLUMN CH_CRHT;", cnSwatInput)
            CmdRTE.CommandTimeout = 30
            CmdRTE.ExecuteNonQuery()

            'Add fields
            CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte ADD COLUMN CH_SIDE float;", cnSwatInput)
            CmdRTE.CommandTimeout = 30
            CmdRTE.ExecuteNonQuery()
            CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte ADD COLUMN CH_BNK_BD float;", cnSwatInput)
            CmdRTE.CommandTimeout = 30
            CmdRTE.ExecuteNonQuery()
            CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte ADD COLUMN CH_BED_BD float;", cnSwatInput)
            CmdRTE.CommandTimeout = 30
            CmdRTE.ExecuteNonQuery()
            CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte ADD COLUMN CH_BNK_KD float;", cnSwatInput)
            CmdRTE.CommandTimeout = 30
            CmdRTE.ExecuteNonQuery()
            CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte ADD COLUMN CH_BED_KD float;", cnSwatInput)
            CmdRTE.CommandTimeout = 30
            CmdRTE.ExecuteNonQuery()
            CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte ADD COLUMN CH_BNK_D50 float;", cnSwatInput)
            CmdRTE.CommandTimeout = 30
            CmdRTE.ExecuteNonQuery()
            CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte ADD COLUMN CH_BED_D50 float;", cnSwatInput)
            CmdRTE.CommandTimeout = 30
            CmdRTE.ExecuteNonQuery()
            CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte ADD COLUMN CH_BNK_TC float;", cnSwatInput)
            CmdRTE.CommandTimeout = 30
            CmdRTE.ExecuteNonQuery()
            CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte ADD COLUMN CH_BED_TC float;", cnSwatInput)
            CmdRTE.CommandTimeout = 30
            CmdRTE.ExecuteNonQuery()
            ' strparam collects the SET clauses for the monthly columns as they are added. The
            ' UPDATE then names exactly the columns the loop created.
            Dim strparam As String = ""
            ' After twelve passes strparam holds "CH_ERODMO1 = 0, CH_ERODMO2 = 0, ..., CH_ERODMO12
            ' = 0, " with a trailing comma and space. The UPDATE relies on that trailing comma.
            For ipar = 1 To 12
                Dim param As String
                param = "CH_ERODMO" & ipar
                CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte ADD COLUMN " & param & " float;", cnSwatInput)
                CmdRTE.CommandTimeout = 30
                CmdRTE.ExecuteNonQuery()

                'Add to a string that will be used to update the table
                strparam = strparam & param & " = 0, "
            Next


            ' CH_EQN was dropped above as a float column. Adding it back here makes it Long and
            ' empty, and the UPDATE below then sets it to 0.
            CmdRTE = New OleDb.OleDbCommand("ALTER TABLE rte ADD COLUMN CH_EQN long;", cnSwatInput)
            CmdRTE.CommandTimeout = 30
            CmdRTE.ExecuteNonQuery()

            'Populate with defaults
            Dim strSQL = "UPDATE rte SET " &
                          "CH_SIDE = 0, " &
                          "CH_BNK_BD = 0, " &
                          "CH_BED_BD = 0, " &
                          "CH_BNK_KD = 0, " &
                          "CH_BED_KD = 0, " &
                          "CH_BNK_D50 = 0, " &
                          "CH_BED_D50 = 0, " &
                          "CH_BNK_TC = 0, " &
                          "CH_BED_TC = 0, " &
                           strparam &
                          " CH_EQN = 0;"

            ' The assembled text ends "CH_BED_TC = 0, CH_ERODMO1 = 0, ..., CH_ERODMO12 = 0,
            ' CH_EQN = 0;". That makes 22 columns, all set to 0 in every rte row.
            CmdRTE = New OleDb.OleDbCommand(strSQL, cnSwatInput)
            CmdRTE.CommandTimeout = 30
            CmdRTE.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox(ex.Message & " Unable to upgrade the rte table to SWAT 2009. Plesae check if your SWAT 2005 tables are in the  latest ArcSWAT 2.3.4 format.", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Adds twelve rterng rows, with CNUM 11 to 22, for the columns from UpdateRteTableTo_V212.
    ''' Each row is added only if its CRNAME is absent, and there is no Try, so errors go to the
    ''' caller.
    ''' </summary>
    Public Sub UpdateRteRng()
        'add necessary records to rterng

        Dim daParams As New OleDb.OleDbDataAdapter
        Dim CmdParams As New OleDb.OleDbCommand("SELECT * FROM rterng;", cnSwatParam)
        Dim dtParams As New DataTable
        daParams.SelectCommand = CmdParams
        daParams.Fill(dtParams)
        Dim drPar As DataRow()

        drPar = dtParams.Select("CRNAME = 'ICANAL'")
        If drPar.Length = 0 Then
            ' The CNUM values run in sequence from 11 for ICANAL to 22 for CH_CRHT, in the same
            ' order as the columns are added to rte.
            CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (11, 'ICANAL', 0, 1, 'Code for irrigation canal')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'CH_ONCO'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (12, 'CH_ONCO', 0, 100, 'Organic nitrogen concentration in the channel (ppm)')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'CH_OPCO'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (13, 'CH_OPCO', 0, 100, 'Organic phosphorus concentration in the channel (ppm)')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'CH_SAN'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (14, 'CH_SAN', 0, 1, 'Fraction of sand in channel bed materials')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'CH_SIL'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (15, 'CH_SIL', 0, 1, 'Fraction of silt in channel bed materials')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'CH_CLA'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (16, 'CH_CLA', 0, 1, 'Fraction of clay in channel bed materials ')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'CH_VEG'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (17, 'CH_VEG', 0, 1, 'Vegetative cover factor')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'CH_RCUR'")
        If drPar.Length = 0 Then
            ' CH_RCUR, and CH_FPR below, are stored with MIN_ and MAX_ both 0 and the description
            ' 'N/A'.
            CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (18, 'CH_RCUR', 0, 0, 'N/A')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'CH_SS'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (19, 'CH_SS', 0, 10, 'Channel side slope')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'CH_FPR'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (20, 'CH_FPR', 0, 0, 'N/A')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'CH_EQN'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (21, 'CH_EQN', 0, 5, 'Equation for channel routing')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'CH_CRHT'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (22, 'CH_CRHT', 0, 10, 'Channel critical height')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

    End Sub
    ''' <summary>
    ''' Adds 22 rterng rows describing the columns from UpdateRteTable_2005To2009, with CNUM 14 to
    ''' 35. Each row is added only when its CRNAME is missing from the snapshot.
    ''' </summary>
    Public Sub UpdateRteRng_2009()

        Try

            'check if the table has been updated and add necessary records to rterng

            Dim daParams As New OleDb.OleDbDataAdapter
            Dim CmdParams As New OleDb.OleDbCommand("SELECT * FROM rterng;", cnSwatParam)
            Dim dtParams As New DataTable
            daParams.SelectCommand = CmdParams
            daParams.Fill(dtParams)
            Dim drPar As DataRow()

            drPar = dtParams.Select("CRNAME = 'CH_SIDE'")
            If drPar.Length = 0 Then
                ' This method also uses CNUM values 14 to 22, as UpdateRteRng does. CNUM therefore
                ' does not separate the two sets, and the CRNAME check is what prevents
                ' duplicates.
                CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (14, 'CH_SIDE', 0, 5, 'Change in horizontal distance per unit vertical distance')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'CH_BNK_BD'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (15, 'CH_BNK_BD', 1.1, 1.9, 'Bulk density of channel bank sediment (g/cc)')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'CH_BED_BD'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (16, 'CH_BED_BD', 1.1, 1.9, 'Bulk density of channel bed sediment (g/cc) ')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'CH_BNK_KD'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (17, 'CH_BNK_KD', 0.001, 3.75, 'Erodibility of channel bank sediment by jet test (cm3/N-s)')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'CH_BED_KD'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (18, 'CH_BED_KD', 0.001, 3.75, 'Erodibility of channel bed sediment by jet test (cm3/N-s)')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'CH_BNK_D50'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (19, 'CH_BNK_D50', 1, 10000, 'D50 Median particle size diameter of channel bank sediment (μm)')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'CH_BED_D50'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (20, 'CH_BED_D50', 1, 10000, 'D50 Median particle size diameter of channel bed sediment (μm)')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'CH_BNK_TC'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (21, 'CH_BNK_TC', 0, 400, 'Critical shear stress of channel bank (N/m2)')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'CH_BED_TC'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (22, 'CH_BED_TC', 0, 10, 'Critical shear stress of channel bed (N/m2)')", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            ' The twelve monthly rows get CNUM 23 to 34 and a 0 to 1 range each. Their names
            ' follow the literal strings below.
            drPar = dtParams.Select("CRNAME = 'CH_ERODMO1'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (23, 'CH_ERODMO1', 0, 1, 'Jan. channel erodability factor')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'CH_ERODMO2'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (24, 'CH_ERODMO2', 0, 1, 'Feb. channel erodability factor')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'CH_ERODMO3'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (25, 'CH_ERODMO3', 0, 1, 'Mar. channel erodability factor')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'CH_ERODMO4'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (26, 'CH_ERODMO4', 0, 1, 'Apr. channel erodability factor')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'CH_ERODMO5'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (27, 'CH_ERODMO5', 0, 1, 'May channel erodability factor')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'CH_ERODMO6'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (28, 'CH_ERODMO6', 0, 1, 'Jun. channel erodability factor')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'CH_ERODMO7'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (29, 'CH_ERODMO7', 0, 1, 'Jul. channel erodability factor')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'CH_ERODMO8'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (30, 'CH_ERODMO8', 0, 1, 'Aug. channel erodability factor')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'CH_ERODMO9'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (31, 'CH_ERODMO9', 0, 1, 'Sep. channel erodability factor')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'CH_ERODM10'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (32, 'CH_ERODM10', 0, 1, 'Oct. channel erodability factor')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'CH_ERODM11'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (33, 'CH_ERODM11', 0, 1, 'Nov. channel erodability factor')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'CH_ERODM12'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (34, 'CH_ERODM12', 0, 1, 'Dec. channel erodability factor')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'CH_EQN'")
            If drPar.Length = 0 Then
                ' CH_EQN is looked up by name. If UpdateRteRng has already added its CNUM 21 row,
                ' this CNUM 35 row with range 0 to 4 is not inserted.
                CmdParams = New OleDb.OleDbCommand("INSERT INTO rterng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (35, 'CH_EQN', 0, 4, 'Sediment routing method')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

        Catch ex As Exception
            MsgBox(ex.Message & ": Unable to update rterng table.", MsgBoxStyle.Information, "ArcSWAT")
        End Try

    End Sub
    ''' <summary>
    ''' Adds PST_DEP, a float, and IHV_GBM, a Long, to mgt2 and sets both to 0 in every row. There
    ''' is no Try, so an existing column throws to the caller.
    ''' </summary>
    Public Sub UpdateMgt2TableTo_V212()
        Dim CmdMgt2 As OleDb.OleDbCommand

        CmdMgt2 = New OleDb.OleDbCommand("ALTER TABLE mgt2 ADD COLUMN PST_DEP float;", cnSwatInput)
        CmdMgt2.CommandTimeout = 30
        CmdMgt2.ExecuteNonQuery()

        CmdMgt2 = New OleDb.OleDbCommand("ALTER TABLE mgt2 ADD COLUMN IHV_GBM Long;", cnSwatInput)
        CmdMgt2.CommandTimeout = 30
        CmdMgt2.ExecuteNonQuery()

        Dim strSQL = "UPDATE mgt2 SET " & _
                      "PST_DEP = 0, " & _
                      "IHV_GBM = 0;"

        CmdMgt2 = New OleDb.OleDbCommand(strSQL, cnSwatInput)
        CmdMgt2.CommandTimeout = 30
        CmdMgt2.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Adds twelve columns to mgt2 and zeroes them, OP_NUM among them. UpdateMgt2_OP_NUM writes to
    ''' OP_NUM later. A failed ALTER skips the rest and the UPDATE.
    ''' </summary>
    Public Sub UpdateMgt2Table_2005To2009()

        Try

            'Add fields

            Dim CmdMgt2 As OleDb.OleDbCommand

            CmdMgt2 = New OleDb.OleDbCommand("ALTER TABLE mgt2 ADD COLUMN IRR_SALT float;", cnSwatInput)
            CmdMgt2.CommandTimeout = 30
            CmdMgt2.ExecuteNonQuery()

            CmdMgt2 = New OleDb.OleDbCommand("ALTER TABLE mgt2 ADD COLUMN IRR_EFM float;", cnSwatInput)
            CmdMgt2.CommandTimeout = 30
            CmdMgt2.ExecuteNonQuery()

            CmdMgt2 = New OleDb.OleDbCommand("ALTER TABLE mgt2 ADD COLUMN IRR_SQ float;", cnSwatInput)
            CmdMgt2.CommandTimeout = 30
            CmdMgt2.ExecuteNonQuery()

            CmdMgt2 = New OleDb.OleDbCommand("ALTER TABLE mgt2 ADD COLUMN IRR_EFF float;", cnSwatInput)
            CmdMgt2.CommandTimeout = 30
            CmdMgt2.ExecuteNonQuery()

            CmdMgt2 = New OleDb.OleDbCommand("ALTER TABLE mgt2 ADD COLUMN IRR_MX float;", cnSwatInput)
            CmdMgt2.CommandTimeout = 30
            CmdMgt2.ExecuteNonQuery()

            CmdMgt2 = New OleDb.OleDbCommand("ALTER TABLE mgt2 ADD COLUMN IRR_ASQ float;", cnSwatInput)
            CmdMgt2.CommandTimeout = 30
            CmdMgt2.ExecuteNonQuery()

            CmdMgt2 = New OleDb.OleDbCommand("ALTER TABLE mgt2 ADD COLUMN CPST_ID long;", cnSwatInput)
            CmdMgt2.CommandTimeout = 30
            CmdMgt2.ExecuteNonQuery()

            CmdMgt2 = New OleDb.OleDbCommand("ALTER TABLE mgt2 ADD COLUMN PEST_DAYS long;", cnSwatInput)
            CmdMgt2.CommandTimeout = 30
            CmdMgt2.ExecuteNonQuery()

            CmdMgt2 = New OleDb.OleDbCommand("ALTER TABLE mgt2 ADD COLUMN IPEST_FREQ long;", cnSwatInput)
            CmdMgt2.CommandTimeout = 30
            CmdMgt2.ExecuteNonQuery()

            CmdMgt2 = New OleDb.OleDbCommand("ALTER TABLE mgt2 ADD COLUMN CPST_KG float;", cnSwatInput)
            CmdMgt2.CommandTimeout = 30
            CmdMgt2.ExecuteNonQuery()

            CmdMgt2 = New OleDb.OleDbCommand("ALTER TABLE mgt2 ADD COLUMN BURN_FRLB long;", cnSwatInput)
            CmdMgt2.CommandTimeout = 30
            CmdMgt2.ExecuteNonQuery()

            ' OP_NUM starts at 0 in every row. UpdateMgt2_OP_NUM replaces it with a sequence
            ' number only for the rows that its query returns.
            CmdMgt2 = New OleDb.OleDbCommand("ALTER TABLE mgt2 ADD COLUMN OP_NUM long;", cnSwatInput)
            CmdMgt2.CommandTimeout = 30
            CmdMgt2.ExecuteNonQuery()


            'Update fields
            Dim strSQL = "UPDATE mgt2 SET " & _
                          "IRR_SALT = 0, " & _
                          "IRR_EFM = 0, " & _
                          "IRR_SQ = 0, " & _
                          "IRR_EFF = 0, " & _
                          "IRR_MX = 0, " & _
                          "IRR_ASQ = 0, " & _
                          " " & _
                          "CPST_ID = 0, " & _
                          "PEST_DAYS = 0, " & _
                          "IPEST_FREQ = 0, " & _
                          "CPST_KG = 0, " & _
                          "BURN_FRLB = 0, " & _
                          "OP_NUM = 0;"
            ' The extra " " piece only adds a space between "IRR_ASQ = 0, " and "CPST_ID = 0, ".
            ' The SQL is unchanged by it.
            CmdMgt2 = New OleDb.OleDbCommand(strSQL, cnSwatInput)
            CmdMgt2.CommandTimeout = 30
            CmdMgt2.ExecuteNonQuery()


        Catch ex As Exception
            MsgBox(ex.Message & " Unable to upgrade the mgt2 table to SWAT 2009. Plesae check if your SWAT 2005 tables are in the  latest ArcSWAT 2.3.4 format.", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Adds four Long columns to mgt2 and sets them to 0 in every row. They match the four mgtoprng
    ''' rows that UpdateMgt2Range_2009 adds last.
    ''' </summary>
    Public Sub UpdateMgt2Table_2009_93_5To2009_93_6()

        Try


            'Add fields

            Dim CmdMgt2 As OleDb.OleDbCommand

            CmdMgt2 = New OleDb.OleDbCommand("ALTER TABLE mgt2 ADD COLUMN IRR_SC long;", cnSwatInput)
            CmdMgt2.CommandTimeout = 30
            CmdMgt2.ExecuteNonQuery()

            CmdMgt2 = New OleDb.OleDbCommand("ALTER TABLE mgt2 ADD COLUMN IRR_NO long;", cnSwatInput)
            CmdMgt2.CommandTimeout = 30
            CmdMgt2.ExecuteNonQuery()

            CmdMgt2 = New OleDb.OleDbCommand("ALTER TABLE mgt2 ADD COLUMN IRR_SCA long;", cnSwatInput)
            CmdMgt2.CommandTimeout = 30
            CmdMgt2.ExecuteNonQuery()

            CmdMgt2 = New OleDb.OleDbCommand("ALTER TABLE mgt2 ADD COLUMN IRR_NOA long;", cnSwatInput)
            CmdMgt2.CommandTimeout = 30
            CmdMgt2.ExecuteNonQuery()

            'Update fields
            Dim strSQL = "UPDATE mgt2 SET " & _
                          "IRR_SC = 0, " & _
                          "IRR_NO = 0, " & _
                          "IRR_SCA = 0, " & _
                          "IRR_NOA = 0;"
            CmdMgt2 = New OleDb.OleDbCommand(strSQL, cnSwatInput)
            CmdMgt2.CommandTimeout = 30
            CmdMgt2.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox(ex.Message & " Unable to upgrade the mgt2 table to SWAT 2009.93.6 . Plesae check if your SWAT 2009 tables are in the  latest ArcSWAT 2009.93.5 format.", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Adds HRU_GIS to hrus as a nine-character text column and fills every row with the same
    ''' nine-digit value.
    ''' </summary>
    Public Sub UpdateHrus_2005To2009()

        Try


            Dim CmdHrus As OleDb.OleDbCommand

            ' The width of 9 matches the nine characters of the default written below. A longer
            ' value would not fit the column.
            CmdHrus = New OleDb.OleDbCommand("ALTER TABLE hrus ADD COLUMN HRU_GIS text(9);", cnSwatInput)
            CmdHrus.CommandTimeout = 30
            CmdHrus.ExecuteNonQuery()

            'Update fields
            Dim strSQL = "UPDATE hrus SET " & _
                          "HRU_GIS = '000000000';"

            CmdHrus = New OleDb.OleDbCommand(strSQL, cnSwatInput)
            CmdHrus.CommandTimeout = 30
            CmdHrus.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox(ex.Message & " Unable to upgrade the hrus table to SWAT 2009.93.6.", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Adds CN_SLOPE to mgt1 as a Long and sets it to 0 in every row.
    ''' </summary>
    Public Sub UpdateMgt1Table_2005To2009()

        Try
            'Add field

            Dim Mgt1Cmd As OleDb.OleDbCommand
            Mgt1Cmd = New OleDb.OleDbCommand("ALTER TABLE Mgt1 ADD COLUMN CN_SLOPE long;", cnSwatInput)
            Mgt1Cmd.CommandTimeout = 30
            Mgt1Cmd.ExecuteNonQuery()

            'Populate with defaults
            Dim strSQL = "UPDATE mgt1 SET " & _
                          "CN_SLOPE = 0;"
            Mgt1Cmd = New OleDb.OleDbCommand(strSQL, cnSwatInput)
            Mgt1Cmd.CommandTimeout = 30
            Mgt1Cmd.ExecuteNonQuery()


        Catch ex As Exception
            MsgBox(ex.Message & " Unable to upgrade the mgt1 table to SWAT 2009. Plesae check if your SWAT 2005 tables are in the  latest ArcSWAT 2.3.4 format.", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Numbers mgt2 operations from 1 within each subbasin, HRU and year group and writes the
    ''' numbers to OP_NUM. It reads the rows into a DataTable, changes OP_NUM in memory, and sends
    ''' the changes back through a data adapter. When CheckMgt1_HUSC has run, the mgt1.HUSC = 0
    ''' filter picks HRUs with at least one non-null mgt2 HUSC.
    ''' </summary>
    Public Sub UpdateMgt2_OP_NUM()
        Try

            Dim daMgt2 As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter
            Dim CmdMgt2 As OleDb.OleDbCommand

            ' The join keeps only mgt2 rows whose HRU has mgt1.HUSC = 0. The ORDER BY brings rows
            ' of one subbasin, HRU and year together in HUSC order, and the counting loop depends
            ' on that. YEAR is bracketed in the alias list.
            CmdMgt2 = New OleDb.OleDbCommand("SELECT mgt2.OID as OID, mgt2.SUBBASIN as SUBBASIN, mgt2.HRU as HRU, mgt2.YEAR as [YEAR], mgt2.HUSC as HUSC, mgt2.OP_NUM as OP_NUM FROM mgt2 INNER JOIN mgt1 ON (mgt2.HRU = mgt1.HRU) AND (mgt2.SUBBASIN = mgt1.SUBBASIN) WHERE mgt1.HUSC = 0 ORDER BY mgt2.SUBBASIN, mgt2.HRU, mgt2.YEAR, mgt2.HUSC;", cnSwatInput)
            daMgt2.SelectCommand = CmdMgt2
            Dim dtMgt2 As DataTable = New DataTable
            daMgt2.Fill(dtMgt2)

            ' An empty result leaves mgt2 unchanged. The guard also prevents Rows(0) from failing.
            If dtMgt2.Rows.Count > 0 Then
                Dim fsub As Integer = dtMgt2.Rows(0).Item("SUBBASIN")
                Dim fhru As Integer = dtMgt2.Rows(0).Item("HRU")
                Dim fyear As Integer = dtMgt2.Rows(0).Item("YEAR")
                ' The key is built the same way as the per-row key below, so the first row always
                ' matches it. The counter therefore starts at 1. Str puts a leading space before
                ' non-negative numbers: subbasin 1, HRU 12, year 2 gives " 1_ 12_ 2", and the
                ' underscores keep 1/12 apart from 11/2.
                Dim fcurrent As String = Str(fsub) & "_" & Str(fhru) & "_" & Str(fyear)
                Dim fcounter As Integer = 0
                For f1 As Integer = 0 To dtMgt2.Rows.Count - 1
                    Dim [sub] As Integer = dtMgt2.Rows(f1).Item("SUBBASIN")
                    Dim hru As Integer = dtMgt2.Rows(f1).Item("HRU")
                    Dim year As Integer = dtMgt2.Rows(f1).Item("YEAR")
                    Dim current As String = Str([sub]) & "_" & Str(hru) & "_" & Str(year)
                    ' Trace for rows (1,1,1), (1,1,1), (1,1,2), (1,2,1): the keys repeat, change,
                    ' change. The counter goes 1, 2, 1, 1, so each new group restarts at 1.
                    If current = fcurrent Then
                        fcounter = fcounter + 1
                    Else
                        fcurrent = current
                        fcounter = 1
                    End If
                    ' Assigning the value only changes the row in the DataTable. The database is
                    ' written when daMgt2.Update runs below.
                    dtMgt2.Rows(f1).Item("OP_NUM") = fcounter
                Next

                ' No other adapter command is set because the loop only modifies rows. It never
                ' adds or deletes any, so only an UpdateCommand is needed.
                Dim CmdStr As String = "UPDATE mgt2 SET OP_NUM = @OP_NUM WHERE OID = @OID;"
                daMgt2.UpdateCommand = New OleDb.OleDbCommand(CmdStr, cnSwatInput)
                Dim prmtr As OleDb.OleDbParameterCollection = daMgt2.UpdateCommand.Parameters
                ' OleDb binds parameters by position, not by name. They must therefore be added in
                ' the same order as the placeholders appear: OP_NUM first for SET, then OID for
                ' WHERE.
                prmtr.Add("@OP_NUM", OleDb.OleDbType.Integer, 0, "OP_NUM")
                Dim prmParameter As OleDb.OleDbParameter = prmtr.Add("@OID", OleDb.OleDbType.Integer, 0, "OID")
                ' The WHERE value is taken from the row as it was read, so each UPDATE targets the
                ' record that Fill loaded.
                prmParameter.SourceVersion = DataRowVersion.Original
                daMgt2.UpdateCommand.CommandText = CmdStr
                ' Update sends one UPDATE per changed row, using the current OP_NUM and the
                ' original OID.
                daMgt2.Update(dtMgt2)
            End If

        Catch e As Exception
            MsgBox(e.Message & " in: mDatabaseUpdateFunctions.UpdateMgt2_OP_NUM", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Adds the PST_DEP and IHV_GBM rows to mgtoprng when they are missing. They match the columns
    ''' from UpdateMgt2TableTo_V212, and there is no Try, so errors go to the caller.
    ''' </summary>
    Public Sub UpdateMgt2Range()
        Dim daParams As New OleDb.OleDbDataAdapter
        Dim CmdParams As New OleDb.OleDbCommand("SELECT * FROM mgtoprng;", cnSwatParam)
        Dim dtParams As New DataTable
        daParams.SelectCommand = CmdParams
        daParams.Fill(dtParams)
        Dim drPar As DataRow()
        drPar = dtParams.Select("CRNAME = 'PST_DEP'")
        If drPar.Length = 0 Then
            ' mgtoprng rows carry the parameter name twice, in VARIABLE and in CRNAME. Only CRNAME
            ' is checked before inserting.
            CmdParams = New OleDb.OleDbCommand("INSERT INTO mgtoprng (VARIABLE, CRNAME, MIN_, MAX_, DEF) VALUES ('PST_DEP', 'PST_DEP', 0, 500, 'Depth of pesticide incorporation (mm)')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

        drPar = dtParams.Select("CRNAME = 'IHV_GBM'")
        If drPar.Length = 0 Then
            CmdParams = New OleDb.OleDbCommand("INSERT INTO mgtoprng (VARIABLE, CRNAME, MIN_, MAX_, DEF) VALUES ('IHV_GBM', 'IHV_GBM', 0, 1, 'Grain or biomass harvest code')  ", cnSwatParam)
            CmdParams.ExecuteNonQuery()
        End If

    End Sub
    ''' <summary>
    ''' Inserts sixteen mgtoprng rows for the columns from the two later mgt2 upgrades, each only if
    ''' its CRNAME is absent. One Try covers the widening step and all sixteen inserts.
    ''' </summary>
    Public Sub UpdateMgt2Range_2009()
        Try

            'Widen the description field
            Dim CmdUpdateDefFieldSize As OleDb.OleDbCommand = New OleDb.OleDbCommand("ALTER TABLE mgtoprng ALTER COLUMN DEF TEXT(100);", cnSwatParam)
            ' The widening runs before the snapshot and the inserts so that the longer
            ' descriptions below fit. If it fails, control jumps to the Catch and no rows are
            ' inserted.
            CmdUpdateDefFieldSize.ExecuteNonQuery()

            Dim daParams As New OleDb.OleDbDataAdapter
            Dim CmdParams As New OleDb.OleDbCommand("SELECT * FROM mgtoprng;", cnSwatParam)
            Dim dtParams As New DataTable
            daParams.SelectCommand = CmdParams
            daParams.Fill(dtParams)
            Dim drPar As DataRow()

            drPar = dtParams.Select("CRNAME = 'IRR_SALT'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO mgtoprng (VARIABLE, CRNAME, MIN_, MAX_, DEF) VALUES ('IRR_SALT', 'IRR_SALT', 0, 100, 'Concentration of salt in irrigation (mg/kg)')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'IRR_EFM'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO mgtoprng (VARIABLE, CRNAME, MIN_, MAX_, DEF) VALUES ('IRR_EFM', 'IRR_EFM', 0, 1, 'Irrigation efficiency (fraction).')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'IRR_SQ'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO mgtoprng (VARIABLE, CRNAME, MIN_, MAX_, DEF) VALUES ('IRR_SQ', 'IRR_SQ', 0, 1, 'Surface runoff ratio (fraction).')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'IRR_EFF'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO mgtoprng (VARIABLE, CRNAME, MIN_, MAX_, DEF) VALUES ('IRR_EFF', 'IRR_EFF', 0, 1, 'Irrigation efficiency (fraction).')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'IRR_MX'")
            If drPar.Length = 0 Then
                ' IRR_MX's range is 0 to 100. Its description gives millimetres of water per
                ' irrigation event.
                CmdParams = New OleDb.OleDbCommand("INSERT INTO mgtoprng (VARIABLE, CRNAME, MIN_, MAX_, DEF) VALUES ('IRR_MX', 'IRR_MX', 0, 100, 'Water applied each time irrigation is triggered (mm)') ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'IRR_ASQ'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO mgtoprng (VARIABLE, CRNAME, MIN_, MAX_, DEF) VALUES ('IRR_ASQ', 'IRR_ASQ', 0, 1, 'Surface runoff ratio (fraction).')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'CPST_ID'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO mgtoprng (VARIABLE, CRNAME, MIN_, MAX_, DEF) VALUES ('CPST_ID', 'CPST_ID', 0, 999, 'Pesticide identification number from pesticide database.')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'PEST_DAYS'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO mgtoprng (VARIABLE, CRNAME, MIN_, MAX_, DEF) VALUES ('PEST_DAYS', 'PEST_DAYS', 0, 365, 'Number of days continuous pesticide will be simulated.')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'IPEST_FREQ'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO mgtoprng (VARIABLE, CRNAME, MIN_, MAX_, DEF) VALUES ('IPEST_FREQ', 'IPEST_FREQ', 0, 60, 'Number of days between applications.')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'CPST_KG'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO mgtoprng (VARIABLE, CRNAME, MIN_, MAX_, DEF) VALUES ('CPST_KG', 'CPST_KG', 0, 200, 'Amount of pesticide applied to HRU on a given day (kg/ha).')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'BURN_FRLB'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO mgtoprng (VARIABLE, CRNAME, MIN_, MAX_, DEF) VALUES ('BURN_FRLB', 'BURN_FRLB', 0, 1, 'Fraction of biomass and residue that burn (fraction)')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'IRR_SC'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO mgtoprng (VARIABLE, CRNAME, MIN_, MAX_, DEF) VALUES ('IRR_SC', 'IRR_SC', 0, 5, 'Irrigation code.')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'IRR_NO'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO mgtoprng (VARIABLE, CRNAME, MIN_, MAX_, DEF) VALUES ('IRR_NO', 'IRR_NO', 0, 99999, 'Irrigation source.')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'IRR_SCA'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO mgtoprng (VARIABLE, CRNAME, MIN_, MAX_, DEF) VALUES ('IRR_SCA', 'IRR_SCA', 0, 5, 'Irrigation code.')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'IRR_NOA'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO mgtoprng (VARIABLE, CRNAME, MIN_, MAX_, DEF) VALUES ('IRR_NOA', 'IRR_NOA', 0, 99999, 'Irrigation source.')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

        Catch ex As Exception
            MsgBox(ex.Message & ": Unable to update mgtoprng table.", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Adds PST_DEP and IHV_GBM to OpSchedules in the parameter database and sets both to 0 in
    ''' every row, the same as UpdateMgt2TableTo_V212 does for mgt2. There is no Try.
    ''' </summary>
    Public Sub UpdateOpSchedulesTo_V215()
        Dim CmdOps As OleDb.OleDbCommand
        CmdOps = New OleDb.OleDbCommand("ALTER TABLE OpSchedules ADD COLUMN PST_DEP float;", cnSwatParam)
        CmdOps.CommandTimeout = 30
        CmdOps.ExecuteNonQuery()

        CmdOps = New OleDb.OleDbCommand("ALTER TABLE OpSchedules ADD COLUMN IHV_GBM Long;", cnSwatParam)
        CmdOps.CommandTimeout = 30
        CmdOps.ExecuteNonQuery()

        Dim strSQL = "UPDATE OpSchedules SET " & _
                      "PST_DEP = 0, " & _
                      "IHV_GBM = 0;"

        CmdOps = New OleDb.OleDbCommand(strSQL, cnSwatParam)
        CmdOps.CommandTimeout = 30
        CmdOps.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Adds to OpSchedules the same twelve columns that UpdateMgt2Table_2005To2009 adds to mgt2,
    ''' plus an ID key, and then zeroes the twelve. One failed step skips everything after it.
    ''' </summary>
    Public Sub UpdateOpSchedules_2005To2009()

        Try
            'Add fields

            Dim CmdOps As OleDb.OleDbCommand

            CmdOps = New OleDb.OleDbCommand("ALTER TABLE OpSchedules ADD COLUMN IRR_SALT float;", cnSwatParam)
            CmdOps.CommandTimeout = 30
            CmdOps.ExecuteNonQuery()

            CmdOps = New OleDb.OleDbCommand("ALTER TABLE OpSchedules ADD COLUMN IRR_EFM float;", cnSwatParam)
            CmdOps.CommandTimeout = 30
            CmdOps.ExecuteNonQuery()

            CmdOps = New OleDb.OleDbCommand("ALTER TABLE OpSchedules ADD COLUMN IRR_SQ float;", cnSwatParam)
            CmdOps.CommandTimeout = 30
            CmdOps.ExecuteNonQuery()

            CmdOps = New OleDb.OleDbCommand("ALTER TABLE OpSchedules ADD COLUMN IRR_EFF float;", cnSwatParam)
            CmdOps.CommandTimeout = 30
            CmdOps.ExecuteNonQuery()

            CmdOps = New OleDb.OleDbCommand("ALTER TABLE OpSchedules ADD COLUMN IRR_MX float;", cnSwatParam)
            CmdOps.CommandTimeout = 30
            CmdOps.ExecuteNonQuery()

            CmdOps = New OleDb.OleDbCommand("ALTER TABLE OpSchedules ADD COLUMN IRR_ASQ float;", cnSwatParam)
            CmdOps.CommandTimeout = 30
            CmdOps.ExecuteNonQuery()

            CmdOps = New OleDb.OleDbCommand("ALTER TABLE OpSchedules ADD COLUMN CPST_ID long;", cnSwatParam)
            CmdOps.CommandTimeout = 30
            CmdOps.ExecuteNonQuery()

            CmdOps = New OleDb.OleDbCommand("ALTER TABLE OpSchedules ADD COLUMN PEST_DAYS long;", cnSwatParam)
            CmdOps.CommandTimeout = 30
            CmdOps.ExecuteNonQuery()

            CmdOps = New OleDb.OleDbCommand("ALTER TABLE OpSchedules ADD COLUMN IPEST_FREQ long;", cnSwatParam)
            CmdOps.CommandTimeout = 30
            CmdOps.ExecuteNonQuery()

            CmdOps = New OleDb.OleDbCommand("ALTER TABLE OpSchedules ADD COLUMN CPST_KG float;", cnSwatParam)
            CmdOps.CommandTimeout = 30
            CmdOps.ExecuteNonQuery()

            CmdOps = New OleDb.OleDbCommand("ALTER TABLE OpSchedules ADD COLUMN BURN_FRLB long;", cnSwatParam)
            CmdOps.CommandTimeout = 30
            CmdOps.ExecuteNonQuery()

            CmdOps = New OleDb.OleDbCommand("ALTER TABLE OpSchedules ADD COLUMN OP_NUM long;", cnSwatParam)
            CmdOps.CommandTimeout = 30
            CmdOps.ExecuteNonQuery()

            ' ID gives each OpSchedules row its own number. UpdateOpSch_OP_NUM uses it in its
            ' WHERE clause to find the row to change.
            CmdOps = New OleDb.OleDbCommand("ALTER TABLE OpSchedules ADD COLUMN ID AUTOINCREMENT;", cnSwatParam)
            CmdOps.CommandTimeout = 30
            CmdOps.ExecuteNonQuery()

            ' The primary key constraint on ID needs the column added just above to exist first,
            ' so these two steps must stay in this order.
            CmdOps = New OleDb.OleDbCommand("ALTER TABLE OpSchedules ADD CONSTRAINT ID PRIMARY KEY (ID);", cnSwatParam)
            CmdOps.CommandTimeout = 30
            CmdOps.ExecuteNonQuery()

            'Update fields
            Dim strSQL = "UPDATE OpSchedules SET " & _
                          "IRR_SALT = 0, " & _
                          "IRR_EFM = 0, " & _
                          "IRR_SQ = 0, " & _
                          "IRR_EFF = 0, " & _
                          "IRR_MX = 0, " & _
                          "IRR_ASQ = 0, " & _
                          " " &
                          "CPST_ID = 0, " & _
                          "PEST_DAYS = 0, " & _
                          "IPEST_FREQ = 0, " & _
                          "CPST_KG = 0, " & _
                          "BURN_FRLB = 0, " & _
                          "OP_NUM = 0;"
            CmdOps = New OleDb.OleDbCommand(strSQL, cnSwatParam)
            CmdOps.CommandTimeout = 30
            CmdOps.ExecuteNonQuery()


        Catch ex As Exception
            MsgBox(ex.Message & " Unable to upgrade the OpSchedules table to SWAT 2009. Plesae check if your SWAT 2005 tables are in the  latest ArcSWAT 2.3.4 format.", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Adds IRR_SC, IRR_NO, IRR_SCA and IRR_NOA to OpSchedules as Long columns and sets them to 0
    ''' in every row.
    ''' </summary>
    Public Sub UpdateOpSchedules_2009_93_5To2009_93_6()

        Try

            'Add fields

            Dim CmdOps As OleDb.OleDbCommand

            CmdOps = New OleDb.OleDbCommand("ALTER TABLE OpSchedules ADD COLUMN IRR_SC long;", cnSwatParam)
            CmdOps.CommandTimeout = 30
            CmdOps.ExecuteNonQuery()

            CmdOps = New OleDb.OleDbCommand("ALTER TABLE OpSchedules ADD COLUMN IRR_NO long;", cnSwatParam)
            CmdOps.CommandTimeout = 30
            CmdOps.ExecuteNonQuery()

            CmdOps = New OleDb.OleDbCommand("ALTER TABLE OpSchedules ADD COLUMN IRR_SCA long;", cnSwatParam)
            CmdOps.CommandTimeout = 30
            CmdOps.ExecuteNonQuery()

            CmdOps = New OleDb.OleDbCommand("ALTER TABLE OpSchedules ADD COLUMN IRR_NOA long;", cnSwatParam)
            CmdOps.CommandTimeout = 30
            CmdOps.ExecuteNonQuery()

            'Update fields
            Dim strSQL = "UPDATE OpSchedules SET " & _
                          "IRR_SC = 0, " & _
                          "IRR_NO = 0, " & _
                          "IRR_SCA = 0, " & _
                          "IRR_NOA = 0;"
            CmdOps = New OleDb.OleDbCommand(strSQL, cnSwatParam)
            CmdOps.CommandTimeout = 30
            CmdOps.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox(ex.Message & " Unable to upgrade the OpSchedules table to SWAT 2009.93.6. Plesae check if your SWAT 2009 tables are in the  latest ArcSWAT 2009.93.5 format.", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Recomputes mgt1.HUSC as an HRU flag. It becomes 0 for each subbasin and HRU that has at
    ''' least one mgt2 row with a non-null HUSC, and 1 for all others. It also fills NULL PST_DEP
    ''' and IHV_GBM values in mgt2 with 0 and records the check in MasterProgress. Apart from the
    ''' first drop, nothing has a Try, so errors go to the caller.
    ''' </summary>
    Public Sub CheckMgt1_HUSC()


        ' The helper table is dropped first because the SELECT ... INTO below fails if
        ' tblHUSC_HRUs already exists. A failed drop is only shown, and the method goes on.
        If AccessTableExistsPM(cnSwatInput, "tblHUSC_HRUs") = True Then
            Try
                Dim strSQL As String = "DROP TABLE tblHUSC_HRUs"
                Dim cmd As New OleDb.OleDbCommand(strSQL, cnSwatInput)
                cmd.CommandTimeout = 30
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                MsgBox("Error: " & ex.Message, MsgBoxStyle.Information, "ArcSWAT")
            End Try
        End If

        Dim strSQL2 As String
        ' Only NULL values are replaced. Rows that already hold a PST_DEP value keep it.
        strSQL2 = "UPDATE mgt2 SET mgt2.PST_DEP = 0 WHERE (((mgt2.PST_DEP) Is Null));"
        Dim cmd2 As New OleDb.OleDbCommand(strSQL2, cnSwatInput)
        cmd2.CommandTimeout = 30
        cmd2.ExecuteNonQuery()

        strSQL2 = "UPDATE mgt2 SET mgt2.IHV_GBM = 0 WHERE (((mgt2.IHV_GBM) Is Null));"
        cmd2 = New OleDb.OleDbCommand(strSQL2, cnSwatInput)
        cmd2.CommandTimeout = 30
        cmd2.ExecuteNonQuery()

        ' Every HRU starts at 1. Only the HRUs found in the helper table are set back to 0 below.
        strSQL2 = "UPDATE mgt1 SET HUSC = 1;"
        cmd2 = New OleDb.OleDbCommand(strSQL2, cnSwatInput)
        cmd2.CommandTimeout = 30
        cmd2.ExecuteNonQuery()

        ' AVG skips NULLs, so the HAVING clause keeps a group only when at least one of its mgt2
        ' rows has a HUSC value. For example, HUSC values NULL and 0.15 average to 0.15 and the
        ' group is kept, while all NULL values give a NULL average and the group is dropped.
        strSQL2 = "SELECT mgt2.SUBBASIN, mgt2.HRU, Avg(mgt2.HUSC) AS AvgOfHUSC " & _
                    "INTO tblHUSC_HRUs " & _
                    "FROM mgt2 " & _
                    "GROUP BY mgt2.SUBBASIN, mgt2.HRU " & _
                    "HAVING (((Avg(mgt2.HUSC)) Is Not Null));"
        cmd2 = New OleDb.OleDbCommand(strSQL2, cnSwatInput)
        cmd2.CommandTimeout = 30
        cmd2.ExecuteNonQuery()

        ' The join sets HUSC to 0 on each mgt1 row whose subbasin and HRU appear in tblHUSC_HRUs.
        ' With the example above, the first HRU ends at 0 and the all-NULL one stays at 1.
        strSQL2 = "UPDATE mgt1 " & _
                  "INNER JOIN tblHUSC_HRUs " & _
                  "ON (mgt1.HRU = tblHUSC_HRUs.HRU) AND (mgt1.SUBBASIN = tblHUSC_HRUs.SUBBASIN) " & _
                  "SET mgt1.HUSC = 0;"
        cmd2 = New OleDb.OleDbCommand(strSQL2, cnSwatInput)
        cmd2.CommandTimeout = 30
        cmd2.ExecuteNonQuery()

        Dim cmdCheck2D As OleDb.OleDbCommand
        ' Adding MGT1_Checked fails once the column exists. A second call therefore throws here
        ' after the HUSC work is already done, and the flag update below does not run.
        cmdCheck2D = New OleDb.OleDbCommand("ALTER TABLE MasterProgress ADD COLUMN MGT1_Checked Long;", cnSwatInput)
        cmdCheck2D.CommandTimeout = 30
        cmdCheck2D.ExecuteNonQuery()
        Dim strCheck As String
        ' The UPDATE has no WHERE, so every MasterProgress row gets MGT1_Checked = 1.
        strCheck = "UPDATE MasterProgress SET MGT1_Checked = 1;"
        cmdCheck2D = New OleDb.OleDbCommand(strCheck, cnSwatInput)
        cmdCheck2D.CommandTimeout = 30
        cmdCheck2D.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Adds DEPFILE, a 24-character text column, and the Long columns IPHR and ISTO to cio. It sets
    ''' the file name literal in DEPFILE and 0 in the other two, in every row. Errors are shown with
    ''' the plain exception message only.
    ''' </summary>
    Public Sub UpdateCioTable_V2x()
        Try
            Dim CMD As OleDb.OleDbCommand
            CMD = New OleDb.OleDbCommand("ALTER TABLE cio ADD COLUMN DEPFILE text(24);", cnSwatInput)
            CMD.CommandTimeout = 30
            CMD.ExecuteNonQuery()

            CMD = New OleDb.OleDbCommand("ALTER TABLE cio ADD COLUMN IPHR Long;", cnSwatInput)
            CMD.CommandTimeout = 30
            CMD.ExecuteNonQuery()

            CMD = New OleDb.OleDbCommand("ALTER TABLE cio ADD COLUMN ISTO Long;", cnSwatInput)
            CMD.CommandTimeout = 30
            CMD.ExecuteNonQuery()

            Dim strSQL = "UPDATE cio SET " &
                          "DEPFILE = 'ATMO.ATM', " &
                          "IPHR = 0, " &
                          "ISTO = 0;"
            CMD = New OleDb.OleDbCommand(strSQL, cnSwatInput)
            CMD.CommandTimeout = 30
            CMD.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub

    ''' <summary>
    ''' Adds ISOL, I_SUBW and IA_B to cio as Long columns and sets all three to 0 in every row.
    ''' </summary>
    Public Sub UpdateCioTable_2005To2009()

        Try
            Dim CMD As OleDb.OleDbCommand

            CMD = New OleDb.OleDbCommand("ALTER TABLE cio ADD COLUMN ISOL Long;", cnSwatInput)
            CMD.CommandTimeout = 30
            CMD.ExecuteNonQuery()

            CMD = New OleDb.OleDbCommand("ALTER TABLE cio ADD COLUMN I_SUBW Long;", cnSwatInput)
            CMD.CommandTimeout = 30
            CMD.ExecuteNonQuery()

            CMD = New OleDb.OleDbCommand("ALTER TABLE cio ADD COLUMN IA_B Long;", cnSwatInput)
            CMD.CommandTimeout = 30
            CMD.ExecuteNonQuery()

            Dim strSQL = "UPDATE cio SET " & _
                          "ISOL = 0, " & _
                          "I_SUBW = 0, " & _
            "IA_B = 0;"
            CMD = New OleDb.OleDbCommand(strSQL, cnSwatInput)
            CMD.CommandTimeout = 30
            CMD.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox(ex.Message & " Unable to upgrade the cio table to SWAT 2009. Plesae check if your SWAT 2005 tables are in the  latest ArcSWAT 2.3.4 format.", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Adds IHUMUS and ITEMP to cio as Long columns and sets both to 0 in every row. A failure
    ''' shows a message and leaves any column added before it in place.
    ''' </summary>
    Public Sub UpdateCioTable_2009_93_6()

        Try
            Dim CMD As OleDb.OleDbCommand

            CMD = New OleDb.OleDbCommand("ALTER TABLE cio ADD COLUMN IHUMUS Long;", cnSwatInput)
            CMD.CommandTimeout = 30
            CMD.ExecuteNonQuery()

            CMD = New OleDb.OleDbCommand("ALTER TABLE cio ADD COLUMN ITEMP Long;", cnSwatInput)
            CMD.CommandTimeout = 30
            CMD.ExecuteNonQuery()

            'Update values
            Dim strSQL = "UPDATE cio SET " & _
             "IHUMUS = 0, " & _
             "ITEMP = 0;"

            CMD = New OleDb.OleDbCommand(strSQL, cnSwatInput)
            CMD.CommandTimeout = 30
            CMD.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox(ex.Message & " Unable to upgrade the cio table to SWAT 2009.93.6", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Adds ISNOW and IMGT to cio as Long columns and zeroes them in every row. The other sno work
    ''' is done by UpdateSubTable_2009_93_7 and MakeSno, which this method does not call.
    ''' </summary>
    Public Sub UpdateCioTable_2009_93_7()

        Try
            Dim CMD As OleDb.OleDbCommand

            CMD = New OleDb.OleDbCommand("ALTER TABLE cio ADD COLUMN ISNOW Long;", cnSwatInput)
            CMD.CommandTimeout = 30
            CMD.ExecuteNonQuery()

            CMD = New OleDb.OleDbCommand("ALTER TABLE cio ADD COLUMN IMGT Long;", cnSwatInput)
            CMD.CommandTimeout = 30
            CMD.ExecuteNonQuery()

            'Update values
            Dim strSQL = "UPDATE cio SET " & _
             "ISNOW = 0, " & _
             "IMGT = 0;"

            CMD = New OleDb.OleDbCommand(strSQL, cnSwatInput)
            CMD.CommandTimeout = 30
            CMD.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox(ex.Message & " Unable to upgrade the cio table to SWAT 2009.93.7", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Adds CHLA_SUBCO to wwq and sets it to 1 in every row. That value falls inside the 0 to 5
    ''' range recorded by UpdateWqwRng_2009.
    ''' </summary>
    Public Sub UpdateWwqTable_2005To2009()
        Try
            Dim cmdWwq As OleDb.OleDbCommand

            'Add field
            cmdWwq = New OleDb.OleDbCommand("ALTER TABLE Wwq ADD COLUMN CHLA_SUBCO float;", cnSwatInput)
            cmdWwq.CommandTimeout = 30
            cmdWwq.ExecuteNonQuery()

            'Update values
            Dim strSQL = "UPDATE wwq SET " & _
             "CHLA_SUBCO = 1;"
            cmdWwq = New OleDb.OleDbCommand(strSQL, cnSwatInput)
            cmdWwq.CommandTimeout = 30
            cmdWwq.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox(ex.Message & " Unable to upgrade the wwq table to SWAT 2009. Plesae check if your SWAT 2005 tables are in the  latest ArcSWAT 2.3.4 format.", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Adds the CHLA_SUBCO row to wwqrng when no row with that CRNAME exists.
    ''' </summary>
    Public Sub UpdateWqwRng_2009()

        Try
            Dim daParams As New OleDb.OleDbDataAdapter
            Dim CmdParams As New OleDb.OleDbCommand("SELECT * FROM wwqrng;", cnSwatParam)
            Dim dtParams As New DataTable
            daParams.SelectCommand = CmdParams
            daParams.Fill(dtParams)
            Dim drPar As DataRow()

            drPar = dtParams.Select("CRNAME = 'CHLA_SUBCO'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO wwqrng (CRNAME, MIN_, MAX_, DEF) VALUES ('CHLA_SUBCO', 0, 5, 'Regional adjustment on sub chla_a loading')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

        Catch ex As Exception
            MsgBox(ex.Message & ": Unable to update wwqrng table.", MsgBoxStyle.Information, "ArcSWAT")
        End Try

    End Sub
    ''' <summary>
    ''' Adds PNDEVCOEFF and WETEVCOEFF to pnd and sets both to 0 in every row.
    ''' </summary>
    Public Sub UpdatePndTable_2005To2009()
        Try
            Dim cmdPnd As OleDb.OleDbCommand

            'Add field
            cmdPnd = New OleDb.OleDbCommand("ALTER TABLE Pnd ADD COLUMN PNDEVCOEFF float;", cnSwatInput)
            cmdPnd.CommandTimeout = 30
            cmdPnd.ExecuteNonQuery()

            cmdPnd = New OleDb.OleDbCommand("ALTER TABLE Pnd ADD COLUMN WETEVCOEFF float;", cnSwatInput)
            cmdPnd.CommandTimeout = 30
            cmdPnd.ExecuteNonQuery()

            'Update values
            Dim strSQL = "UPDATE pnd SET " & _
             "PNDEVCOEFF = 0, " & _
             "WETEVCOEFF = 0;"
            cmdPnd = New OleDb.OleDbCommand(strSQL, cnSwatInput)
            cmdPnd.CommandTimeout = 30
            cmdPnd.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox(ex.Message & " Unable to upgrade the pnd table to SWAT 2009. Plesae check if your SWAT 2005 tables are in the  latest ArcSWAT 2.3.4 format.", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Adds PND_D50 to pnd and sets it to 0 in every row. Its range row is added by
    ''' UpdatePndRng_2009.
    ''' </summary>
    Public Sub UpdatePndTable_2009_93_7()
        Try
            Dim cmdPnd As OleDb.OleDbCommand

            'Add field
            cmdPnd = New OleDb.OleDbCommand("ALTER TABLE Pnd ADD COLUMN PND_D50 float;", cnSwatInput)
            cmdPnd.CommandTimeout = 30
            cmdPnd.ExecuteNonQuery()

            'Update values
            Dim strSQL = "UPDATE pnd SET " & _
             "PND_D50 = 0;"
            cmdPnd = New OleDb.OleDbCommand(strSQL, cnSwatInput)
            cmdPnd.CommandTimeout = 30
            cmdPnd.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox(ex.Message & " Unable to upgrade the pnd table to SWAT 2009.", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Adds the pndrng rows for PNDEVCOEFF, WETEVCOEFF and PND_D50, each only when its CRNAME is
    ''' missing. The first two share the same range and description text.
    ''' </summary>
    Public Sub UpdatePndRng_2009()

        Try
            Dim daParams As New OleDb.OleDbDataAdapter
            Dim CmdParams As New OleDb.OleDbCommand("SELECT * FROM pndrng;", cnSwatParam)
            Dim dtParams As New DataTable
            daParams.SelectCommand = CmdParams
            daParams.Fill(dtParams)
            Dim drPar As DataRow()

            drPar = dtParams.Select("CRNAME = 'PNDEVCOEFF'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO pndrng (CRNAME, MIN_, MAX_, DEF) VALUES ('PNDEVCOEFF', 0, 5, '[OPTIONAL] Actual pond evaporation is equal to the potential evaporation times the pond evaporation coefficient.')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'WETEVCOEFF'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO pndrng (CRNAME, MIN_, MAX_, DEF) VALUES ('WETEVCOEFF', 0, 5, '[OPTIONAL] Actual pond evaporation is equal to the potential evaporation times the pond evaporation coefficient.')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If


            drPar = dtParams.Select("CRNAME = 'PND_D50'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO pndrng (CRNAME, MIN_, MAX_, DEF) VALUES ('PND_D50', 0, 32000, '[OPTIONAL] Median particle diameter of sediment [um].')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

        Catch ex As Exception
            MsgBox(ex.Message & ": Unable to update pndrng table.", MsgBoxStyle.Information, "ArcSWAT")
        End Try

    End Sub
    ''' <summary>
    ''' Adds EVRSV, OFLOWMN_FPS and STARG_FPS to res and fills every row with 0.6, 0 and 1. All
    ''' three defaults fall within the 0 to 1 ranges recorded by UpdateResRng_2009.
    ''' </summary>
    Public Sub UpdateResTable_2005To2009()
        Try
            Dim cmdRes As OleDb.OleDbCommand

            'Add field
            cmdRes = New OleDb.OleDbCommand("ALTER TABLE Res ADD COLUMN EVRSV float;", cnSwatInput)
            cmdRes.CommandTimeout = 30
            cmdRes.ExecuteNonQuery()

            cmdRes = New OleDb.OleDbCommand("ALTER TABLE Res ADD COLUMN OFLOWMN_FPS float;", cnSwatInput)
            cmdRes.CommandTimeout = 30
            cmdRes.ExecuteNonQuery()

            cmdRes = New OleDb.OleDbCommand("ALTER TABLE Res ADD COLUMN STARG_FPS float;", cnSwatInput)
            cmdRes.CommandTimeout = 30
            cmdRes.ExecuteNonQuery()

            'Update values
            Dim strSQL = "UPDATE res SET " & _
             "EVRSV = 0.6, " & _
             "OFLOWMN_FPS = 0, " & _
             "STARG_FPS = 1;"

            cmdRes = New OleDb.OleDbCommand(strSQL, cnSwatInput)
            cmdRes.CommandTimeout = 30
            cmdRes.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox(ex.Message & " Unable to upgrade the res table to SWAT 2009. Plesae check if your SWAT 2005 tables are in the  latest ArcSWAT 2.3.4 format.", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Inserts three resrng rows when their CRNAME values are missing. The names checked and
    ''' inserted are the literal strings below, and the existence check uses the same string as the
    ''' insert.
    ''' </summary>
    Public Sub UpdateResRng_2009()

        Try
            Dim daParams As New OleDb.OleDbDataAdapter
            Dim CmdParams As New OleDb.OleDbCommand("SELECT * FROM resrng;", cnSwatParam)
            Dim dtParams As New DataTable
            daParams.SelectCommand = CmdParams
            daParams.Fill(dtParams)
            Dim drPar As DataRow()

            drPar = dtParams.Select("CRNAME = 'EVRSV'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO resrng (CRNAME, MIN_, MAX_, DEF) VALUES ('EVRSV', 0, 1, 'Lake evaporation coefficient.')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'OFLOWMN_FP'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO resrng (CRNAME, MIN_, MAX_, DEF) VALUES ('OFLOWMN_FP', 0, 1, 'Minimum reservoir outflow as a fraction of the principal spillway volume.')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

            drPar = dtParams.Select("CRNAME = 'STARG_FPS'")
            If drPar.Length = 0 Then
                CmdParams = New OleDb.OleDbCommand("INSERT INTO resrng (CRNAME, MIN_, MAX_, DEF) VALUES ('STARG_FPS', 0, 1, 'Target volume as a fraction of the principal spillway volume.')  ", cnSwatParam)
                CmdParams.ExecuteNonQuery()
            End If

        Catch ex As Exception
            MsgBox(ex.Message & ": Unable to updated resrng table.", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub
    ''' <summary>
    ''' Replaces every seprng row in the project parameter database with the seprng rows from the
    ''' reference database at strPath. It does nothing when cnSwatParam already points at that same
    ''' file. Closing cnSwatParam around the copy means the caller's connection is briefly unusable.
    ''' </summary>
    Public Sub UpdateSepRng_2009()

        Dim cn As New OleDb.OleDbConnection
        ' strPath is built by appending a fixed relative part to strSWATAppPath. That works only
        ' if strSWATAppPath ends with a path separator.
        Dim strPath As String = strSWATAppPath & "Databases\SWAT2009.mdb"
        Try

            ' DataSource is compared as a string with strPath. A path written differently for the
            ' same file does not match and runs the copy onto itself.
            If cnSwatParam.DataSource <> strPath Then
                Dim daParams As New OleDb.OleDbDataAdapter
                ' DELETE runs before the copy. If the copy then fails, seprng is left empty until
                ' a later call succeeds.
                Dim CmdParams As New OleDb.OleDbCommand("DELETE * FROM seprng;", cnSwatParam)
                CmdParams.ExecuteNonQuery()
                ' cnSwatParam is closed while the second connection writes into its file and is
                ' reopened afterwards. If the INSERT throws, the Catch closes cn and reopens
                ' cnSwatParam.
                cnSwatParam.Close()

                cn = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strPath)
                cn.Open()
                ' The copy runs on the reference database connection and writes into the project
                ' file named in the IN clause. Single quotes in that path are doubled so the SQL
                ' literal stays closed. DataSource is still readable while cnSwatParam is closed.
                CmdParams = New OleDb.OleDbCommand("INSERT INTO seprng IN '" & cnSwatParam.DataSource.Replace("'", "''") & "' SELECT seprng.* FROM seprng;", cn)
                CmdParams.ExecuteNonQuery()
                cn.Close()
                cnSwatParam.Open()
            End If
        Catch ex As Exception
            MsgBox(ex.Message & ": Unable to updated seprng table.", MsgBoxStyle.Information, "ArcSWAT")
            cn.Close()
            If cnSwatParam.State <> ConnectionState.Open Then cnSwatParam.Open()
        End Try

        ' Runs on every path. Closing a connection that is already closed, or was never opened,
        ' raises no error.
        cn.Close()

    End Sub
    ''' <summary>
    ''' Works like UpdateSepRng_2009 but for septwqrng. It deletes all rows in the project parameter
    ''' database and copies them from the reference database at strPath, skipping both steps when
    ''' cnSwatParam already uses that file.
    ''' </summary>
    Public Sub UpdateSeptWqRng_2009()
        Dim cn As New OleDb.OleDbConnection
        Dim strPath As String = strSWATAppPath & "Databases\SWAT2009.mdb"
        Try

            If cnSwatParam.DataSource <> strPath Then
                Dim daParams As New OleDb.OleDbDataAdapter
                Dim CmdParams As New OleDb.OleDbCommand("DELETE * FROM septwqrng;", cnSwatParam)
                CmdParams.ExecuteNonQuery()
                ' If the INSERT below throws, cnSwatParam is reopened by the Catch.
                cnSwatParam.Close()

                cn = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strPath)
                cn.Open()
                ' Doubling single quotes in the target path keeps a path with an apostrophe from
                ' ending the quoted IN literal early.
                CmdParams = New OleDb.OleDbCommand("INSERT INTO septwqrng IN '" & cnSwatParam.DataSource.Replace("'", "''") & "' SELECT septwqrng.* FROM septwqrng;", cn)
                CmdParams.ExecuteNonQuery()
                cn.Close()
                cnSwatParam.Open()
            End If
        Catch ex As Exception
            MsgBox(ex.Message & ": Unable to updated septwqrng table.", MsgBoxStyle.Information, "ArcSWAT")
            cn.Close()
            If cnSwatParam.State <> ConnectionState.Open Then cnSwatParam.Open()
        End Try

        cn.Close()

    End Sub
    ''' <summary>
    ''' Numbers OpSchedules operations with HUSC &gt; 0 from 1 within each SID, and writes the
    ''' numbers to OP_NUM through a data adapter keyed on ID. The ID column from
    ''' UpdateOpSchedules_2005To2009 must exist first.
    ''' </summary>
    Public Sub UpdateOpSch_OP_NUM()
        Try

            Dim daOPS As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter
            Dim CmdOPS As OleDb.OleDbCommand
            'ID, SID, YEAR, HUSC, MGT_OP, OP_NUM
            CmdOPS = New OleDb.OleDbCommand("SELECT ID, SID, YEAR, HUSC, MGT_OP, OP_NUM FROM OpSchedules WHERE HUSC > 0 ORDER BY SID, YEAR, HUSC;", cnSwatParam)
            ' The ORDER BY groups rows by SID, then orders them by YEAR and HUSC. The counter
            ' below depends on equal SIDs being next to each other.
            daOPS.SelectCommand = CmdOPS
            Dim dtOPS As DataTable = New DataTable
            daOPS.Fill(dtOPS)

            If dtOPS.Rows.Count > 0 Then
                ' Seeding with the first row's SID makes that row count as a match, so numbering
                ' starts at 1.
                Dim fcurrent As String = dtOPS.Rows(0).Item("SID")
                Dim fcounter As Integer = 0
                For f1 As Integer = 0 To dtOPS.Rows.Count - 1
                    Dim current As String = dtOPS.Rows(f1).Item("SID")
                    ' The counter resets only when SID changes, not when YEAR changes. For
                    ' example, a SID with two operations in year 1 and one in year 2 gets 1, 2, 3.
                    If current = fcurrent Then
                        fcounter = fcounter + 1
                    Else
                        fcurrent = current
                        fcounter = 1
                    End If
                    dtOPS.Rows(f1).Item("OP_NUM") = fcounter
                Next

                Dim CmdStr As String = "UPDATE OpSchedules SET OP_NUM = @OP_NUM WHERE ID = @ID;"
                daOPS.UpdateCommand = New OleDb.OleDbCommand(CmdStr, cnSwatParam)
                Dim prmtr As OleDb.OleDbParameterCollection = daOPS.UpdateCommand.Parameters
                ' OleDb parameters are positional, so @OP_NUM must be added before @ID to match
                ' their order in CmdStr.
                Dim prmParameter As OleDb.OleDbParameter = prmtr.Add("@OP_NUM", OleDb.OleDbType.Integer, 0, "OP_NUM")
                prmParameter = prmtr.Add("@ID", OleDb.OleDbType.Integer, 0, "ID")
                prmParameter.SourceVersion = DataRowVersion.Original
                daOPS.UpdateCommand.CommandText = CmdStr
                ' Only rows whose OP_NUM was assigned are sent, each as one UPDATE matched on its
                ' original ID.
                daOPS.Update(dtOPS)

            End If

        Catch e As Exception
            MsgBox(e.Message & " in: mDatabaseUpdateFunctions.UpdateOpSch_OP_NUM", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub

    ''' <summary>
    ''' Reports whether a user table named strTable exists on the given open connection. It scans
    ''' the provider's table schema and returns True at the first matching name. Neither ByRef
    ''' argument is changed.
    ''' </summary>
    Public Function AccessTableExistsPM(ByRef cn As OleDb.OleDbConnection, ByRef strTable As String) As Boolean
        Try
            ' The fourth restriction, "TABLE", limits the schema rows to ordinary tables, so views
            ' and system tables with the same name do not count.
            Dim schemaTable As DataTable = cn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
            Dim row As Integer = 0
            For row = 0 To schemaTable.Rows.Count - 1
                ' Column index 2 of the tables schema rowset is TABLE_NAME.
                If schemaTable.Rows(row).Item(2) = strTable Then
                    Return True
                End If
            Next row
            Return False
        Catch ex As Exception
            ' After a schema error the message is shown and the function ends without a Return. It
            ' therefore yields the Boolean default, False, and callers treat the table as absent.
            MsgBox(ex.Message, MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Function
End Module
