' Rebuilds commands from a source part program into a destination command list, with Cmd1 as the
' source command and Cmd2 always reassigned to the command just added to CMDs2. Report and comment
' commands are recreated field by field; the formatting commands hand their work to
' CasoCopyPaste_1. DeterminePCDMISVersion fills strPCDMISVersion, which DeterminePCDMISLanguage
' needs to pick its file, so it must run first. The language result then decides which localized
' values CreateScanAsScan_Header writes. All routines share module state (Cmd1, Cmd2, CMDs2,
' InVal, RetVal, ct1) rather than passing values, except the cone-angle and scan-lookup helpers,
' which return through ByRef arguments.
Imports System
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Threading.Thread
Imports Microsoft.VisualBasic.Logging
Imports System.Math

Partial Module Procedures

    'array to store information about versions

    Sub CasoReports()
        ' The new report has the same type as Cmd1 and is taken back from LastCommand. It receives
        ' the source ID so that later references by name still resolve.
        CMDs2.Add(Cmd1.Type, True)
        Cmd2 = CMDs2.LastCommand
        Cmd2.ID = Cmd1.ID
        System.Windows.Forms.Application.DoEvents()
        ' SetMasterOrSlave reads both Cmd1 and Cmd2, so it can only run once Cmd2 has been set to
        ' the new command.
        Call SetMasterOrSlave()

        ' Each field is read as text at index 0 and written at the same index. RetVal is
        ' overwritten on every call and never checked.
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.FILE_NAME, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.FILE_NAME, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.AUTO_PRINT, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.AUTO_PRINT, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.INLINE_LEGACY_REPORT, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.INLINE_LEGACY_REPORT, 0)
        System.Windows.Forms.Application.DoEvents()

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.SECTION_INDEX, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SECTION_INDEX, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.SUB_NAME, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SUB_NAME, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.SHOW_DETAILS, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SHOW_DETAILS, 0)

        ' Assignment pairs are indexed from 1 and stop at the first empty destination expression
        ' or after 1000 pairs. For example, with three pairs, indices 1 to 3 are copied and index
        ' 4 is empty, so the loop exits with ct1 = 4.
        ct1 = 1
        Do
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DEST_EXPR, ct1)
            If InVal = "" Then Exit Do
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DEST_EXPR, ct1)
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.SRC_EXPR, ct1)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SRC_EXPR, ct1)
            System.Windows.Forms.Application.DoEvents()
            ct1 = ct1 + 1
        Loop Until ct1 > 1000

        ' Cmd2 still holds the copied report here, so its type equals Cmd1's. For a custom report,
        ' four documentation comments are added after it and a warning goes to the conversion log.
        If Cmd2.Type = PCDLRN.OBTYPE.HYPER_CUSTOM Then

            ' InVal is read again because the loop above left it holding an empty string or the
            ' last source expression.
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.FILE_NAME, 0)

            ' Each Add moves Cmd2 to the new comment, so after this block Cmd2 is the last "**"
            ' comment and no longer the report.
            CMDs2.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
            Cmd2 = CMDs2.LastCommand
            Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd2.CommentCommand.Comment = "**"
            System.Windows.Forms.Application.DoEvents()

            CMDs2.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
            Cmd2 = CMDs2.LastCommand
            Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd2.CommentCommand.Comment = "      CUSTOM REPORT COMMAND. PLEASE IMPORT FROM THE OTHER PARTPROGRAM"
            System.Windows.Forms.Application.DoEvents()

            CMDs2.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
            Cmd2 = CMDs2.LastCommand
            Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd2.CommentCommand.Comment = "      THE CUSTOM REPORT NAME ABOVE IS: " & InVal
            System.Windows.Forms.Application.DoEvents()

            CMDs2.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
            Cmd2 = CMDs2.LastCommand
            Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd2.CommentCommand.Comment = "**"
            System.Windows.Forms.Application.DoEvents()

            ' File number 100 is opened in append mode and closed straight away, so each warning
            ' is added to the end of the log without keeping it open. WarningsFound records that
            ' at least one warning was written.
            FileOpen(100, Procedures.ConversionLogFileName, OpenMode.Append)
            PrintLine(100, "WARNING: Custom report = " & Cmd1.ID & " must be imported from source Part Program. The Custom report name is: " & InVal)
            FileClose(100)
            Procedures.WarningsFound = True
        End If

        ' Checked on Cmd1 because a template report is never custom, so Cmd2 is still the copied
        ' report. On Error Resume Next skips any failure reading or writing REPORT_MODE and stays
        ' in force for the rest of the sub.
        If Cmd1.Type = PCDLRN.OBTYPE.HYPER_TEMPLATE Then
            On Error Resume Next
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.REPORT_MODE, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.REPORT_MODE, 0)
        End If

        ' Runs on whichever command Cmd2 holds last: the report, or the final "**" comment when a
        ' custom report was handled.
        Cmd2.Prev()
    End Sub

    ''' <summary>
    ''' Adds a comment of Cmd1's type after the last command with the same comment type and text.
    ''' </summary>
    Sub CasoComments()
        ' Unlike CasoReports, no ID is copied and no arm is set. Only the comment type and text
        ' move across, and the type is written before the text.
        CMDs2.Add(Cmd1.Type, True)
        Cmd2 = CMDs2.LastCommand
        System.Windows.Forms.Application.DoEvents()
        Cmd2.CommentCommand.CommentType = Cmd1.CommentCommand.CommentType
        Cmd2.CommentCommand.Comment = Cmd1.CommentCommand.Comment
    End Sub

    ' The report formatting commands carry values the conversion does not name, so they are
    ' copied whole through the clipboard.
    Sub CasoTableFormat()
        CasoCopyPaste_1()
    End Sub

    Sub CasoDimensionFormat()
        CasoCopyPaste_1()
    End Sub

    Sub CasoDimensionInfo()
        CasoCopyPaste_1()
    End Sub

    Sub CasoPointInfo()
        CasoCopyPaste_1()
    End Sub

    ''' <summary>
    ''' The `And` here evaluates both Is Nothing tests. This is harmless because neither test
    ''' touches a member of a null object.
    ''' </summary>
    Sub SetMasterOrSlave()
        If Not Cmd2 Is Nothing And Not Cmd1 Is Nothing Then
            System.Windows.Forms.Application.DoEvents()
            ' BothArms takes precedence. Otherwise the slave flag and then the master flag are
            ' applied, so if both are true the master call comes last.
            If Cmd1.BothArms Then
                Cmd2.SetBothArms()
            Else
                If Cmd1.SlaveArm Then
                    Cmd2.SetSlaveArm()
                End If
                If Cmd1.MasterArm Then
                    Cmd2.SetMasterArm()
                End If
            End If
            ' A source command with no arm flag at all gets both arms. For example, with
            ' MasterArm, SlaveArm and BothArms all False, SetBothArms is called.
            If Not Cmd1.MasterArm And Not Cmd1.SlaveArm And Not Cmd1.BothArms Then
                Cmd2.SetBothArms()
            End If
            Cmd2.ReDraw()
        End If
    End Sub

    ''' <summary>
    ''' Reads the language code from a language.dat file whose folder depends on strPCDMISVersion,
    ''' using fixed file number 1. With On Error Resume Next, a missing or unreadable file leaves
    ''' strLanguageFromFile empty, so neither the "EN" nor the "ES" branches in
    ''' CreateScanAsScan_Header will match.
    ''' </summary>
    Sub DeterminePCDMISLanguage()
        Dim strLanguageFromFile As String = ""
        On Error Resume Next
        ' InStr returns a position, and any nonzero position counts as True. A version string
        ' containing "2013 MR1" therefore takes this branch.
        If InStr(1, strPCDMISVersion, "2013 MR1") Then
            FileOpen(1, "C:\ProgramData\WAI\PC-DMIS\2013 MR1\language.dat", OpenMode.Input)
            strLanguageFromFile = LineInput(1)
            FileClose(1)
        Else
            ' `Or` combines the two Integer positions bitwise. The result is nonzero, and so True,
            ' when either year appears in the string.
            If InStr(1, strPCDMISVersion, "2014") Or InStr(1, strPCDMISVersion, "2015") Then
                FileOpen(1, "C:\ProgramData\WAI\language.dat", OpenMode.Input)
                strLanguageFromFile = LineInput(1)
                FileClose(1)
            Else
                FileOpen(1, "C:\ProgramData\Hexagon\language.dat", OpenMode.Input)
                strLanguageFromFile = LineInput(1)
                FileClose(1)
            End If
        End If
        ' The value is trimmed and upper-cased so that a line such as "en " still compares equal
        ' to "EN".
        strPCDMISLanguage = UCase(Trim(strLanguageFromFile))
    End Sub

    ''' <summary>
    ''' Maps the version string to a number in PCDMIS_Version(0). The tests run in order and the
    ''' first match wins; GoTo 50 skips the fallback assignment at the end.
    ''' </summary>
    Sub DeterminePCDMISVersion()
        strPCDMISVersion = PCDApp.VersionString
        ' A 2013 string needs both "2013" and "MR1"; any other 2013 string reaches the fallback.
        If InStr(1, strPCDMISVersion, "2013") > 0 And InStr(1, strPCDMISVersion, "MR1") > 0 Then
            'this is 8.1 version
            PCDMIS_Version(0).dblVersionNumber = 8.1
            GoTo 50

        Else
            ' "2014.1" is excluded here because it also contains "2014". Without that exclusion,
            ' the 9.1 branch below could never be reached.
            If InStr(1, strPCDMISVersion, "2014") > 0 And InStr(1, strPCDMISVersion, "2014.1") = 0 Then
                'this is 9.0 version
                PCDMIS_Version(0).dblVersionNumber = 9.0
                GoTo 50

            Else
                If InStr(1, strPCDMISVersion, "2014.1") Then
                    'this is 9.1 version
                    PCDMIS_Version(0).dblVersionNumber = 9.1
                    GoTo 50

                Else
                    If InStr(1, strPCDMISVersion, "2015.0") Then
                        'this is 10.0 version
                        PCDMIS_Version(0).dblVersionNumber = 10
                        GoTo 50

                    Else
                        If InStr(1, strPCDMISVersion, "2015.1") Then
                            'this is 10.1 Version
                            PCDMIS_Version(0).dblVersionNumber = 10.1
                            GoTo 50

                        Else
                            If InStr(1, strPCDMISVersion, "2016.0") Then
                                'this is 11 Version
                                PCDMIS_Version(0).dblVersionNumber = 11
                                GoTo 50

                            Else
                                If InStr(1, strPCDMISVersion, "2016.1") Then
                                    'this is 11.1 Version
                                    PCDMIS_Version(0).dblVersionNumber = 11.1
                                    GoTo 50

                                Else
                                    If InStr(1, strPCDMISVersion, "2017 R1") Then
                                        'this is 2017 R1
                                        PCDMIS_Version(0).dblVersionNumber = 12.1
                                        GoTo 50
                                    Else
                                        If InStr(1, strPCDMISVersion, "2017 R2") Then
                                            'this is 2017 R2
                                            PCDMIS_Version(0).dblVersionNumber = 12.2
                                            GoTo 50
                                        Else

                                            If InStr(1, strPCDMISVersion, "2018 R1") Then
                                                'this is 2018 R1
                                                PCDMIS_Version(0).dblVersionNumber = 13.1
                                                GoTo 50
                                            Else

                                                If InStr(1, strPCDMISVersion, "2018 R2") Then
                                                    'this is 2018 R2
                                                    PCDMIS_Version(0).dblVersionNumber = 13.2
                                                    GoTo 50
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' The fallback joins the major and minor versions into a string such as "14.0", which is
        ' converted implicitly to a Double on assignment, giving 14.
        PCDMIS_Version(0).dblVersionNumber = PCDApp.MajorVersion & "." & PCDApp.MinorVersion
50:
    End Sub

    ''' <summary>
    ''' Returns the cone's included angle in degrees through dblAngle. Worked example: diameters
    ''' 20 and 10 with length 50 give a delta of 10, half of it over the length is 0.1, and twice
    ''' its arctangent is about 11.42.
    ''' </summary>
    Public Sub CalculoAnguloCono(ByRef PCDCmd As PCDLRN.Command, ByRef dblAngle As Double)
        Dim dblDiameterA As Double = 0
        Dim dblDiameterB As Double = 0
        Dim dblLength As Double = 0
        Dim dblDeltaDiametro As Double = 0
        Dim dblOpposite As Double = 0
        Dim dblDegrees As Double = 0
        Dim DiameterAString As String = ""
        Dim DiameterBString As String = ""
        Dim LengthString As String = ""
        ' The two diameters come from THEO_DIAM indices 1 and 2, and the length from THEO_LENGTH
        ' index 0. CDbl throws if any of these texts is not numeric.
        DiameterAString = PCDCmd.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_DIAM, 1)
        DiameterBString = PCDCmd.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_DIAM, 2)
        LengthString = PCDCmd.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_LENGTH, 0)
        dblDiameterA = CDbl(DiameterAString)
        dblDiameterB = CDbl(DiameterBString)
        dblLength = CDbl(LengthString)
        ' Either diameter may be the larger one, and equal diameters give an angle of zero.
        dblDeltaDiametro = Abs(dblDiameterA - dblDiameterB)
        ' Half the diameter difference is the radius difference, and dividing it by the length
        ' gives the tangent of the half-angle. A zero length gives Infinity and so an angle of
        ' 180, or NaN when the diameters are also equal.
        dblOpposite = dblDeltaDiametro / 2 / dblLength
        dblDegrees = Atan(dblOpposite) * 180 / PI
        dblAngle = 2 * dblDegrees
    End Sub

    ''' <summary>
    ''' Searches ScanCommand (1-based, up to ScanCommandCounter) for the entry whose unique ID pair
    ''' matches Cmd1's. It returns that command, the index after it, and how many entries lie
    ''' between it and the next end-measure flag.
    ''' </summary>
    Public Sub IdentifyScanToCreate(ByRef ScanComandToCreate As PCDLRN.Command, ByRef intNumberOfCommands As Integer, ByRef StartingPoint As Integer)
        Dim MeasureToSearchFor_A As Double = 0
        Dim MeasureToSearchFor_B As Double = 0
        Dim MeasureIncoming_A As Double = 0
        Dim MeasureIncoming_B As Double = 0
        Dim CommandComparisonRunner As Integer = 0
        Dim ScanCommandCounterEndMeasure As Integer = 0
        Cmd1.GetUniqueID(MeasureToSearchFor_A, MeasureToSearchFor_B)
        For CommandComparisonRunner = 1 To ScanCommandCounter
            If Not ScanCommand(CommandComparisonRunner) Is Nothing Then
                ScanCommand(CommandComparisonRunner).GetUniqueID(MeasureIncoming_A, MeasureIncoming_B)
            End If
            ' Both halves of the ID pair must match. If no entry matches, the For loop ends with
            ' CommandComparisonRunner = ScanCommandCounter + 1 and ScanComandToCreate is left
            ' unchanged.
            If MeasureToSearchFor_A = MeasureIncoming_A And MeasureToSearchFor_B = MeasureIncoming_B Then
                ScanComandToCreate = ScanCommand(CommandComparisonRunner)
                System.Windows.Forms.Application.DoEvents()
                Exit For
            End If
        Next CommandComparisonRunner

        ' StartingPoint is the first entry after the matched scan.
        StartingPoint = CommandComparisonRunner + 1
        ' The search for EndMeasureCommand starts at the matched index itself. If no flag is
        ' found, intNumberOfCommands keeps its incoming value.
        For ScanCommandCounterEndMeasure = CommandComparisonRunner To ScanCommandCounter
            If EndMeasureCommand(ScanCommandCounterEndMeasure) = True Then
                ' Counts the entries strictly between the scan and its end marker. For example, a
                ' scan at 5 with the marker at 9 gives StartingPoint 6 and a count of 9 - 5 - 1 =
                ' 3 (entries 6, 7 and 8).
                intNumberOfCommands = ScanCommandCounterEndMeasure - CommandComparisonRunner - 1
                System.Windows.Forms.Application.DoEvents()
                Exit For
            End If
        Next ScanCommandCounterEndMeasure

    End Sub

    ''' <summary>
    ''' The current arm on PCDPP2 is set before the scan is added: 1 for master and 2 for slave. If
    ''' neither flag is set, the current arm is left as it was.
    ''' </summary>
    Public Sub CreateScanAsScan_Header(ByVal NewScan As PCDLRN.Command)
        If NewScan.MasterArm Then
            PCDPP2.CurrentArm = 1
        Else
            If NewScan.SlaveArm Then
                PCDPP2.CurrentArm = 2
            End If
        End If
        ' A lone basic scan is always recreated as a DCC scan object. Any other scan keeps its
        ' source type.
        If ThisIsABasicScanAlone = True Then
            CMDs2.Add(PCDLRN.OBTYPE.DCCSCAN_OBJECT, True)
        Else
            CMDs2.Add(NewScan.Type, True)
        End If
        Cmd2 = CMDs2.LastCommand
        System.Windows.Forms.Application.DoEvents()

        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.ID, 0)
        ' The ID gets a suffix in the detected language. For a language other than "EN" or "ES",
        ' no ID is written at all.
        If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText(InVal & "_MOTION", PCDLRN.ENUM_FIELD_TYPES.ID, 0)
        If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText(InVal & "_MOVIMIENTO", PCDLRN.ENUM_FIELD_TYPES.ID, 0)

        InVal = NewScan.GetText(PCDLRN.ENUM_FIELD_TYPES.METHOD_TYPE, 0)
        ' The method field takes the localized name for freeform, chosen by the same language test
        ' as the ID.
        If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("FREEFORM", PCDLRN.ENUM_FIELD_TYPES.METHOD_TYPE, 0)
        If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("FORMALIBRE", PCDLRN.ENUM_FIELD_TYPES.METHOD_TYPE, 0)
        ' When a point cloud has been created, the scan is linked to it through REF_ID using
        ' NewPointCloudName.
        If PointCloudCreated = True Then
            RetVal = Cmd2.PutText(NewPointCloudName, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 0)
        End If
        System.Windows.Forms.Application.DoEvents()
        'necessary for PC-DMIS 2014
        Cmd2.ScanCommand.OperationMode = PCDLRN.BSCANOPMODE_ENUM.BSCANOPMODE_DEFINEPATHFROMHITS
        ' Path and nominal modes are set before the field values below; hit display and details
        ' are turned off.
        Cmd2.ScanCommand.NominalMode = PCDLRN.BSCANNMODE_ENUM.BSCANNMODE_MASTERDATA
        RetVal = Cmd2.PutText("NO", PCDLRN.ENUM_FIELD_TYPES.DISPLAY_HITS, 0)
        RetVal = Cmd2.PutText("NO", PCDLRN.ENUM_FIELD_TYPES.SHOW_DETAILS, 0)

        'Normal Vector
        RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.SCAN_INITVEC_I, 0)
        ' The normal is fixed at (0, 0, 1) whatever the source scan's vectors are.
        RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.SCAN_INITVEC_J, 0)
        RetVal = Cmd2.PutText("1", PCDLRN.ENUM_FIELD_TYPES.SCAN_INITVEC_K, 0)
        'orientation vector to the direction of the search
        System.Windows.Forms.Application.DoEvents()
        ' The initial search direction is also fixed at (0, 0, 1).
        RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.SCAN_INITDIR_I, 0)
        RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.SCAN_INITDIR_J, 0)
        RetVal = Cmd2.PutText("1", PCDLRN.ENUM_FIELD_TYPES.SCAN_INITDIR_K, 0)

        ' The first boundary point is placed at the origin.
        RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.BOUNDARY_POINT_X, 1)
        RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.BOUNDARY_POINT_Y, 1)
        RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.BOUNDARY_POINT_Z, 1)

        ' The scan, sensitivity and overscan settings are fixed values, not copied from NewScan.
        RetVal = Cmd2.PutText("3B", PCDLRN.ENUM_FIELD_TYPES.SCAN_MODE, 0)
        RetVal = Cmd2.PutText("NORMAL", PCDLRN.ENUM_FIELD_TYPES.SENSITIVITY_MODE, 0)
        RetVal = Cmd2.PutText("10", PCDLRN.ENUM_FIELD_TYPES.LASER_STRIPE_OVERSCAN, 0)
        System.Windows.Forms.Application.DoEvents()
        ' The reduction filter and line filter values are localized text. They are written only
        ' when the language is "EN" or "ES".
        If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("DES", PCDLRN.ENUM_FIELD_TYPES.REDUCTION_FILTER, 0)
        If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("OFF", PCDLRN.ENUM_FIELD_TYPES.REDUCTION_FILTER, 0)
        If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("Desactivado", PCDLRN.ENUM_FIELD_TYPES.FILTER_LINES_TOGGLE, 0)
        If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("Disabled", PCDLRN.ENUM_FIELD_TYPES.FILTER_LINES_TOGGLE, 0)
        ' The clip distances are fixed at 100 for the upper and right sides and 0 for the lower
        ' and left sides.
        RetVal = Cmd2.PutText("100", PCDLRN.ENUM_FIELD_TYPES.LASER_CLIP_UP_DIST, 0)
        RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.LASER_CLIP_LOW_DIST, 0)
        RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.LASER_CLIP_LEFT_DIST, 0)
        RetVal = Cmd2.PutText("100", PCDLRN.ENUM_FIELD_TYPES.LASER_CLIP_RIGHT_DIST, 0)

        ' apply this change to fix a bug in BasicScans (due bad settings with axal probes)
        Cmd2.ScanCommand.OperationMode = PCDLRN.BSCANOPMODE_ENUM.BSCANOPMODE_DEFINEPATHFROMHITS
    End Sub

End Module
