' Converts a source PC-DMIS part program (PCDPP1) into a destination laser part program (PCDPP2)
' when the start button is clicked, walking the source commands once, in order, and appending an
' equivalent command, a placeholder comment or nothing to the destination for each. Simple
' commands are recreated inline by adding the same command type and copying selected fields with
' GetText and PutText; complex ones go to the Caso* and scan routines, which are called without
' arguments while Cmd1 holds the current source command. A conversion log is written throughout on
' file number 100 by opening, appending and closing each time, and the ErrorsFound and
' WarningsFound flags collect the outcome. A CLOUD label check, and for scan-plus-surface-point
' conversion a scan search and point cloud setup, must run before the loop. After the loop the log
' is summarised and opened for the user, the PC-DMIS objects are destroyed and the application
' ends.
Partial Friend Class Form1
	Inherits System.Windows.Forms.Form

	Private Sub StartConversionCommandHandler(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles StartConversionCommand.Click
        ' Used only to build ErrMsg, the title of the message box that reports any exception
        ' thrown inside the Try block below.
        Const ConstMethodName As String = "StartConversionCommandHandler"
        ' Joins the class name and the method name in ErrMsg, giving a format string of "{0} -
        ' {1}" and so a title such as "<class name> - StartConversionCommandHandler".
        Const SplitChar As Char = "-"c
        ' ScanCount and FirstScanIndex are passed to IdentifyScanToCreate for a DCC scan object
        ' and then read back as the number of scans to create and the index of the first one in
        ' ScanCommand.
        Dim ScanCount As Integer
        Dim FirstScanIndex As Integer
        ' The basic-scan pair plays the same role for a basic scan object under whole-structure
        ' conversion, kept apart so that a basic scan does not overwrite the DCC scan values.
        Dim BasicScanCount As Integer
        Dim BasicScanFirstIndex As Integer



#Region "Standard Error Handling"
        '*****************************************************************************************************************
        '*****************************************************************************************************************
        '****                                                                                                         ****
        '****                                                                                                         ****
        '****                                                                                                         ****
        '****                             START CONTROL ERROR ROUTINE                                                 ****
        '****                                                                                                         ****
        '****                                                                                                         ****
        '****                                                                                                         ****
        '*****************************************************************************************************************
        '*****************************************************************************************************************

        Dim ErrMsg As String = String.Format("{0} " + SplitChar + " {1}", ConstClassName, ConstMethodName)
        ' The whole conversion runs inside this Try, so any exception from PC-DMIS automation or
        ' file I/O ends the run with a single warning box, after which the End statement below
        ' still terminates the program.
        Try
            '*****************************************************************************************************************
            '*****************************************************************************************************************
            '****                                                                                                         ****
            '****                                                                                                         ****
            '****                                                                                                         ****
            '****                             END CONTROL ERROR ROUTINE                                                   ****
            '****                                                                                                         ****
            '****                                                                                                         ****
            '****                                                                                                         ****
            '*****************************************************************************************************************
            '*****************************************************************************************************************
#End Region

            ' FieldIndex is the position argument for GetText and PutText in the field-copy loops;
            ' several of those loops read positions 1 to 1000 and stop at the first empty field.
            Dim FieldIndex As Long = 0
            Dim FieldText As String = ""
            Dim SourceTipID As String = ""
            Dim TimeText As String = ""
            ' PercentDone holds the whole-number percentage pushed into ProgressBar1, both while a
            ' partial conversion skips ahead and after each converted command.
            Dim PercentDone As Integer
            ' LongAux2 only counts the three separator comments written before and after the
            ' scans-on-top block.
            Dim LongAux2 As Long = 0
            Dim PutTextOk As Boolean = False
            Dim WasVisible As Boolean = False
            ' PartialJumpDone makes the jump to the CONV_START label happen on the first pass
            ' only; without it every pass would search for the label again.
            Dim PartialJumpDone As Boolean = False
            Dim CloudLabelMissing As Boolean = False
            ' CloudLabelMissing comes back True when the "CLOUD" label is missing. The check runs
            ' before the button is disabled and before the log is created, so an early exit leaves
            ' the form ready for another attempt with the source program shown in PC-DMIS.
            Call VerifyCloudLabel(CloudLabelMissing)
            If CloudLabelMissing = True Then
                MsgBox("I can't find the ""CLOUD"" label indicating the CLOUD position. Please add a label called ""CLOUD"" in the source partprogram before to start conversion. ", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
                PCDApp.Visible = True
                Check1.Checked = True
                PCDApp.ActivePartProgram = PCDPP1
                Exit Sub
            End If
            ' The user's visibility preference is applied to PC-DMIS and mirrored in Check1, so
            ' the checkbox test further down reads the same choice.
            PCDApp.Visible = IWantPCDMISVisible
            Check1.Checked = IWantPCDMISVisible
            ' Disabling the button stops a second click from starting another conversion while the
            ' many DoEvents calls below keep processing user input during the run.
            StartConversionCommand.Enabled = False
            CMDs1 = PCDPP1.Commands
            CMDs2 = PCDPP2.Commands
            ' TotalCommands is the denominator for every progress percentage, and Counter counts
            ' loop passes; it is written into the log as the source line of each warning.
            TotalCommands = CMDs1.Count
            Counter = 1
            ' With PC-DMIS hidden, the destination program is activated explicitly so that
            ' commands added through PCDPP2 land in the intended part program.
            If PCDApp.Visible = False Then
                PCDPP2.Activate()
            End If
            Label1.Text = "0 % done."
            Label2.Text = "Starting conversion....."
            ' DoEvents lets the status labels paint before the log and the scan search begin,
            ' which can take a long time.
            Application.DoEvents()
            ' StartTime is the base for every elapsed-time label and for the total duration
            ' written at the end of the log.
            StartTime = Now
            TimeText = Format(StartTime, "dd/MMM/yyyy  HH:mm")
            Label3.Text = "Start time: " + TimeText

            'Writing to the CONVERSION LOG FILE
            FileOpen(100, ConversionLogFileName, OpenMode.Output)
            ' Text here is the form's caption, which becomes the first line of the log.
            PrintLine(100, Text)
            PrintLine(100, "#")
            PrintLine(100, "Source Partprogram: " + SourcePPName)
            ' Only conversion types 1 and 2 name a laser program; any other value leaves that line
            ' out of the log header.
            If GlobalConversionType = 1 Then
                PrintLine(100, "Laser Partprogram: " + LaserPPNameMode1)
            ElseIf GlobalConversionType = 2 Then
                PrintLine(100, "Laser Partprogram: " + LaserPPNameMode2)
            End If
            PrintLine(100, "Conversion started on " + TimeText)
            PrintLine(100, "#")
            PrintLine(100, "#")
            FileClose(100)

            ' Visibility is set again from the checkbox state, which was itself set from
            ' IWantPCDMISVisible above.
            If Check1.CheckState = CheckState.Checked Then
                PCDApp.Visible = True
            Else
                PCDApp.Visible = False
            End If

            'Searching for all the scan filename and its position
            If ScanConversionType = 2 Then
                Label2.Text = "Scan conv. type = Scans + Surface points. Searching for SCANS. PLEASE BE PATIENT!!!"
                Label2.Refresh()
                Application.DoEvents()
                ' The branch below decides between the no-scans warning and scan creation using
                ' ThereAreScanCommands once this search has run.
                Call SearchAllThePartprogramForScans() 'look for all the scans and its position
                ' Moving the insertion point after the last destination command makes each Add
                ' below append at the end, so the header comments keep their written order.
                CMDs2.InsertionPointAfter(CMDs2.LastCommand)
                ' Each block of Add, LastCommand and comment settings writes one documentation
                ' comment; the "**" comments act as visual separators in the destination program.
                PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                Cmd2 = CMDs2.LastCommand
                Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                Cmd2.CommentCommand.Comment = "**"
                ' Each header comment is assigned to the master arm so that it does not take the
                ' arm of whatever command came before it.
                Cmd2.SetMasterArm()

                PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                Cmd2 = CMDs2.LastCommand
                Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                Cmd2.CommentCommand.Comment = "**"
                Cmd2.SetMasterArm()
                Application.DoEvents()

                PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                Cmd2 = CMDs2.LastCommand
                Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                Cmd2.CommentCommand.Comment = "Convert Scans to Scans + Surface points selected"
                Cmd2.SetMasterArm()
                FileOpen(100, ConversionLogFileName, OpenMode.Append)
                PrintLine(100, "Convert Scans to Scans + Surface points selected")
                FileClose(100)

                ' With no scans found, the run still continues and converts the rest of the
                ' program, but a warning is logged and WarningsFound makes the final message
                ' report warnings.
                If ThereAreScanCommands = False Then 'there are no scans
                    PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                    Cmd2 = CMDs2.LastCommand
                    Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                    Cmd2.CommentCommand.Comment = "No scans have been found in the source partprogram"
                    Cmd2.SetMasterArm()
                    FileOpen(100, ConversionLogFileName, OpenMode.Append)
                    PrintLine(100, "WARNING: Convert Scans to Scans + Surface points selected but NO SCANS have been found in the source part program." + vbCrLf + "NO SCANS have been converted.")
                    FileClose(100)
                    WarningsFound = True
                    Application.DoEvents()
                Else
                    ' Conversion type 1 puts every scan at the top of the destination program,
                    ' while type 2 keeps each scan where it sits in the source; the comment and
                    ' the log line record which layout was chosen.
                    If GlobalConversionType = 1 Then
                        PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                        Cmd2 = CMDs2.LastCommand
                        Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                        Cmd2.CommentCommand.Comment = "All the scans as scans are located on the top of the partprogram"
                        FileOpen(100, ConversionLogFileName, OpenMode.Append)
                        PrintLine(100, "All the scans as scans are located on the top of the partprogram")
                        PrintLine(100, "#")
                        FileClose(100)
                    ElseIf GlobalConversionType = 2 Then
                        PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                        Cmd2 = CMDs2.LastCommand
                        Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                        Cmd2.CommentCommand.Comment = "All the scans are located following the logic partprogram structure"
                        FileOpen(100, ConversionLogFileName, OpenMode.Append)
                        PrintLine(100, "All the scans are located following the logic partprogram structure")
                        PrintLine(100, "#")
                        FileClose(100)
                    End If
                    ' This SetMasterArm applies to whichever of the two layout comments was just
                    ' added in the branch above.
                    Cmd2.SetMasterArm()
                    PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                    Cmd2 = CMDs2.LastCommand
                    Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                    Cmd2.CommentCommand.Comment = "**"
                    Cmd2.SetMasterArm()

                    PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                    Cmd2 = CMDs2.LastCommand
                    Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                    Cmd2.CommentCommand.Comment = "**"
                    Cmd2.SetMasterArm()
                    FileClose(100)

                    ' For the scans-on-top layout, the point cloud and all scans are created now,
                    ' before any source command is converted, and then fenced off with separator
                    ' comments and an end marker.
                    If ThereAreScanCommands = True And GlobalConversionType = 1 Then
                        ' CreateNewPointCloud is set to True immediately before CasoPointCloud is
                        ' called, in both layouts.
                        CreateNewPointCloud = True
                        Call CasoPointCloud()
                        Call CreateAllTheScansAsScansOnTheTop() 'create all the scans as scans on the top of the partprogram
                        For LongAux2 = 1 To 3
                            PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                            Cmd2 = CMDs2.LastCommand
                            Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                            Cmd2.CommentCommand.Comment = "**"
                            Cmd2.SetMasterArm()
                        Next
                        PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                        Cmd2 = CMDs2.LastCommand
                        Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                        Cmd2.CommentCommand.Comment = "End of scans on the top of the partprogram "
                        Cmd2.SetMasterArm()
                        For LongAux2 = 1 To 3
                            PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                            Cmd2 = CMDs2.LastCommand
                            Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                            Cmd2.CommentCommand.Comment = "**"
                            Cmd2.SetMasterArm()
                        Next
                    End If
                End If

                ' For the structure-following layout only the point cloud is created here; the
                ' scans themselves are created later, when the main loop reaches each DCC or basic
                ' scan object.
                If GlobalConversionType = 2 And ScanConversionType = 2 And ThereAreScanCommands = True Then
                    CreateNewPointCloud = True
                    Call CasoPointCloud()
                End If
            End If

            ' These two separators are written for every scan conversion type, marking where the
            ' converted source commands begin.
            PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
            Cmd2 = CMDs2.LastCommand
            Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd2.CommentCommand.Comment = "**"
            Cmd2.SetMasterArm()

            PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
            Cmd2 = CMDs2.LastCommand
            Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd2.CommentCommand.Comment = "**"
            Cmd2.SetMasterArm()

            ' Helper routines called during the preamble may move the insertion point, so it is
            ' reset to the end before the first command is converted.
            CMDs2.InsertionPointAfter(CMDs2.LastCommand)
            ProgressBar1.Value = 0
            ' int1 is not declared in this method; the loop bound is taken from CMDs1.Count once,
            ' and any change to int1 inside the loop body shifts the next pass, because Next adds
            ' one to the changed value.
            For int1 = 1 To CMDs1.Count 'main conversion loop
                Cmd1 = CMDs1.Item(int1)
                'Here page jump in case of partial laser partprograms generations
                If PartialConversion = True And PartialJumpDone = False Then
                    ' Item with a string looks the command up by its ID, so the source program
                    ' must contain a command with the ID CONV_START.
                    LabelPartialCmd = CMDs1.Item("CONV_START")
                    ' And and AndAlso share one precedence level and group left to right, so both
                    ' flow-control tests are made first and the label texts are compared only when
                    ' both commands are flow-control commands.
                    Do Until LabelPartialCmd.IsFlowControl And Cmd1.IsFlowControl AndAlso LabelPartialCmd.FlowControlCommand.Label = Cmd1.FlowControlCommand.Label
                        int1 += 1
                        Cmd1 = CMDs1.Item(int1)
                        ' The progress bar and elapsed time keep updating while commands are being
                        ' skipped, because a long skip would otherwise look like a stalled form.
                        PercentDone = Math.Round(int1 / TotalCommands, 2) * 100
                        ProgressBar1.Value = PercentDone
                        Application.DoEvents()
                        CurrentTime = Now
                        Label4.Text = "Elapsed time: " + Format(Date.FromOADate(CurrentTime.ToOADate - StartTime.ToOADate), "HH:mm:ss")
                        Label4.Refresh()
                        Call Timer1_Tick(Timer1, New System.EventArgs())
                    Loop
                    ' This step past the label makes the first command converted the one right
                    ' after CONV_START, so the label itself is never copied.
                    int1 += 1
                    Cmd1 = CMDs1.Item(int1)
                    PartialJumpDone = True
                End If
                ' When a debugger is attached and the source command's ID is "A3", execution
                ' pauses here; with no debugger attached the line has no effect.
                If String.Equals(Cmd1.ID, "A3") AndAlso Debugger.IsAttached Then
                    Debugger.Break()
                End If
                If Cmd1 IsNot Nothing Then
                    ' For a single-arm command, the destination's current arm is switched to match
                    ' the source before anything is added: a slave-arm command selects arm 2, any
                    ' other selects arm 1, and commands for both arms leave the current arm
                    ' unchanged.
                    If Cmd1.BothArms = False Then 'the command is not for both arms
                        If Cmd1.SlaveArm = True Then ''the arm in the source partprogram for the command is number 2
                            If PCDPP2.CurrentArm = 1 Then 'the arm in the destination partprogram is number 1
                                PCDPP2.CurrentArm = 2
                            End If
                        Else 'the arm in the source partprogram for the command is number 1
                            If PCDPP2.CurrentArm = 2 Then 'the arm in the destination partprogram is number 2
                                PCDPP2.CurrentArm = 1
                            End If
                        End If
                    End If
                End If
                ' Each source command type chooses one of three outcomes: recreate it in the
                ' destination, log a warning and drop it, or, in Case Else, insert a NOT SUPPORTED
                ' comment and flag an error.
                Select Case Cmd1.Type
                    ' Alignment commands are passed to CasoAlignment1 only from the third loop
                    ' pass onward; for example, a START_ALIGN met on pass 2 adds nothing to the
                    ' destination.
                    Case PCDLRN.OBTYPE.START_ALIGN, PCDLRN.OBTYPE.LEVEL_ALIGN, PCDLRN.OBTYPE.ROTATE_ALIGN, PCDLRN.OBTYPE.TRANS_ALIGN, PCDLRN.OBTYPE.TRANSOFF_ALIGN
                        Application.DoEvents()
                        If Counter > 2 Then
                            Call CasoAlignment1()
                        End If
                    Case PCDLRN.OBTYPE.ROTATEOFF_ALIGN
                        Application.DoEvents()
                        Call CasoAlignmentRotateOffset()
                    ' A saved alignment is recreated by copying its file name and its CAD-to-parts
                    ' setting, each at field position 0.
                    Case PCDLRN.OBTYPE.SAVE_ALIGN
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                        FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.FILE_NAME, 0)
                        PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.FILE_NAME, 0)
                        FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.SAVE_ALIGN_CAD_TO_PARTS, 0)
                        PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.SAVE_ALIGN_CAD_TO_PARTS, 0)
                    Case PCDLRN.OBTYPE.RECALL_ALIGN 'caso recall align
                        Application.DoEvents()
                        Call CasoRecallAlign()
                    ' An equated alignment copies its two referenced alignment IDs, at field
                    ' positions 1 and 2.
                    Case PCDLRN.OBTYPE.EQUATE_ALIGN
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                        FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.REF_ID, 1)
                        PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 1)
                        FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.REF_ID, 2)
                        PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 2)
                    Case PCDLRN.OBTYPE.ITER_ALIGN
                        Application.DoEvents()
                        Call CasoIterativeAlign()
                    Case PCDLRN.OBTYPE.BF2D_ALIGN, PCDLRN.OBTYPE.BF3D_ALIGN, PCDLRN.OBTYPE.BFUSER_ALIGN 'caso best fit
                        Application.DoEvents()
                        Call CasoBestFit()
                    ' The circle alignment copies an axis and a reference ID at each of positions
                    ' 1 and 2.
                    Case PCDLRN.OBTYPE.ROTATE_CIRCLE_ALIGN 'caso align circy
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                        For FieldIndex = 1 To 2
                            FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.AXIS, FieldIndex)
                            PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.AXIS, FieldIndex)
                            FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.REF_ID, FieldIndex)
                            PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.REF_ID, FieldIndex)
                        Next
                    Case PCDLRN.OBTYPE.POINTCLOUD_ALIGN 'caso point cloud align
                        Application.DoEvents()
                        Call CasoPointcloudAlign()
                    Case PCDLRN.OBTYPE.END_ALIGN
                        Application.DoEvents()
                        ' After an iterative alignment has just been created, PC-DMIS is shown
                        ' while END_ALIGN is added. The saved visibility in WasVisible is then
                        ' restored, and the flag is cleared for the next alignment.
                        WasVisible = PCDApp.Visible
                        If IterativeJustCreated = True And WasVisible = False Then
                            PCDApp.Visible = True
                        End If
                        ' END_ALIGN is added only from pass 4 onward; an END_ALIGN met on pass 3
                        ' or earlier is dropped.
                        If Counter > 1 + 2 Then
                            PCDPP2.Commands.Add(Cmd1.Type, True)
                        End If
                        If IterativeJustCreated = True Then
                            PCDApp.Visible = WasVisible
                        End If
                        IterativeJustCreated = False
                    ' A workplane command is recreated with just its workplane field copied
                    ' across.
                    Case PCDLRN.OBTYPE.SET_WORKPLANE
                        Application.DoEvents()
                        'SetWorkplaneCommand
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                        FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.WORK_PLANE, 0)
                        PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.WORK_PLANE, 0)
                    ' An attached program copies reference IDs at positions 1 to 3 and the file
                    ' name at position 1.
                    Case PCDLRN.OBTYPE.ATTACH_PROGRAM
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                        For FieldIndex = 1 To 3
                            FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.REF_ID, FieldIndex)
                            PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.REF_ID, FieldIndex)
                            Application.DoEvents()
                        Next
                        FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.FILE_NAME, 1)
                        PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.FILE_NAME, 1)
                    Case PCDLRN.OBTYPE.CURVE_FEATURE
                        Application.DoEvents()
                        Call CasoConstructedFeatures() 'caso curve feature
                    ' These modal motion types are converted only when machine motion conversion
                    ' is enabled; otherwise they are dropped without a log entry.
                    Case PCDLRN.OBTYPE.MOVE_SPEED _
                    , PCDLRN.OBTYPE.TOUCH_SPEED _
                    , PCDLRN.OBTYPE.SCAN_SPEED _
                    , PCDLRN.OBTYPE.CLAMP _
                    , PCDLRN.OBTYPE.PREHIT_DISTANCE _
                    , PCDLRN.OBTYPE.RETRACT_DISTANCE _
                    , PCDLRN.OBTYPE.CHECK_DISTANCE _
                    , PCDLRN.OBTYPE.FLY_MODE
                        If ConvertMachineMotion = True Then
                            ' Prehit, retract and check distances are listed in the case but
                            ' excluded here, so only move, touch and scan speed, clamp and fly
                            ' mode are ever added.
                            If Cmd1.Type <> PCDLRN.OBTYPE.PREHIT_DISTANCE And Cmd1.Type <> PCDLRN.OBTYPE.RETRACT_DISTANCE And Cmd1.Type <> PCDLRN.OBTYPE.CHECK_DISTANCE Then
                                Application.DoEvents()
                                PCDPP2.Commands.Add(Cmd1.Type, True)
                                Cmd2 = CMDs2.LastCommand
                                ' Speed, both distances and the on/off state are all copied
                                ' whatever the modal type is, so the destination command takes
                                ' whichever of these values its type uses.
                                Cmd2.ModalCommand.Speed = Cmd1.ModalCommand.Speed 'copy to target part speed value from source
                                Cmd2.ModalCommand.DISTANCE = Cmd1.ModalCommand.DISTANCE
                                Cmd2.ModalCommand.Distance2 = Cmd1.ModalCommand.Distance2
                                Cmd2.ModalCommand.On = Cmd1.ModalCommand.On
                            End If
                        End If
                    ' The wrist speed is carried across through its move-speed field at position
                    ' 0.
                    Case PCDLRN.OBTYPE.WRIST_SPEED
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                        FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_MOVESPEED, 0)
                        PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.F_MOVESPEED, 0)
                    ' A viewset keeps its source ID, so a later recall of that viewset by ID still
                    ' finds it.
                    Case PCDLRN.OBTYPE.VIEWSET
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                        Cmd2.ID = Cmd1.ID
                    Case PCDLRN.OBTYPE.RECALL_VIEWSET
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                        FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.REF_ID, 0)
                        PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 0)
                    ' The active tip is recreated only when tool conversion is on and the
                    ' conversion is not portable; otherwise it is dropped silently.
                    Case PCDLRN.OBTYPE.SET_ACTIVE_TIP 'SET_ACTIVE_TIP CASO
                        Application.DoEvents()
                        If ConvertTools = True And PortableConversion = False Then
                            PCDPP2.Commands.Add(Cmd1.Type, True)
                            Cmd2 = CMDs2.LastCommand
                            SourceTipID = Cmd1.ActiveTipCommand.TipID
                            ' Every occurrence of T1 to T5 is removed from the source tip ID
                            ' before the T1 prefix is added. For example, "T2A90B180" becomes
                            ' "A90B180", and then "T1A90B180", or "T1A90B180C0" when a C axis is
                            ' present.
                            SourceTipID = Replace(SourceTipID, "T1", "")
                            SourceTipID = Replace(SourceTipID, "T2", "")
                            SourceTipID = Replace(SourceTipID, "T3", "")
                            SourceTipID = Replace(SourceTipID, "T4", "")
                            SourceTipID = Replace(SourceTipID, "T5", "")
                            If CAxisPresent = True Then
                                Cmd2.ActiveTipCommand.TipID = "T1" + SourceTipID + "C0"
                            Else
                                Cmd2.ActiveTipCommand.TipID = "T1" + SourceTipID
                            End If
                        End If
                    ' A probe load is never converted; it becomes three comments, the middle one
                    ' recording the source probe file name so the user can see what was dropped.
                    Case PCDLRN.OBTYPE.GET_PROBE_DATA 'GET_PROBE_DATA caso
                        Application.DoEvents()
                        PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                        Cmd2 = CMDs2.LastCommand
                        Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                        Cmd2.CommentCommand.Comment = "**"
                        PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                        Application.DoEvents()
                        Cmd2 = CMDs2.LastCommand
                        Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                        Cmd2.CommentCommand.Comment = "LOADPROBE COMMAND Ignored. Probe file name:  " + Cmd1.LoadProbeCommand.FileName
                        PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                        Cmd2 = CMDs2.LastCommand
                        Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                        Cmd2.CommentCommand.Comment = "**"
                    ' Thermal compensation, loop starts, subroutine starts and calls, and similar
                    ' structural commands are handed to their own Caso routines, while a loop end
                    ' or subroutine end is added directly so that each structure closes in the
                    ' destination.
                    Case PCDLRN.OBTYPE.TEMP_COMP 'CASO TEMP_COMP
                        Application.DoEvents()
                        Call CasoThermalComp()
                    Case PCDLRN.OBTYPE.LOOP_START
                        Application.DoEvents()
                        'CasoLoop Start
                        Call CasoLoopStart()
                    Case PCDLRN.OBTYPE.LOOP_END
                        Application.DoEvents()
                        'loop_end
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                    ' A label named CLOUD, compared after trimming and in upper case, marks where
                    ' the point cloud goes, so it triggers CasoPointCloud instead of being copied
                    ' as a label.
                    Case PCDLRN.OBTYPE.LABEL_CMD
                        Application.DoEvents()
                        If UCase(Trim(Cmd1.ID)) = "CLOUD" Then
                            Call CasoPointCloud()
                        Else
                            'label caso
                            PCDPP2.Commands.Add(Cmd1.Type, True)
                            Cmd2 = CMDs2.LastCommand
                            FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.ID, 0)
                            ' Spaces in a label ID are replaced with underscores, so "PART A"
                            ' becomes "PART_A" in the destination.
                            FieldText = Replace(FieldText, " ", "_")
                            PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.ID, 0)
                        End If
                    ' Both unconditional and conditional jumps go to CasoControlPairs.
                    Case PCDLRN.OBTYPE.GOTO_COMMAND, PCDLRN.OBTYPE.IF_GOTO_COMMAND
                        Application.DoEvents()
                        Call CasoControlPairs()
                    Case PCDLRN.OBTYPE.START_SUBROUTINE
                        Application.DoEvents()
                        Call CasoStartSub()
                    Case PCDLRN.OBTYPE.CALL_SUBROUTINE
                        Application.DoEvents()
                        Call CasoCallSub()
                    Case PCDLRN.OBTYPE.END_SUBROUTINE
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                        ' An end-subroutine copies its source expression field at position 0.
                        FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.SRC_EXPR, 0)
                        PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.SRC_EXPR, 0)
                    ' These ignored commands write a warning that gives Counter as the source line
                    ' and set WarningsFound, but add nothing to the destination program.
                    Case PCDLRN.OBTYPE.ONERROR 'onerror caso
                        FileOpen(100, ConversionLogFileName, OpenMode.Append)
                        PrintLine(100, "WARNING: ON ERROR Statement ignored since is set in the beginning of the destination PP. Source PP Line = " & Counter)
                        FileClose(100)
                        WarningsFound = True
                    ' Array index ranges are copied pairwise, start then end, from position 1 up
                    ' to the first position whose start field is empty, reading at most 1000
                    ' positions.
                    Case PCDLRN.OBTYPE.ARRAY_INDEX 'caso array index
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                        For FieldIndex = 1 To 1000
                            FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.INDEX_START, FieldIndex)
                            If FieldText = "" Then
                                Exit For
                            Else
                                PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.INDEX_START, FieldIndex)
                                FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.INDEX_END, FieldIndex)
                                PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.INDEX_END, FieldIndex)
                            End If
                        Next
                    Case PCDLRN.OBTYPE.FILE_IO_OBJECT 'caso file io object
                        Application.DoEvents()
                        Call CasoFileManagement()
                    Case 97 'caso dmis file object
                        Application.DoEvents()
                        Call CasoDMISFile()
                    ' Manual/DCC mode, measurement mode and display precision are modal commands
                    ' copied by assigning their single property from source to destination.
                    Case PCDLRN.OBTYPE.MAN_DCC_MODE 'Manual/DCC
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                        Cmd2.ModalCommand.ManDCCMode = Cmd1.ModalCommand.ManDCCMode
                    ' All hit types go to CasoContacts.
                    Case PCDLRN.OBTYPE.BASIC_HIT, PCDLRN.OBTYPE.VECTOR_HIT, PCDLRN.OBTYPE.CORNER_HIT, PCDLRN.OBTYPE.ANGLE_HIT, PCDLRN.OBTYPE.SURFACE_HIT, PCDLRN.OBTYPE.EDGE_HIT 'caso hits
                        Application.DoEvents()
                        Call CasoContacts()
                    Case PCDLRN.OBTYPE.RMEAS_MODE
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                        Cmd2.ModalCommand.RMeasMode = Cmd1.ModalCommand.RMeasMode
                    Case PCDLRN.OBTYPE.OPTIONPROBE 'OPTIONPROBE caso
                        FileOpen(100, ConversionLogFileName, OpenMode.Append)
                        PrintLine(100, "WARNING: OPTIONMOTION statement ignored since it is set in the beginning of the destination PP. Source PP Line = " & Counter)
                        FileClose(100)
                        WarningsFound = True
                    Case PCDLRN.OBTYPE.OPTIONMOTION 'OPTIONMOTION caso
                        Application.DoEvents()
                        Call CasoAcceleration()
                    Case PCDLRN.OBTYPE.POLARVECTORCOMP 'POLARVECTOCOMP caso
                        FileOpen(100, ConversionLogFileName, OpenMode.Append)
                        PrintLine(100, "WARNING: POLARVECTORCOMP statement ignored since there is not radius compensation in LASER probes. Source PP Line = " & Counter)
                        FileClose(100)
                        WarningsFound = True
                    Case PCDLRN.OBTYPE.DISPLAYPRECISION 'DISPLAYPRECISION caso
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                        Cmd2.ModalCommand.Digits = Cmd1.ModalCommand.Digits
                    ' A leapfrog command is carried over through the clipboard instead of field by
                    ' field: the source program is made active, its command is selected and copied
                    ' in the source edit window, then the destination is made active and the copy
                    ' is pasted after its last command.
                    Case PCDLRN.OBTYPE.LEAPFROG 'LEAPFROG caso
                        PCDApp.ActivePartProgram = PCDPP1
                        ' The edit window is switched between command and summary mode and left in
                        ' command mode before the current command is set and selected.
                        PCD_EW1.CommandMode()
                        PCD_EW1.SummaryMode()
                        PCD_EW1.CommandMode()
                        CMDs1.SetCurrentCommand(Cmd1)
                        PCD_EW1.SelectCommand()
                        PCD_EW1.CopySelectedToClipboard()
                        PCDApp.ActivePartProgram = PCDPP2
                        ' The insertion point is set to the end so the pasted command is appended,
                        ' the same place Add would have put it.
                        CMDs2.InsertionPointAfter(CMDs2.LastCommand)
                        PCD_EW2.PasteFromClipboard()
                    Case PCDLRN.OBTYPE.AUTOTRIGGERCOMMAND 'AUTOTRIGGERCOMMAND caso
                        FileOpen(100, ConversionLogFileName, OpenMode.Append)
                        PrintLine(100, "WARNING: AUTOTRIGGER statement ignored since conversor is for CMM only. Source PP Line = " & Counter)
                        FileClose(100)
                        WarningsFound = True
                    Case PCDLRN.OBTYPE.MANRETRACT 'MANRETRACT caso
                        FileOpen(100, ConversionLogFileName, OpenMode.Append)
                        PrintLine(100, "WARNING: MANRETRACT statement ignored since this is a DCC CMM. Source PP Line = " & Counter)
                        FileClose(100)
                        WarningsFound = True
                    Case PCDLRN.OBTYPE.IGNOREMOTIONERRORS 'IGNOREMOTIONERRORS caso
                        FileOpen(100, ConversionLogFileName, OpenMode.Append)
                        PrintLine(100, "WARNING: IGNOREMOTIONERRORS statement ignored since has no sense with non contact sensors. Source PP Line = " & Counter)
                        FileClose(100)
                        WarningsFound = True
                    Case PCDLRN.OBTYPE.IOCHANNELCOMMAND 'IOCHANNEL caso
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                        FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.OPERTYPE, 0)
                        PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.OPERTYPE, 0)
                        FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.IOCHANNEL_NUMBER, 0)
                        PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.IOCHANNEL_NUMBER, 0)
                    ' Bundle alignments use the same clipboard copy as leapfrog commands.
                    Case PCDLRN.OBTYPE.BUNDLE_ALIGN 'Bundle align
                        PCDApp.ActivePartProgram = PCDPP1
                        PCD_EW1.CommandMode()
                        PCD_EW1.SummaryMode()
                        PCD_EW1.CommandMode()
                        CMDs1.SetCurrentCommand(Cmd1)
                        PCD_EW1.SelectCommand()
                        PCD_EW1.CopySelectedToClipboard()
                        PCDApp.ActivePartProgram = PCDPP2
                        CMDs2.InsertionPointAfter(CMDs2.LastCommand)
                        PCD_EW2.PasteFromClipboard()
                    ' A clearance plane is converted only when machine motion conversion is
                    ' enabled.
                    Case PCDLRN.OBTYPE.CLEARANCE_PLANE 'CLEARANCEPLANE caso
                        Application.DoEvents()
                        If ConvertMachineMotion = True Then
                            Call CasoClearPlane()
                        End If
                    Case PCDLRN.OBTYPE.PROBE_COMPENSATION 'PROBECOMP caso
                        Application.DoEvents()
                        FileOpen(100, ConversionLogFileName, OpenMode.Append)
                        PrintLine(100, "WARNING: PROBECOMP statement ignored since has no sense for LASER probes. Source PP Line = " & Counter)
                        FileClose(100)
                        WarningsFound = True
                    Case PCDLRN.OBTYPE.CALIB_SPHERE 'CALIBRATE ACTIVE TIP
                        Application.DoEvents()
                        FileOpen(100, ConversionLogFileName, OpenMode.Append)
                        PrintLine(100, "WARNING: CALIBRATE ACTIVE TIP statement ignored since has no sense for LASER probes. Source PP Line = " & Counter)
                        FileClose(100)
                        WarningsFound = True
                    Case PCDLRN.OBTYPE.AUTOCALIB_PROBE_COMMAND, PCDLRN.OBTYPE.AUTOCALIB_MASTERSLAVE_COMMAND 'AUTOCALIBRATION caso
                        Application.DoEvents()
                        FileOpen(100, ConversionLogFileName, OpenMode.Append)
                        PrintLine(100, "WARNING: CALIBRATE PROBES AND/OR MASTER/SLAVE statement ignored since the conversor is for measuring partprograms. Source PP Line = " & Counter)
                        FileClose(100)
                        WarningsFound = True
                    ' Machine moves, rotary table moves, wrist offset moves, sync moves and
                    ' exclusive moves all need machine motion conversion enabled and a
                    ' non-portable conversion; otherwise they are dropped without a log entry.
                    Case PCDLRN.OBTYPE.MOVE_POINT, PCDLRN.OBTYPE.MOVE_CLEARP, PCDLRN.OBTYPE.MOVE_INCREMENT, PCDLRN.OBTYPE.MOVE_ALL, PCDLRN.OBTYPE.MOVE_CLEARPOINT 'CASO MOVES
                        Application.DoEvents()
                        If ConvertMachineMotion = True And PortableConversion = False Then
                            Call CasoMachineMoves()
                        End If
                    Case PCDLRN.OBTYPE.MOVE_ROTAB 'MOVE ROTAB
                        Application.DoEvents()
                        If ConvertMachineMotion = True And PortableConversion = False Then
                            Call CasoRotAB()
                        End If
                    ' A circular move matches this empty case and is dropped, with nothing added
                    ' and nothing logged.
                    Case PCDLRN.OBTYPE.MOVE_CIRCULAR 'move_circular
                    Case PCDLRN.OBTYPE.MOVE_PH9_OFFSET 'MOVE WRIST OFFSET
                        Application.DoEvents()
                        If ConvertMachineMotion = True And PortableConversion = False Then
                            Call CasoMoveWristOffset()
                        End If
                    Case PCDLRN.OBTYPE.MOVE_SYNC
                        Application.DoEvents()
                        If ConvertMachineMotion = True And PortableConversion = False Then
                            PCDPP2.Commands.Add(Cmd1.Type, True)
                        End If
                    ' Sweep commands are never added; the warning is logged only when machine
                    ' motion conversion is enabled, and otherwise they are dropped silently.
                    Case PCDLRN.OBTYPE.START_MOVE_SWEEP, PCDLRN.OBTYPE.END_MOVE_SWEEP, PCDLRN.OBTYPE.MOVE_SWEEP_POINT
                        Application.DoEvents()
                        If ConvertMachineMotion = True Then
                            FileOpen(100, ConversionLogFileName, OpenMode.Append)
                            PrintLine(100, "WARNING: SWEEP statements ignored. They are not valid with LASER probes. Source PP Line = " & Counter)
                            FileClose(100)
                            WarningsFound = True
                        End If
                    Case PCDLRN.OBTYPE.MOVE_EXCLUSIVE 'move_exclusive
                        Application.DoEvents()
                        If ConvertMachineMotion = True And PortableConversion = False Then
                            Call CasoMoveExclusive()
                        End If
                    ' Program end, form feed, end script and dimension end commands need no
                    ' fields, so adding the bare type and taking it as Cmd2 is enough.
                    Case PCDLRN.OBTYPE.END_PROGRAM 'end_program
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                    Case PCDLRN.OBTYPE.SET_COMMENT 'COMMENTS
                        Application.DoEvents()
                        Call CasoComments()
                    ' Machine and fixture loads copy their type fields at position 0; the fixture
                    ' also copies its load type.
                    Case PCDLRN.OBTYPE.LOAD_MACHINE 'load_machine
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                        FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.MACHINE_TYPE, 0)
                        PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.MACHINE_TYPE, 0)
                    Case PCDLRN.OBTYPE.LOAD_FIXTURE 'load_fixture
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                        FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.FIXTURE_TYPE, 0)
                        PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.FIXTURE_TYPE, 0)
                        FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LOAD_TYPE, 0)
                        PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.LOAD_TYPE, 0)
                    ' An external command copies its display-trace flag and its command string.
                    Case PCDLRN.OBTYPE.EXTERNAL_COMMAND 'CASO EXTERNAL COMMAND
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                        FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DISPLAY_TRACE, 0)
                        PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.DISPLAY_TRACE, 0)
                        FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.COMMAND_STRING, 0)
                        PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.COMMAND_STRING, 0)
                    ' An analysis view copies its reference IDs from position 1 onward until
                    ' GetText returns an empty string, reading at most 1000.
                    Case PCDLRN.OBTYPE.ANALYSIS_VIEW
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                        For FieldIndex = 1 To 1000
                            FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.REF_ID, FieldIndex)
                            If FieldText = "" Then
                                Exit For
                            Else
                                PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.REF_ID, FieldIndex)
                            End If
                        Next
                    Case PCDLRN.OBTYPE.TABLE_FORMAT
                        Application.DoEvents()
                        Call CasoTableFormat()
                    Case PCDLRN.OBTYPE.DIMENSION_FORMAT
                        Application.DoEvents()
                        Call CasoDimensionFormat()
                    Case PCDLRN.OBTYPE.DIMENSION_INFORMATION
                        Application.DoEvents()
                        Call CasoDimensionInfo()
                    Case PCDLRN.OBTYPE.POINT_INFO
                        Application.DoEvents()
                        Call CasoPointInfo()
                    ' Feature control frames are rebuilt by CasoFeatureControlFrame when the first
                    ' PC-DMIS version entry is 9 or lower, and are copied with CasoCopyPaste_1 for
                    ' later versions.
                    Case PCDLRN.OBTYPE.FEATURE_CONTROL_FRAME
                        Application.DoEvents()
                        If PCDMIS_Version(0).dblVersionNumber <= 9 Then
                            Call CasoFeatureControlFrame()
                        Else
                            CasoCopyPaste_1()
                        End If
                    Case PCDLRN.OBTYPE.XML_STATISTICS
                        Application.DoEvents()
                        Call CasoXMLStats()
                    Case PCDLRN.OBTYPE.STATISTICS
                        Application.DoEvents()
                        Call CasoStats()
                    Case PCDLRN.OBTYPE.TRACEFIELD
                        Application.DoEvents()
                        Call CasoTraceField()
                    Case PCDLRN.OBTYPE.READ_POINT
                        Application.DoEvents()
                        Call CasoReadPoint()
                    Case PCDLRN.OBTYPE.GAP_ONLY
                        Application.DoEvents()
                        Call CasoGapRetrolinear()
                    Case PCDLRN.OBTYPE.RETROLINEAR_ONLY
                        Application.DoEvents()
                        Call CasoGapRetrolinear()
                    Case PCDLRN.OBTYPE.ASSIGNMENT
                        Application.DoEvents()
                        Call CasoAssign()
                    Case PCDLRN.OBTYPE.POSITIVE_REPORTING
                        Application.DoEvents()
                        Call CasoPositiveReport()
                    Case PCDLRN.OBTYPE.MEASURED_TORUS
                        Application.DoEvents()
                        Call CasoMeasuredTorus()
                    Case PCDLRN.OBTYPE.MEASURED_CIRCLE, PCDLRN.OBTYPE.MEASURED_SPHERE, PCDLRN.OBTYPE.MEASURED_CONE, PCDLRN.OBTYPE.MEASURED_CYLINDER, PCDLRN.OBTYPE.MEASURED_ROUND_SLOT, PCDLRN.OBTYPE.MEASURED_SQUARE_SLOT
                        Application.DoEvents()
                        Call CasoRoundFeaturesFromMeasured()
                    Case PCDLRN.OBTYPE.MEASURED_LINE, PCDLRN.OBTYPE.MEASURED_PLANE, PCDLRN.OBTYPE.MEASURED_SET
                        Application.DoEvents()
                        Call CasoMeasuredPlaneLineSet()
                    ' A DCC scan is converted according to ScanConversionType: 1 marks a scan in
                    ' progress and records its thickness for the basic scans that follow, 0
                    ' converts a named scan to a generic feature, and 2 with machine motion
                    ' recreates it as one or more scans.
                    Case PCDLRN.OBTYPE.DCCSCAN_OBJECT 'Scan object conversion
                        Dim ScanIndex As Integer
                        Application.DoEvents()
                        ' Under type 2 the point cloud must exist before any scan is converted, so
                        ' it is created here if neither the preamble nor a CLOUD label has done so
                        ' yet.
                        If PointCloudCreated = False And ScanConversionType = 2 Then
                            Call CasoPointCloud()
                        End If
                        ScanName = Cmd1.ID
                        If ScanConversionType = 1 Then
                            ConvertingScan = True
                            ScanThiknessValue = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS, 1)
                        ElseIf ScanConversionType = 0 Then
                            If ScanName <> "" Then
                                Call CasoScanToGeneric()
                            End If
                        ElseIf ScanConversionType = 2 And ConvertMachineMotion = True Then
                            ' Cmd3 is filled by IdentifyScanToCreate and then used to write the
                            ' scan header before the individual scans are created.
                            Call IdentifyScanToCreate(Cmd3, ScanCount, FirstScanIndex)
                            Call CreateScanAsScan_Header(Cmd3)
                            ' ScanCount is the number of scans to create and FirstScanIndex the first
                            ' index. For example, FirstScanIndex = 4 and ScanCount = 3 create
                            ' ScanCommand(4), (5) and (6).
                            For ScanIndex = FirstScanIndex To ScanCount + FirstScanIndex - 1
                                Call CreateBasicScanAsScan(ScanCommand(ScanIndex))
                            Next
                            ' ScanIndex here is the value the loop leaves, ScanCount + FirstScanIndex,
                            ' which is 7 in the example above.
                            If EndMeasureCommand(ScanIndex) = True Then
                                PCDPP2.Commands.Add(PCDLRN.OBTYPE.END_MEASURED_FEATURE, True)
                            End If
                        End If
                    Case PCDLRN.OBTYPE.END_MEASURED_FEATURE
                        Application.DoEvents()
                        Call CasoEndMeasure()
                    ' A basic scan either belongs to a DCC scan already in progress, in which case
                    ' ConvertingScan is True, or stands alone; the branches below convert its
                    ' points accordingly.
                    Case PCDLRN.OBTYPE.BASIC_SCAN_OBJECT
                        Application.DoEvents()
                        If PointCloudCreated = False And ScanConversionType = 2 Then
                            Call CasoPointCloud()
                        End If
                        ' ScanName is taken from this basic scan only when no scan is in progress
                        ' and the ID is not empty, so basic scans inside a DCC scan keep the
                        ' parent scan's name.
                        If ConvertingScan = False And Cmd1.ID <> "" Then
                            ScanName = Cmd1.ID
                        End If
                        ' A basic scan inside a type-1 DCC scan adds its points to the scan
                        ' already started and leaves ConvertingScan set for the next basic scan.
                        If ConvertingScan = True And ScanConversionType = 1 Then
                            CasoMeasuredPlaneLineSet()
                            Call CreateAllThePointsOfBasicScans()
                        ElseIf ScanConversionType = 1 Then
                            ConvertingScan = True
                            ThisIsABasicScanAlone = True
                            ScanThiknessValue = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS, 1000001)
                            CasoMeasuredPlaneLineSet()
                            Call CreateAllThePointsOfBasicScans()
                            ConvertingScan = False
                            ThisIsABasicScanAlone = False
                        ElseIf ScanConversionType = 0 Then 'scan conversion to generic
                            ScanName = Cmd1.ID
                            If ScanName <> "" Then
                                Call CasoScanToGeneric()
                            End If
                        ElseIf ScanConversionType = 2 Then
                            If GlobalConversionType = 2 Then
                                If Cmd1.ID <> "" Then
                                    Call IdentifyScanToCreate(Cmd3, BasicScanCount, BasicScanFirstIndex)
                                    ThisIsABasicScanAlone = True
                                    Call CreateScanAsScan_Header(Cmd3)
                                    Call CreateBasicScanAsScan(Cmd3)
                                    ThisIsABasicScanAlone = False
                                    CMDs2.Add(PCDLRN.OBTYPE.END_MEASURED_FEATURE, True)
                                    Cmd2 = CMDs2.LastCommand
                                End If
                            End If
                            ConvertingScan = True
                            ' An empty ID leaves ThisIsABasicScanAlone False, and a non-empty ID
                            ' sets it True for the point conversion that follows.
                            If Cmd1.ID = "" Then
                                ThisIsABasicScanAlone = False
                            Else
                                ThisIsABasicScanAlone = True
                            End If
                            ScanThiknessValue = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS, 1000001)
                            CasoMeasuredPlaneLineSet()
                            Call CreateAllThePointsOfBasicScans()
                            ConvertingScan = False
                        End If
                    ' Any-order execution, trigger tolerance and tracker level-to-gravity commands
                    ' are dropped with a warning.
                    Case PCDLRN.OBTYPE.ANYORDER_EXECUTETOL
                        Application.DoEvents()
                        FileOpen(100, ConversionLogFileName, OpenMode.Append)
                        PrintLine(100, "WARNING: ANYORDER EXECUTION statement ignored. It's not valid for CMM. Source PP Line = " & Counter)
                        FileClose(100)
                        WarningsFound = True
                    Case PCDLRN.OBTYPE.TRIGGER_TOLERANCE
                        Application.DoEvents()
                        FileOpen(100, ConversionLogFileName, OpenMode.Append)
                        PrintLine(100, "WARNING: TRIGGER statement ignored. It's not valid for CMM. Source PP Line = " & Counter)
                        FileClose(100)
                        WarningsFound = True
                    Case PCDLRN.OBTYPE.TRACKER_LEVEL_TO_GRAVITY
                        Application.DoEvents()
                        FileOpen(100, ConversionLogFileName, OpenMode.Append)
                        PrintLine(100, "WARNING: TRACKER LEVEL TO GRAVITY statement ignored. It's not valid for CMM. Source PP Line = " & Counter)
                        FileClose(100)
                        WarningsFound = True
                    ' Probe changer data is recreated with its machine type field.
                    Case PCDLRN.OBTYPE.GET_PROBECHANGER_DATA
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                        FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.MACHINE_TYPE, 0)
                        PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.MACHINE_TYPE, 0)
                    ' The listed range and FILTER_SET go to CasoConstructedFeatures when the first
                    ' PC-DMIS version entry is 9 or lower, or when the source has more than 7000
                    ' commands, and to CasoCopyPaste_1 otherwise. For example, a newer version
                    ' with 8000 commands uses CasoConstructedFeatures, but with 500 commands it
                    ' uses copy and paste.
                    Case 505 To 596, PCDLRN.OBTYPE.FILTER_SET 'constructed features
                        Application.DoEvents()
                        If PCDMIS_Version(0).dblVersionNumber <= 9 Or CMDs1.Count > 7000 Then
                            Call CasoConstructedFeatures()
                        Else
                            CasoCopyPaste_1()
                        End If
                    Case PCDLRN.OBTYPE.GENERIC_CONSTRUCTION
                        Application.DoEvents()
                        Call CasoGenericFeature()
                    ' Each family of contact features (points, edge points, rarer point types,
                    ' round features, slots, polygons) has its own Caso routine.
                    Case PCDLRN.OBTYPE.MEASURED_POINT, PCDLRN.OBTYPE.CONTACT_VECTOR_POINT_FEATURE, PCDLRN.OBTYPE.CONTACT_SURFACE_POINT_FEATURE 'caso points
                        Application.DoEvents()
                        Call CasoPoints()
                    Case PCDLRN.OBTYPE.CONTACT_EDGE_POINT_FEATURE 'Caso edge_point
                        Application.DoEvents()
                        Call CasoEdgePoints()
                    Case PCDLRN.OBTYPE.CONTACT_ANGLE_POINT_FEATURE, PCDLRN.OBTYPE.CONTACT_CORNER_POINT_FEATURE, PCDLRN.OBTYPE.CONTACT_HIGH_POINT_FEATURE, PCDLRN.OBTYPE.CONTACT_SLOT_NOTCH_FEATURE 'caso rare points
                        Application.DoEvents()
                        Call CasoRarePoints()
                    Case PCDLRN.OBTYPE.CONTACT_CIRCLE_FEATURE, PCDLRN.OBTYPE.CONTACT_SPHERE_FEATURE, PCDLRN.OBTYPE.CONTACT_CONE_FEATURE, PCDLRN.OBTYPE.CONTACT_CYLINDER_FEATURE, PCDLRN.OBTYPE.CONTACT_ELLIPSE_FEATURE
                        Application.DoEvents()
                        Call CasoRoundFeatures()
                    ' Lines and planes pass through CasoMeasuredPlaneLineSet and then
                    ' CasoPlaneLine, in that order.
                    Case PCDLRN.OBTYPE.CONTACT_LINE_FEATURE, PCDLRN.OBTYPE.CONTACT_PLANE_FEATURE
                        Application.DoEvents()
                        Call CasoMeasuredPlaneLineSet()
                        Call CasoPlaneLine()
                    Case PCDLRN.OBTYPE.CONTACT_SLOT_ROUND_FEATURE, PCDLRN.OBTYPE.CONTACT_SLOT_SQUARE_FEATURE
                        Application.DoEvents()
                        Call CasoSlots()
                    Case PCDLRN.OBTYPE.CONTACT_POLYGON_FEATURE
                        Application.DoEvents()
                        Call CasoPolygon()
                    Case PCDLRN.OBTYPE.DISPLAY_METAFILE 'DISPLAY_METAFILE
                        Application.DoEvents()
                        Call CasoDisplayMetafile()
                    Case PCDLRN.OBTYPE.PRINT_FORM_FEED
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                    Case PCDLRN.OBTYPE.PRINT_REPORT
                        Application.DoEvents()
                        Call CasoPrintCommand()
                    ' Group start and end markers keep their source ID and copy the
                    ' measure-all-features setting.
                    Case PCDLRN.OBTYPE.EW_GROUP_START, PCDLRN.OBTYPE.EW_GROUP_END
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                        Cmd2.ID = Cmd1.ID
                        FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.MEASURE_ALL_FEATURES, 0)
                        PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.MEASURE_ALL_FEATURES, 0)
                    Case PCDLRN.OBTYPE.IGNOREROTAB_COMMAND
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                        FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.ONOFF_TYPE, 0)
                        PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.ONOFF_TYPE, 0)
                    ' Rotary table calibration copies at most five reference IDs and stops at the
                    ' first empty one or at one equal to the previous ID. For example, "PLN1",
                    ' "PLN1" copies only the first.
                    Case PCDLRN.OBTYPE.CALIBRATEROTAB_COMMAND 'CASO CALIBRATE ROTAB
                        Application.DoEvents()
                        InvalMemory = ""
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                        For FieldIndex = 1 To 5
                            FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.REF_ID, FieldIndex)
                            If FieldText = "" Or FieldText = InvalMemory Then
                                Exit For
                            Else
                                InvalMemory = FieldText
                                PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.REF_ID, FieldIndex)
                            End If
                        Next
                    ' Dimension start commands go to CasoDimensionStart; the matching end commands
                    ' are added bare.
                    Case PCDLRN.OBTYPE.DIMENSION_START_LOCATION, PCDLRN.OBTYPE.DIMENSION_TRUE_START_POSITION
                        Application.DoEvents()
                        Call CasoDimensionStart()
                    Case PCDLRN.OBTYPE.DIMENSION_END_LOCATION, PCDLRN.OBTYPE.DIMENSION_TRUE_END_POSITION
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                    ' General dimension types, given by these ranges and named types, share
                    ' CasoGeneralDimensions, while distances and profiles have their own routines.
                    Case 1002 To 1020, 1101 To 1104, PCDLRN.OBTYPE.DIMENSION_3D_ANGLE, PCDLRN.OBTYPE.DIMENSION_2D_ANGLE, PCDLRN.OBTYPE.DIMENSION_KEYIN, 1202 To 1219, PCDLRN.OBTYPE.INBETWEEN_TOL
                        Application.DoEvents()
                        Call CasoGeneralDimensions()
                    Case PCDLRN.OBTYPE.DIMENSION_3D_DISTANCE, PCDLRN.OBTYPE.DIMENSION_2D_DISTANCE
                        Application.DoEvents()
                        Call CasoDistances()
                    Case PCDLRN.OBTYPE.DIMENSION_PROFILE, PCDLRN.OBTYPE.DIMENSION_PROFILE_LINE
                        Application.DoEvents()
                        Call CasoDimensionProfile()
                    ' A datum definition copies its ID as a property and also through its
                    ' reference-ID and ID fields.
                    Case PCDLRN.OBTYPE.DATDEF_COMMAND
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                        Cmd2.ID = Cmd1.ID
                        FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.REF_ID, 0)
                        PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 0)
                        FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.ID, 0)
                        PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.ID, 0)
                    ' Simultaneous evaluation keeps its ID and copies reference IDs until the
                    ' first empty one, reading at most 1000.
                    Case PCDLRN.OBTYPE.SIMULTANEOUS_EVALUATION
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                        Cmd2.ID = Cmd1.ID
                        For FieldIndex = 1 To 1000
                            Application.DoEvents()
                            FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.REF_ID, FieldIndex)
                            If FieldText = "" Then
                                Exit For
                            End If
                            PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.REF_ID, FieldIndex)
                        Next
                    Case PCDLRN.OBTYPE.INBETWEEN_TOL
                    Case PCDLRN.OBTYPE.ISO_SIZE_COMMAND
                        Application.DoEvents()
                        CasoCopyPaste_1()
                    ' A point cloud command creates the cloud only if none exists yet, so the
                    ' cloud is never created twice in the destination.
                    Case PCDLRN.OBTYPE.POINTCLOUD
                        Application.DoEvents()
                        If PointCloudCreated = False Then
                            Call CasoPointCloud()
                        End If
                    Case 2117 'robotics command
                        Application.DoEvents()
                        CasoCopyPaste_1()
                    ' Basic scripts and the hyper report types are all handled by CasoReports.
                    Case PCDLRN.OBTYPE.BASIC_SCRIPT, PCDLRN.OBTYPE.HYPER_LEGACY, PCDLRN.OBTYPE.HYPER_FORM, PCDLRN.OBTYPE.HYPER_CUSTOM, PCDLRN.OBTYPE.HYPER_TEMPLATE, PCDLRN.OBTYPE.HYPER_LABEL
                        Application.DoEvents()
                        Call CasoReports()
                    Case PCDLRN.OBTYPE.END_SCRIPT
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                    Case PCDLRN.OBTYPE.HYPER_FORM
                        Application.DoEvents()
                        PCDPP2.Commands.Add(Cmd1.Type, True)
                        Cmd2 = CMDs2.LastCommand
                        Cmd2.ID = Cmd1.ID
                        For FieldIndex = 1 To 1000
                            Application.DoEvents()
                            FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DEST_EXPR, FieldIndex)
                            If FieldText = "" Then
                                Exit For
                            Else
                                PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.DEST_EXPR, FieldIndex)
                                FieldText = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.SRC_EXPR, FieldIndex)
                                PutTextOk = Cmd2.PutText(FieldText, PCDLRN.ENUM_FIELD_TYPES.SRC_EXPR, FieldIndex)
                            End If
                            Application.DoEvents()
                        Next
                    ' Any unhandled type becomes a NOT SUPPORTED comment framed by two separators
                    ' on each side, logs a NOT SUPPORTED line and sets ErrorsFound, so the final
                    ' message reports errors.
                    Case Else
                        Application.DoEvents()
                        Cmd2 = CMDs2.LastCommand
                        CMDs2.InsertionPointAfter(Cmd2)
                        ' Add returns the new command here, and the insertion point is moved after
                        ' each one, so the five comments stay in order after the destination's
                        ' current last command.
                        Cmd2 = PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                        Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                        Cmd2.CommentCommand.Comment = "**"
                        Cmd2.ReDraw()
                        CMDs2.InsertionPointAfter(Cmd2)
                        Cmd2 = PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                        Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                        Cmd2.CommentCommand.Comment = "**"
                        Cmd2.ReDraw()
                        CMDs2.InsertionPointAfter(Cmd2)
                        Cmd2 = PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                        Application.DoEvents()
                        Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                        ' The comment records the source ID, the numeric type and its description,
                        ' so the user can find the unconverted command in the source.
                        Cmd2.CommentCommand.Comment = "COMMAND: " + Cmd1.ID + "   TYPE: " + CStr(Cmd1.Type) + "   " + Cmd1.TypeDescription + "   NOT SUPPORTED.  "
                        Cmd2.ReDraw()
                        CMDs2.InsertionPointAfter(Cmd2)
                        Cmd2 = PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                        Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                        Cmd2.CommentCommand.Comment = "**"
                        Cmd2.ReDraw()
                        CMDs2.InsertionPointAfter(Cmd2)
                        Cmd2 = PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                        Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                        Cmd2.CommentCommand.Comment = "**"
                        Cmd2.ReDraw()
                        Application.DoEvents()
                        FileOpen(100, ConversionLogFileName, OpenMode.Append)
                        PrintLine(100, "NOT SUPPORTED: CMD ID = " + Cmd1.ID + " -  CMD TYPE = " + CStr(Cmd1.Type) + " - " + Cmd1.TypeDescription)
                        FileClose(100)
                        ErrorsFound = True
                End Select

                ' For features, UpdateReportVector receives both the source command and the
                ' destination command produced on this pass.
                If Cmd1.IsFeature Then
                    Call UpdateReportVector(Cmd1, Cmd2)
                End If
                Application.DoEvents()
                ' The source command's Marked state is carried over to the command produced on
                ' this pass.
                If Cmd2 IsNot Nothing And Cmd1 IsNot Nothing Then
                    Cmd2.Marked = Cmd1.Marked
                End If
                ' SetMasterOrSlave runs after every source command, whichever branch handled it.
                Call SetMasterOrSlave()
                If Cmd2 IsNot Nothing Then
                    Cmd2.ReDraw()
                    ' Converted features are redrawn with their IDs hidden on the CAD view.
                    If Cmd2.IsFeature Then
                        Cmd2.ShowIDOnCad = False
                    End If
                    Application.DoEvents()
                End If
                ' The percentage is rounded to two decimals of the fraction before scaling. For
                ' example, pass 37 of 120 gives 0.3083, rounded to 0.31, shown as 31 %.
                Label1.Text = Math.Round(int1 / TotalCommands, 2) * 100 & " % done."
                PercentDone = Math.Round(int1 / TotalCommands, 2) * 100
                ProgressBar1.Value = PercentDone
                Application.DoEvents()
                ' The status line names the source command and its converted counterpart, and is
                ' updated only when this pass produced a destination command.
                If Cmd1 IsNot Nothing And Cmd2 IsNot Nothing Then Label2.Text = "Converted command    " + Cmd1.ID + " Type: " + Cmd1.TypeDescription + "  >>>>  " + Cmd2.ID + " Type: " + Cmd2.TypeDescription

                Label1.Refresh()
                Label2.Refresh()
                Application.DoEvents()
                ' Clearing Cmd2 means that a pass whose branch assigns no destination command,
                ' either itself or through a called routine, skips the marking, redraw and status
                ' steps above on the next pass.
                Cmd2 = Nothing
                ' Resetting the insertion point to the end before the next pass is what lets the
                ' branches above take LastCommand as the command they just added.
                PCDPP2.Commands.InsertionPointAfter(PCDPP2.Commands.LastCommand)
                CurrentTime = Now
                ' The elapsed time is the difference of two OLE Automation dates, which count in
                ' days, turned back into a time of day. For example, 90 minutes is 0.0625 days,
                ' shown as 01:30:00.
                Label4.Text = "Elapsed time: " + Format(Date.FromOADate(CurrentTime.ToOADate - StartTime.ToOADate), "HH:mm:ss")
                Label4.Refresh()
                ' The timer's tick handler is called directly on every pass instead of waiting for
                ' the timer to fire.
                Call Timer1_Tick(Timer1, New System.EventArgs())
                Counter = Counter + 1
            Next

            ' Once the loop ends, the remaining-time label is reset to zero.
            EstimatedTime = "00:00:00"
            Label5.Text = "Estimated remaining time: " + Format(EstimatedTime, "H:mm:ss")
            Label5.Refresh()
            Application.DoEvents()
            TimeText = Format(Now, "dd/MMM/yyyy  hh:mm")
            FileOpen(100, ConversionLogFileName, OpenMode.Append)
            PrintLine(100, "#")
            PrintLine(100, "#")
            ' The three summary cases exclude one another: errors take precedence over warnings,
            ' and only a run with neither flag set reports a clean finish.
            If ErrorsFound = False And WarningsFound = False Then
                PrintLine(100, "CONVERSION FINISHED WITH NO ERRORS OR WARNINGS. !!!")
                PrintLine(100, "#")
            End If
            If ErrorsFound = False And WarningsFound = True Then
                PrintLine(100, "CONVERSION FINISHED WITH NO ERRORS. !!!")
                PrintLine(100, "#")
            End If
            If ErrorsFound = True Then
                PrintLine(100, "Please send this log file and original tactile partprogram to conversion.support@vendor.example")
                PrintLine(100, "#")
                PrintLine(100, "PLEASE VERIFY PART PROGRAM FOR CONSISTENCY AND FIX THE PROBLEMS!!! USE THE PARTPROGRAM AT YOUR OWN RISK!!!")
                PrintLine(100, "#")
            End If
            PrintLine(100, "PC-DMIS Tactile >> Laser (CMS) converter - Contoso Instruments")
            ' The end time is CurrentTime from the last loop pass, not the moment the summary is
            ' written.
            PrintLine(100, "Conversion END on " + Format(CurrentTime, "HH:mm:ss"))
            ' After a For loop completes, int1 is one past the last index, so int1 - 1 is the
            ' number of source commands. For example, 250 commands leave int1 at 251 and log 250.
            PrintLine(100, "Processed " + CStr(int1 - 1) + " PC-DMIS commands in " + Format(Date.FromOADate(CurrentTime.ToOADate - StartTime.ToOADate), "H:mm:ss"))
            FileClose(100)

            ' The message box repeats the log's outcome and warns that the converter will close.
            If ErrorsFound = False And WarningsFound = False Then
                MsgBox("End partprogram Tactile >>> Laser conversion end with NO Errors or Warnings. Tactile >>> Laser (CMS) converter will end now. ", MsgBoxStyle.Information)
            End If
            If ErrorsFound = False And WarningsFound = True Then
                MsgBox("End partprogram Tactile >>> Laser conversion end WITH WARNINGS. Please see log file. Tactile >>> Laser (CMS) converter will end now.   ", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
            End If
            If ErrorsFound = True Then
                MsgBox("End parptorgram Tactile >>> Laser conversion end WITH ERRORS. Please see log file. Tactile >>> Laser (CMS) converter will end now.   ", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
            End If
            ' PC-DMIS is made visible with the destination program active and its edit and CAD
            ' windows shown, so the user sees the result whatever visibility was chosen for the
            ' run.
            PCDApp.Visible = True
            PCDApp.ActivePartProgram = PCDPP2
            PCD_EW2.Visible = True
            PCD_CW2.Visible = True
            'open the conversion log file
            Dim objShell As Object
            ' The shell's ShellExecute with the "open" verb opens the log in the program
            ' associated with its file type; the final 1 asks for a normal window.
            objShell = CreateObject("shell.application")
            objShell.ShellExecute(ConversionLogFileName, "", "", "open", 1)
            objShell = Nothing
            ' The PC-DMIS automation objects are released here, after the user has been shown the
            ' result.
            Call DestroyPCDMISObjects()
#Region "Standard Error Handling"
        Catch ex As Exception
            ' Any exception ends the conversion with this box, titled with ErrMsg; the End after
            ' the Try then closes the application as on success, whereas the early Exit Sub for a
            ' missing CLOUD label returns before End and leaves the form open.
            MessageBox.Show(ex.Message, ErrMsg, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
#End Region
        End
    End Sub

End Class
