' Builds PC-DMIS commands through the PCDLRN automation interface and appends them to the shared
' command list CMDs2. CreateBasicScanAsScan appends a scan of the same type as a source scan and
' copies its settings into it field by field. AddRecallAlignmentCommandBeforeScanOnTheTop appends
' an alignment recall command. Both methods leave the new command in the shared Cmd2 and store
' each write result in the shared RetVal, which neither method checks. Text moves through the
' shared InVal, and wording that depends on language is chosen from strPCDMISLanguage, where only
' "EN" and "ES" get values.
Imports System.IO
Imports System.Runtime.InteropServices

Partial Module Procedures

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' CREATES PCDMIS BASIC SCAN FROM A BASIC SCAN
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub CreateBasicScanAsScan(ByVal NewScan As PCDLRN.Command)
        ' Copies a scan into a new command whose path is built from hits. Every nominal hit
        ' position and vector is written as both the theoretical and the measured value. Each
        ' field is read from NewScan with GetText and written to Cmd2 with PutText, using the same
        ' field and the same type index, so the copy matches one to one by index.
        Dim Index As Long
        Dim NumHits As Double
        ' SET THE CURRENT ARM, IN PCDMIS
        If NewScan.MasterArm = True Then
            PCDPP2.CurrentArm = 1
        ElseIf NewScan.SlaveArm = True Then
            PCDPP2.CurrentArm = 2
        End If
        ' If neither MasterArm nor SlaveArm is true, CurrentArm is not touched above and keeps
        ' whatever arm an earlier call selected.
        CMDs2.Add(NewScan.Type, True)  ' ADD NEW BASIC SCAN
        ' Cmd2 is module-level state shared with the other method here, so it holds the scan just
        ' appended only until something else reassigns it.
        Cmd2 = CMDs2.LastCommand
        System.Windows.Forms.Application.DoEvents()  'GIVE WINDOWS A CHANCE TO BREATH
        ' Only a standalone scan gets a suffixed ID. For example, a source ID SCN1 becomes
        ' SCN1_MOTION under "EN" or SCN1_MOVIMIENTO under "ES". Any other language leaves the ID
        ' that Add assigned.
        If ThisIsABasicScanAlone = True Then
            ' IF THIS BASIC SCAN ISN'T PART OF THE DEFINITION AN ALIGNMENT OR FEATURE BASIC SCAN
            ' THEN IT IS NECESSARY TO ASSIGN IT AN ID NAMED "IM_MOTION..."
            InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.ID, 0)
            If strPCDMISLanguage = "EN" Then
                RetVal = Cmd2.PutText(InVal & "_MOTION", PCDLRN.ENUM_FIELD_TYPES.ID, 0)
            End If
            If strPCDMISLanguage = "ES" Then
                RetVal = Cmd2.PutText(InVal & "_MOVIMIENTO", PCDLRN.ENUM_FIELD_TYPES.ID, 0)
            End If
        End If
        ' The path mode is set to build from hits, which matches the per-hit points written at the
        ' end of this method.
        Cmd2.BasicScanCommand.OperationMode = PCDLRN.BSCANOPMODE_ENUM.BSCANOPMODE_DEFINEPATHFROMHITS
        Cmd2.BasicScanCommand.NominalMode = PCDLRN.BSCANNMODE_ENUM.BSCANNMODE_MASTERDATA
        System.Windows.Forms.Application.DoEvents()  'GIVE WINDOWS A CHANCE TO BREATH
        ' The method text is localized. Under a language other than "EN" or "ES", no method text
        ' is written and the command keeps its default.
        If strPCDMISLanguage = "EN" Then
            RetVal = Cmd2.PutText("FREEFORM", PCDLRN.ENUM_FIELD_TYPES.BSMETHOD_TYPE, &HF4241)
        End If

        If strPCDMISLanguage = "ES" Then
            RetVal = Cmd2.PutText("FORMALIBRE", PCDLRN.ENUM_FIELD_TYPES.BSMETHOD_TYPE, &HF4241)
        End If

        ' Hit display and details are turned off, whatever the source scan shows.
        RetVal = Cmd2.PutText("NO", PCDLRN.ENUM_FIELD_TYPES.DISPLAY_HITS, 0)
        RetVal = Cmd2.PutText("NO", PCDLRN.ENUM_FIELD_TYPES.SHOW_DETAILS, 0)
        ' From here on, each source field is copied unchanged, apart from the hit type and
        ' boundary type, which are set to fixed values.
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.FIND_NOMS_TYPE, &HF4246)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.FIND_NOMS_TYPE, &HF4246)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_SX, &HF4241)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEO_SX, &HF4241)
        System.Windows.Forms.Application.DoEvents()  'GIVE WINDOWS A CHANCE TO BREATH
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_SY, &HF4241)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEO_SY, &HF4241)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_SZ, &HF4241)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEO_SZ, &HF4241)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_EX, &HF4241)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEO_EX, &HF4241)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_EY, &HF4241)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEO_EY, &HF4241)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_EZ, &HF4241)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEO_EZ, &HF4241)
        System.Windows.Forms.Application.DoEvents()  'GIVE WINDOWS A CHANCE TO BREATH
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS, &HF4241)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS, &HF4241)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.N_CONTROLPOINTS, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.N_CONTROLPOINTS, 0)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.SCAN_AXISVEC_I, &HF4241)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SCAN_AXISVEC_I, &HF4241)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.SCAN_AXISVEC_J, &HF4241)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SCAN_AXISVEC_J, &HF4241)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.SCAN_AXISVEC_K, &HF4241)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SCAN_AXISVEC_K, &HF4241)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.SCAN_INITDIR_I, &HF4241)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SCAN_INITDIR_I, &HF4241)
        System.Windows.Forms.Application.DoEvents()  'GIVE WINDOWS A CHANCE TO BREATH
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.SCAN_INITDIR_J, &HF4241)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SCAN_INITDIR_J, &HF4241)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.SCAN_INITDIR_K, &HF4241)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SCAN_INITDIR_K, &HF4241)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.SCAN_INITVEC_I, &HF4241)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SCAN_INITVEC_I, &HF4241)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.SCAN_INITVEC_J, &HF4241)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SCAN_INITVEC_J, &HF4241)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.SCAN_INITVEC_K, &HF4241)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SCAN_INITVEC_K, &HF4241)
        System.Windows.Forms.Application.DoEvents()  'GIVE WINDOWS A CHANCE TO BREATH
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.SCAN_ENDVEC_I, &HF4241)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SCAN_ENDVEC_I, &HF4241)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.SCAN_ENDVEC_J, &HF4241)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SCAN_ENDVEC_J, &HF4241)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.SCAN_ENDVEC_K, &HF4241)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SCAN_ENDVEC_K, &HF4241)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.SCAN_CUTPLANEVEC_I, &HF4241)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SCAN_CUTPLANEVEC_I, &HF4241)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.SCAN_CUTPLANEVEC_J, &HF4241)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SCAN_CUTPLANEVEC_J, &HF4241)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.SCAN_CUTPLANEVEC_K, &HF4241)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SCAN_CUTPLANEVEC_K, &HF4241)
        ' The hit type is forced to VECTOR and is not copied from the source scan.
        RetVal = Cmd2.PutText("VECTOR", PCDLRN.ENUM_FIELD_TYPES.HIT_TYPE, &HF4245)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.FILTER_TYPE, &HF4242)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.FILTER_TYPE, &HF4242)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.F_INCREMENT, &HF4242)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.F_INCREMENT, &HF4242)
        ' The source boundary type is read, but a single space is written in its place. InVal is
        ' overwritten on the next read, so the source value is not carried over.
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.SCAN_BNDRY_TYPE, &HF4244)
        RetVal = Cmd2.PutText(" ", PCDLRN.ENUM_FIELD_TYPES.SCAN_BNDRY_TYPE, &HF4244)
        ' The axis and end vectors were already copied under another type index above. They are
        ' copied again here under this index, because each index is a separate field set.
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_X, &HF4244)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEO_X, &HF4244)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_Y, &HF4244)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEO_Y, &HF4244)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_Z, &HF4244)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEO_Z, &HF4244)
        System.Windows.Forms.Application.DoEvents()
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.SCAN_AXISVEC_I, &HF4244)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SCAN_AXISVEC_I, &HF4244)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.SCAN_AXISVEC_J, &HF4244)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SCAN_AXISVEC_J, &HF4244)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.SCAN_AXISVEC_K, &HF4244)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SCAN_AXISVEC_K, &HF4244)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.SCAN_ENDVEC_I, &HF4244)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SCAN_ENDVEC_I, &HF4244)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.SCAN_ENDVEC_J, &HF4244)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SCAN_ENDVEC_J, &HF4244)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.SCAN_ENDVEC_K, &HF4244)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SCAN_ENDVEC_K, &HF4244)
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.SCAN_CROSS_TOTAL, &HF4244)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SCAN_CROSS_TOTAL, &HF4244)
        ' The hit count is copied first and then reused as the loop bound. For example, "3" gives
        ' indices 1 to 3, and each hit writes six values twice, which is 36 PutText calls in all.
        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.N_HITS, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.N_HITS, 0)
        ' CLng raises an error if the count text is not numeric. A count of 0 skips the loop,
        ' which leaves the scan with no per-hit points. The result is held in a Double, and the
        ' Long loop index is compared against it.
        NumHits = CLng(InVal)
        For Index = 1 To NumHits
            ' The same InVal is written to both THEO and MEAS, so each hit's measured value starts
            ' equal to its nominal value.
            InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_X, Index)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEO_X, Index)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.MEAS_X, Index)
            InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_Y, Index)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEO_Y, Index)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.MEAS_Y, Index)
            InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_Z, Index)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEO_Z, Index)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.MEAS_Z, Index)
            ' DoEvents runs twice per hit so the window keeps processing messages during long
            ' copies with many hits.
            System.Windows.Forms.Application.DoEvents()   'GIVE WINDOWS A CHANCE TO BREATH
            InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_I, Index)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEO_I, Index)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.MEAS_I, Index)
            InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_J, Index)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEO_J, Index)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.MEAS_J, Index)
            InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_K, Index)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEO_K, Index)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.MEAS_K, Index)
            System.Windows.Forms.Application.DoEvents()   'GIVE WINDOWS A CHANCE TO BREATH
        Next
    End Sub

    ''' <summary>
    ''' Appends a recall command of the current alignment's type and fills in its file name,
    ''' internal/external flag and reference ID. The alignment values are read from the shared
    ''' Cmd1's parent, not from the Cmd argument, which supplies only the command type.
    ''' SetMasterOrSlave runs last, after every field is written.
    ''' </summary>
    Public Sub AddRecallAlignmentCommandBeforeScanOnTheTop(ByVal Cmd As PCDLRN.Command)
        CMDs2.Add(Cmd.Parent.CurrentAlignment.Type, True) ' ID IS NOT DISPLAYED
        Cmd2 = CMDs2.LastCommand
        ' I AM RECALLING THE ALIGNMENT AND AN ID HAS N)OT BEEN ASSIGNED TO IT YET, SO USE DEFAULTS.
        ' ASSUME WE ARE DEALING WITH AN INTERAL ALGINMENT
        ' FOR ALL INTERNAL ALIGNMENTS, THE NAME OF THE FILE WILL BE THE NAME OF THE ID OF THE ERROR THAT NEEDS TO BE CORRECTED BEFORE PROCEEDING
        RetVal = Cmd2.PutText(Cmd1.Parent.CurrentAlignment.AlignmentCommand.InitID, PCDLRN.ENUM_FIELD_TYPES.FILE_NAME, 0)
        ' UCase uppercases the text, so a lower-case ExternalID is stored in capitals.
        RetVal = Cmd2.PutText(UCase(Cmd1.Parent.CurrentAlignment.AlignmentCommand.ExternalID), PCDLRN.ENUM_FIELD_TYPES.INTERNAL_EXTERNAL, 0)
        System.Windows.Forms.Application.DoEvents() ' GIVE WINDOWS A CHANCE TO BREATH
        ' NEXT TWO LINES ARE INCASE I INPUT A NAME MANUALLY
        RetVal = Cmd2.PutText(UCase(Cmd1.Parent.CurrentAlignment.AlignmentCommand.ExternalFileID), PCDLRN.ENUM_FIELD_TYPES.FILE_NAME, 0)
        ' The reference ID is the uppercased InitID of the same alignment that was used for the
        ' file name.
        RetVal = Cmd2.PutText(UCase(Cmd1.Parent.CurrentAlignment.AlignmentCommand.InitID), PCDLRN.ENUM_FIELD_TYPES.REF_ID, 0)
        SetMasterOrSlave()
    End Sub

End Module
