' Rebuilds scan commands in the CMDs2 command list. It walks the ScanCommand slots in order and,
' for each one, appends either a converted copy of a DCC or basic scan, or an end-of-feature
' command for an empty slot that is flagged in EndMeasureCommand. All state passes through
' module-level variables (Cmd1, Cmd2, CMDs2, InVal, RetVal, the language code and the conversion
' flags), so each new command is configured through Cmd2 immediately after Add makes it
' CMDs2.LastCommand. Each converted scan gets a recall-alignment call and SetMasterOrSlave, an ID
' with a language-specific suffix, and method and filter texts spelled according to
' strPCDMISLanguage. Basic scans copy their geometry and every hit from the source, and a basic
' scan flagged as standing alone is wrapped in a new DCC scan that is closed by an end-of-feature
' command.
Imports PCDLRN
Imports PCDLRN.ENUM_FIELD_TYPES

Partial Module Procedures

    ''' <summary>
    ''' Groups an install path, a version name and a version number, the number kept both as text
    ''' and as a Double.
    ''' </summary>
    Public Structure PCDMIS_Version_EX
        Public strInstPath As String
        Public strVersionName As String
        Public strVersionNumber As String
        Public dblVersionNumber As Double
    End Structure




    ''' <summary>
    ''' Walks slots 1 through ScanCommandCounter in order, so output commands appear in CMDs2 in the
    ''' same order as the source slots; a counter below 1 adds nothing.
    ''' </summary>
    Public Sub CreateAllTheScansAsScansOnTheTop()

        For ct1 = 1 To ScanCommandCounter
            ' Reset for every slot so a value set while handling an earlier basic scan cannot
            ' carry into this one.
            ThisIsABasicScanAlone = False
            ' A slot holding Nothing clears Cmd1 instead of leaving the previous iteration's
            ' command in place, which routes the slot to the end-of-feature check at the bottom.
            If Not (ScanCommand(ct1) Is Nothing) Then
                Cmd1 = ScanCommand(ct1)
            Else
                Cmd1 = Nothing
            End If

            If Not Cmd1 Is Nothing Then

                'if it is basic scan and BS+SC  THEN it is not alone
                If Cmd1.ID <> "" And Cmd1.IsBasicScan = True Then
                    ' Set only when the source has a non-empty ID and reports IsBasicScan; VB's
                    ' And does not short-circuit, so both properties are read even when the ID is
                    ' empty.
                    ThisIsABasicScanAlone = True
                End If


                ' Moving the insertion point after the current last command makes the following
                ' Add calls append at the end, so LastCommand right after Add is the command just
                ' created.
                CMDs2.InsertionPointAfter(CMDs2.LastCommand)
                If Cmd1.Type = OBTYPE.DCCSCAN_OBJECT Then
                    ' Called before Add, so whatever it inserts precedes the new scan in CMDs2.
                    AddRecallAlignmentCommandBeforeScanOnTheTop(Cmd1)

                    ' The new command has the same type as the source; Cmd2 then refers to it
                    ' through LastCommand.
                    CMDs2.Add(Cmd1.Type, True)
                    Cmd2 = CMDs2.LastCommand()

                    ' Called once Cmd2 points at the new command.
                    SetMasterOrSlave()

                    ' Only EN and ES are handled; for any other language code the new command
                    ' keeps its default ID. Example: source ID SCN1 with EN gives SCN1_MOTION.
                    If strPCDMISLanguage = "EN" Then Cmd2.ID = Cmd1.ID & "_MOTION"
                    If strPCDMISLanguage = "ES" Then Cmd2.ID = Cmd1.ID & "_MOVIMIENTO"


                    ' Both modes are set on the ScanCommand object before the text fields below
                    ' are written.
                    Cmd2.ScanCommand.NominalMode = BSCANNMODE_ENUM.BSCANNMODE_MASTERDATA
                    Cmd2.ScanCommand.OperationMode = BSCANOPMODE_ENUM.BSCANOPMODE_DEFINEPATHFROMHITS

                    InVal = Cmd1.GetText(METHOD_TYPE, 0)
                    ' Method type, reduction filter and filter-lines values are written in the
                    ' spelling for the active language, following the same EN/ES split as the ID
                    ' suffix.
                    If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("FREEFORM", METHOD_TYPE, 0)
                    If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("FORMALIBRE", METHOD_TYPE, 0)
                    ' DoEvents between batches of PutText calls lets the form process messages and
                    ' repaint during long conversions.
                    System.Windows.Forms.Application.DoEvents()
                    ' The reference ID is set to NewPointCloudName here unconditionally; the
                    ' point-cloud check further down writes the same value again.
                    RetVal = Cmd2.PutText(NewPointCloudName, REF_ID, 0)
                    RetVal = Cmd2.PutText("NO", DISPLAY_HITS, 0)
                    RetVal = Cmd2.PutText("NO", SHOW_DETAILS, 0)

                    ' Initial vector and direction are fixed at 0,0,1 rather than copied from the
                    ' source scan.
                    RetVal = Cmd2.PutText("0", SCAN_INITVEC_I, 0)
                    RetVal = Cmd2.PutText("0", SCAN_INITVEC_J, 0)
                    RetVal = Cmd2.PutText("1", SCAN_INITVEC_K, 0)
                    RetVal = Cmd2.PutText("0", SCAN_INITDIR_I, 0)
                    RetVal = Cmd2.PutText("0", SCAN_INITDIR_J, 0)
                    RetVal = Cmd2.PutText("1", SCAN_INITDIR_K, 0)
                    System.Windows.Forms.Application.DoEvents()
                    ' Boundary point fields use index 1, unlike the index 0 used for the other
                    ' fields, and place that point at 0,0,0.
                    RetVal = Cmd2.PutText("0", BOUNDARY_POINT_X, 1)
                    RetVal = Cmd2.PutText("0", BOUNDARY_POINT_Y, 1)
                    RetVal = Cmd2.PutText("0", BOUNDARY_POINT_Z, 1)
                    ' Fixed settings follow: scan mode, sensitivity, an overscan of 10, and
                    ' clipping distances of 100 up and right and 0 low and left.
                    RetVal = Cmd2.PutText("3B", SCAN_MODE, 0)
                    RetVal = Cmd2.PutText("NORMAL", SENSITIVITY_MODE, 0)

                    RetVal = Cmd2.PutText("10", LASER_STRIPE_OVERSCAN, 0)
                    If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("DES", REDUCTION_FILTER, 0)
                    If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("OFF", REDUCTION_FILTER, 0)
                    System.Windows.Forms.Application.DoEvents()
                    If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("Desactivado", FILTER_LINES_TOGGLE, 0)
                    If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("Disabled", FILTER_LINES_TOGGLE, 0)
                    RetVal = Cmd2.PutText("100", LASER_CLIP_UP_DIST, 0)
                    RetVal = Cmd2.PutText("0", LASER_CLIP_LOW_DIST, 0)
                    RetVal = Cmd2.PutText("0", LASER_CLIP_LEFT_DIST, 0)
                    RetVal = Cmd2.PutText("100", LASER_CLIP_RIGHT_DIST, 0)

                    ' True only when PointCloudCreated is set and either ScanConversionType is 2
                    ' or GlobalConversionType is 1; for example, PointCloudCreated True,
                    ' ScanConversionType 0 and GlobalConversionType 1 still rewrites REF_ID.
                    If (PointCloudCreated = True And ScanConversionType = CByte(2)) Or (PointCloudCreated = True And GlobalConversionType = CByte(1)) Then
                        RetVal = Cmd2.PutText(NewPointCloudName, REF_ID, 0)
                    End If
                    ' Shows the source and new IDs with their type descriptions in Label2, and
                    ' Refresh repaints the label at once instead of waiting for the next message
                    ' pass.
                    If (Not Cmd1 Is Nothing) And (Not Cmd2 Is Nothing) Then
                        Form1.Label2.Text = "Converted command    " & Cmd1.ID & " Type: " & Cmd1.TypeDescription & "  >>>>  " &
                                            Cmd2.ID & " Type: " & Cmd2.TypeDescription
                        Form1.Label2.Refresh()
                    End If

                End If

                ' A separate If rather than ElseIf, but the two type tests exclude each other, so
                ' a command enters at most one branch.
                If Cmd1.Type = OBTYPE.BASIC_SCAN_OBJECT Then
                    Dim intHit As Long
                    ' A stand-alone basic scan first gets a new DCC scan configured the same way
                    ' as in the DCC branch above, without the status label update; the basic scan
                    ' is then added after it, and the group is closed at the end of this branch.
                    If ThisIsABasicScanAlone = True Then
                        AddRecallAlignmentCommandBeforeScanOnTheTop(Cmd1)
                        CMDs2.Add(OBTYPE.DCCSCAN_OBJECT, True)
                        Cmd2 = CMDs2.LastCommand()

                        SetMasterOrSlave()


                        ' In the stand-alone case the _MOTION or _MOVIMIENTO ID goes on this DCC
                        ' scan, and the basic scan added below keeps its default ID.
                        If strPCDMISLanguage = "EN" Then Cmd2.ID = Cmd1.ID & "_MOTION"
                        If strPCDMISLanguage = "ES" Then Cmd2.ID = Cmd1.ID & "_MOVIMIENTO"


                        Cmd2.ScanCommand.NominalMode = BSCANNMODE_ENUM.BSCANNMODE_MASTERDATA
                        Cmd2.ScanCommand.OperationMode = BSCANOPMODE_ENUM.BSCANOPMODE_DEFINEPATHFROMHITS

                        InVal = Cmd1.GetText(METHOD_TYPE, 0)
                        If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("FREEFORM", METHOD_TYPE, 0)
                        If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("FORMALIBRE", METHOD_TYPE, 0)
                        System.Windows.Forms.Application.DoEvents()
                        RetVal = Cmd2.PutText(NewPointCloudName, REF_ID, 0)
                        RetVal = Cmd2.PutText("NO", DISPLAY_HITS, 0)
                        RetVal = Cmd2.PutText("NO", SHOW_DETAILS, 0)

                        RetVal = Cmd2.PutText("0", SCAN_INITVEC_I, 0)
                        RetVal = Cmd2.PutText("0", SCAN_INITVEC_J, 0)
                        RetVal = Cmd2.PutText("1", SCAN_INITVEC_K, 0)
                        RetVal = Cmd2.PutText("0", SCAN_INITDIR_I, 0)
                        RetVal = Cmd2.PutText("0", SCAN_INITDIR_J, 0)
                        RetVal = Cmd2.PutText("1", SCAN_INITDIR_K, 0)
                        System.Windows.Forms.Application.DoEvents()
                        RetVal = Cmd2.PutText("0", BOUNDARY_POINT_X, 1)
                        RetVal = Cmd2.PutText("0", BOUNDARY_POINT_Y, 1)
                        RetVal = Cmd2.PutText("0", BOUNDARY_POINT_Z, 1)
                        RetVal = Cmd2.PutText("3B", SCAN_MODE, 0)
                        RetVal = Cmd2.PutText("NORMAL", SENSITIVITY_MODE, 0)

                        RetVal = Cmd2.PutText("10", LASER_STRIPE_OVERSCAN, 0)
                        If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("DES", REDUCTION_FILTER, 0)
                        If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("OFF", REDUCTION_FILTER, 0)
                        System.Windows.Forms.Application.DoEvents()
                        If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("Desactivado", FILTER_LINES_TOGGLE, 0)
                        If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("Disabled", FILTER_LINES_TOGGLE, 0)
                        RetVal = Cmd2.PutText("100", LASER_CLIP_UP_DIST, 0)
                        RetVal = Cmd2.PutText("0", LASER_CLIP_LOW_DIST, 0)
                        RetVal = Cmd2.PutText("0", LASER_CLIP_LEFT_DIST, 0)
                        RetVal = Cmd2.PutText("100", LASER_CLIP_RIGHT_DIST, 0)

                        If (PointCloudCreated = True And ScanConversionType = CByte(2)) Or (PointCloudCreated = True And GlobalConversionType = CByte(1)) Then
                            RetVal = Cmd2.PutText(NewPointCloudName, REF_ID, 0)
                        End If
                    End If

                    ' In the stand-alone case the alignment call already ran before the wrapping
                    ' DCC scan, so here it runs only for non-alone scans that have an ID; a basic
                    ' scan with an empty ID gets none.
                    If Cmd1.ID <> "" And ThisIsABasicScanAlone = False Then
                        AddRecallAlignmentCommandBeforeScanOnTheTop(Cmd1)
                    End If

                    ' Appended after any DCC wrapper, so in the stand-alone case the basic scan
                    ' directly follows it.
                    CMDs2.Add(OBTYPE.BASIC_SCAN_OBJECT, True)
                    Cmd2 = CMDs2.LastCommand()

                    ' Same condition as the alignment call above. Example: ID BS1, not alone, EN
                    ' gives BS1_MOTION; when alone, the basic scan keeps its default ID.
                    If Cmd1.ID <> "" And ThisIsABasicScanAlone = False Then
                        If strPCDMISLanguage = "EN" Then Cmd2.ID = Cmd1.ID & "_MOTION"
                        If strPCDMISLanguage = "ES" Then Cmd2.ID = Cmd1.ID & "_MOVIMIENTO"
                    End If

                    SetMasterOrSlave()

                    ' Basic-scan fields are addressed with type indices such as 1000001, and each
                    ' copy below reads and writes the same index so both commands refer to the
                    ' same sub-field.
                    If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("FREEFORM", BSMETHOD_TYPE, 1000001)
                    If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("FORMALIBRE", BSMETHOD_TYPE, 1000001)


                    RetVal = Cmd2.PutText("NO", DISPLAY_HITS, 0)
                    RetVal = Cmd2.PutText("NO", SHOW_DETAILS, 0)

                    ' The fields below are read from Cmd1 as text and written unchanged to Cmd2 at
                    ' the same field and index, so no unit or format conversion happens here.
                    InVal = Cmd1.GetText(FIND_NOMS_TYPE, 1000006)
                    RetVal = Cmd2.PutText(InVal, FIND_NOMS_TYPE, 1000006)
                    InVal = Cmd1.GetText(THEO_SX, 1000001)
                    RetVal = Cmd2.PutText(InVal, THEO_SX, 1000001)
                    InVal = Cmd1.GetText(THEO_SY, 1000001)
                    RetVal = Cmd2.PutText(InVal, THEO_SY, 1000001)
                    System.Windows.Forms.Application.DoEvents()
                    InVal = Cmd1.GetText(THEO_SZ, 1000001)
                    RetVal = Cmd2.PutText(InVal, THEO_SZ, 1000001)
                    InVal = Cmd1.GetText(THEO_EX, 1000001)
                    RetVal = Cmd2.PutText(InVal, THEO_EX, 1000001)
                    InVal = Cmd1.GetText(THEO_EY, 1000001)
                    RetVal = Cmd2.PutText(InVal, THEO_EY, 1000001)
                    InVal = Cmd1.GetText(THEO_EZ, 1000001)
                    RetVal = Cmd2.PutText(InVal, THEO_EZ, 1000001)
                    InVal = Cmd1.GetText(F_THICKNESS, 1000001)
                    RetVal = Cmd2.PutText(InVal, F_THICKNESS, 1000001)
                    System.Windows.Forms.Application.DoEvents()
                    InVal = Cmd1.GetText(N_CONTROLPOINTS, 0)
                    RetVal = Cmd2.PutText(InVal, N_CONTROLPOINTS, 0)
                    InVal = Cmd1.GetText(SCAN_AXISVEC_I, 1000001)
                    RetVal = Cmd2.PutText(InVal, SCAN_AXISVEC_I, 1000001)
                    InVal = Cmd1.GetText(SCAN_AXISVEC_J, 1000001)
                    RetVal = Cmd2.PutText(InVal, SCAN_AXISVEC_J, 1000001)
                    InVal = Cmd1.GetText(SCAN_AXISVEC_K, 1000001)
                    RetVal = Cmd2.PutText(InVal, SCAN_AXISVEC_K, 1000001)
                    InVal = Cmd1.GetText(SCAN_INITDIR_I, 1000001)
                    RetVal = Cmd2.PutText(InVal, SCAN_INITDIR_I, 1000001)
                    InVal = Cmd1.GetText(SCAN_INITDIR_J, 1000001)
                    RetVal = Cmd2.PutText(InVal, SCAN_INITDIR_J, 1000001)
                    InVal = Cmd1.GetText(SCAN_INITDIR_K, 1000001)
                    RetVal = Cmd2.PutText(InVal, SCAN_INITDIR_K, 1000001)
                    InVal = Cmd1.GetText(SCAN_INITVEC_I, 1000001)
                    RetVal = Cmd2.PutText(InVal, SCAN_INITVEC_I, 1000001)
                    System.Windows.Forms.Application.DoEvents()
                    InVal = Cmd1.GetText(SCAN_INITVEC_J, 1000001)
                    RetVal = Cmd2.PutText(InVal, SCAN_INITVEC_J, 1000001)
                    InVal = Cmd1.GetText(SCAN_INITVEC_K, 1000001)
                    RetVal = Cmd2.PutText(InVal, SCAN_INITVEC_K, 1000001)
                    InVal = Cmd1.GetText(SCAN_ENDVEC_I, 1000001)
                    RetVal = Cmd2.PutText(InVal, SCAN_ENDVEC_I, 1000001)
                    InVal = Cmd1.GetText(SCAN_ENDVEC_J, 1000001)
                    RetVal = Cmd2.PutText(InVal, SCAN_ENDVEC_J, 1000001)
                    InVal = Cmd1.GetText(SCAN_ENDVEC_K, 1000001)
                    RetVal = Cmd2.PutText(InVal, SCAN_ENDVEC_K, 1000001)
                    InVal = Cmd1.GetText(SCAN_CUTPLANEVEC_I, 1000001)
                    RetVal = Cmd2.PutText(InVal, SCAN_CUTPLANEVEC_I, 1000001)
                    System.Windows.Forms.Application.DoEvents()
                    InVal = Cmd1.GetText(SCAN_CUTPLANEVEC_J, 1000001)
                    RetVal = Cmd2.PutText(InVal, SCAN_CUTPLANEVEC_J, 1000001)
                    InVal = Cmd1.GetText(SCAN_CUTPLANEVEC_K, 1000001)
                    RetVal = Cmd2.PutText(InVal, SCAN_CUTPLANEVEC_K, 1000001)
                    ' The hit type is forced to VECTOR rather than copied from the source.
                    RetVal = Cmd2.PutText("VECTOR", HIT_TYPE, 1000005)
                    InVal = Cmd1.GetText(FILTER_TYPE, 1000002)
                    RetVal = Cmd2.PutText(InVal, FILTER_TYPE, 1000002)
                    InVal = Cmd1.GetText(F_INCREMENT, 1000002)
                    RetVal = Cmd2.PutText(InVal, F_INCREMENT, 1000002)

                    InVal = Cmd1.GetText(THEO_X, 1000004)
                    RetVal = Cmd2.PutText(InVal, THEO_X, 1000004)
                    InVal = Cmd1.GetText(THEO_Y, 1000004)
                    RetVal = Cmd2.PutText(InVal, THEO_Y, 1000004)
                    InVal = Cmd1.GetText(THEO_Z, 1000004)
                    RetVal = Cmd2.PutText(InVal, THEO_Z, 1000004)
                    System.Windows.Forms.Application.DoEvents()
                    InVal = Cmd1.GetText(SCAN_AXISVEC_I, 1000004)
                    RetVal = Cmd2.PutText(InVal, SCAN_AXISVEC_I, 1000004)
                    InVal = Cmd1.GetText(SCAN_AXISVEC_J, 1000004)
                    RetVal = Cmd2.PutText(InVal, SCAN_AXISVEC_J, 1000004)
                    InVal = Cmd1.GetText(SCAN_AXISVEC_K, 1000004)
                    RetVal = Cmd2.PutText(InVal, SCAN_AXISVEC_K, 1000004)
                    InVal = Cmd1.GetText(SCAN_ENDVEC_I, 1000004)
                    RetVal = Cmd2.PutText(InVal, SCAN_ENDVEC_I, 1000004)
                    InVal = Cmd1.GetText(SCAN_ENDVEC_J, 1000004)
                    RetVal = Cmd2.PutText(InVal, SCAN_ENDVEC_J, 1000004)
                    InVal = Cmd1.GetText(SCAN_ENDVEC_K, 1000004)
                    RetVal = Cmd2.PutText(InVal, SCAN_ENDVEC_K, 1000004)
                    InVal = Cmd1.GetText(SCAN_CROSS_TOTAL, 1000004)
                    RetVal = Cmd2.PutText(InVal, SCAN_CROSS_TOTAL, 1000004)

                    ' The hit count is copied as text and then parsed; a non-numeric value makes
                    ' CLng throw, and a count of 0 skips the loop.
                    InVal = Cmd1.GetText(N_HITS, 0)
                    RetVal = Cmd2.PutText(InVal, N_HITS, 0)


                    Dim HitsCount As Long = CLng(InVal)
                    ' Each source hit's nominal X, Y, Z and I, J, K are written as both the
                    ' nominal and the measured values of the new hit. Example: N_HITS "3" gives
                    ' three passes of six reads and twelve writes, 36 PutText calls.
                    For intHit = 1 To HitsCount
                        InVal = Cmd1.GetText(THEO_X, intHit)
                        RetVal = Cmd2.PutText(InVal, THEO_X, intHit)
                        RetVal = Cmd2.PutText(InVal, MEAS_X, intHit)

                        InVal = Cmd1.GetText(THEO_Y, intHit)
                        RetVal = Cmd2.PutText(InVal, THEO_Y, intHit)
                        RetVal = Cmd2.PutText(InVal, MEAS_Y, intHit)
                        InVal = Cmd1.GetText(THEO_Z, intHit)
                        RetVal = Cmd2.PutText(InVal, THEO_Z, intHit)
                        RetVal = Cmd2.PutText(InVal, MEAS_Z, intHit)
                        System.Windows.Forms.Application.DoEvents()
                        InVal = Cmd1.GetText(THEO_I, intHit)
                        RetVal = Cmd2.PutText(InVal, THEO_I, intHit)
                        RetVal = Cmd2.PutText(InVal, MEAS_I, intHit)
                        InVal = Cmd1.GetText(THEO_J, intHit)
                        RetVal = Cmd2.PutText(InVal, THEO_J, intHit)
                        RetVal = Cmd2.PutText(InVal, MEAS_J, intHit)
                        InVal = Cmd1.GetText(THEO_K, intHit)
                        RetVal = Cmd2.PutText(InVal, THEO_K, intHit)
                        RetVal = Cmd2.PutText(InVal, MEAS_K, intHit)
                        System.Windows.Forms.Application.DoEvents()
                    Next

                    ' Same status message as in the DCC branch, shown once all hits have been
                    ' copied.
                    If (Not Cmd1 Is Nothing) And (Not Cmd2 Is Nothing) Then
                        Form1.Label2.Text = "Converted command    " & Cmd1.ID & " Type: " & Cmd1.TypeDescription & "  >>>>  " &
                                            Cmd2.ID & " Type: " & Cmd2.TypeDescription
                        Form1.Label2.Refresh()
                    End If
                    ' The modes are applied after the hits are written, through BasicScanCommand
                    ' rather than ScanCommand.
                    Cmd2.BasicScanCommand.OperationMode = BSCANOPMODE_ENUM.BSCANOPMODE_DEFINEPATHFROMHITS
                    Cmd2.BasicScanCommand.NominalMode = BSCANNMODE_ENUM.BSCANNMODE_MASTERDATA

                    ' Closes the group opened by the wrapping DCC scan; the flag is then cleared
                    ' for the next slot.
                    If ThisIsABasicScanAlone = True Then CMDs2.Add(OBTYPE.END_MEASURED_FEATURE, True)
                    ThisIsABasicScanAlone = False
                End If
            Else
                ' An empty slot produces output only when its EndMeasureCommand entry is True, so
                ' the source array can place end-of-feature commands between scans.
                If EndMeasureCommand(ct1) = True Then
                    CMDs2.Add(OBTYPE.END_MEASURED_FEATURE, True)
                End If
            End If

        Next


    End Sub


End Module
