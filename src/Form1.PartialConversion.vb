' Builds a new part program from an open source program for a partial conversion. It creates the
' target program, then rewrites the target's initial probe and tip commands. It copies the source
' commands from the third one up to the flow-control label CONV_START through the clipboard.
' Finally it appends a fixed header of probe, tip, comment, option, error and sync commands. Both
' programs, their command lists and windows live in form-level fields, so PCDPP1 and PCD_EW1 must
' be set before the call. CAxisPresent and PortableConversion are read from the target's tip
' commands and later decide which tip IDs are written.
Partial Class Form1
    Inherits System.Windows.Forms.Form

    Public WithEvents OpenPPLaserCommand As System.Windows.Forms.Button

    ''' <summary>
    ''' PPName is the full path of the program to create. OpenError is only ever set to True here,
    ''' on the existing-file and missing-label paths, so the caller has to clear it before calling.
    ''' </summary>
    Private Sub OpenPartProgram2PartialConversion(ByRef PPName As String, _
                                                  ByRef MachineName As String, _
                                                  ByRef OpenError As Boolean)
        Dim FoundFileName As String = ""        'NtoN variables
        Dim i As Integer = 0                    'NtoN variables
        Dim SavedMeasureAll(500) As String      'NtoN variables
        Dim SavedCount As Integer = 0           'NtoN variables
        Dim RestoredCount As Integer = 0        'NtoN variables
        Dim cmmd As PCDLRN.Command = Nothing
        Dim AddedCmd As PCDLRN.Command = Nothing
        Dim n As Long = 0

        '===================================================================
        'OPENING A DUAL ARM PART PROGRAM VIS
        '===================================================================

        Dim Size As Integer

        'check if the part program is already loaded

        FoundFileName = Dir(PPName)
        ' Dir returns the matching file name, or an empty string when nothing matches. A non-empty
        ' result means a file already exists at PPName, and the method stops before creating
        ' anything.
        If FoundFileName <> "" Then
            MsgBox(" The partprogram " & FoundFileName & " exists. " & _
                   "Please DELETE it before continue.  ", MsgBoxStyle.Exclamation)
            OpenError = True
        Else
            PCDPPs = PCDApp.PartPrograms
            ' The new program takes the units and arm-1 probe file used for the source. The next
            ' line picks up the active program as the new one, so it relies on Add leaving the new
            ' program active.
            PCDPPs.Add(PPName, PartProgram1Units, "OFFLINE", ProbeFileNameArm1)

            PCDPP2 = PCDApp.ActivePartProgram
            PCD_CW2 = PCDPP2.CadWindows.Item(1)
            PCD_EW2 = PCDPP2.EditWindow
            PCD_RW2 = PCDPP2.ReportWindow

            PCD_EW2.Visible = True
            PCD_CW2.Visible = True
            PCD_RW2.Visible = False

            ' CMDs1 comes from PCDPP1, so the source program must already be open; everything
            ' below reads from it through CMDs1.
            CMDs1 = PCDPP1.Commands
            CMDs2 = PCDPP2.Commands

            '============================================================
            ' HERE WE'RE JUMPING FROM CONVERSION INTERRACE TO CADS CREATION
            '============================================================

            Check1.CheckState = CheckState.Checked

            'toggling MASTER SLAVE MODE
            If DualArmMode Then
                ' Master/slave mode is switched on before any target command is edited or added,
                ' so the arm assignments made later apply to a dual-arm program.
                PCDPP2.ToggleMasterSlaveMode()
            End If

            ' This first pass only reads tip commands to set the flags. It has to finish before
            ' the second pass overwrites those tip IDs. Because of the Else, CAxisPresent reflects
            ' the last tip command met: with "T1A0B0C0" then "T1A0B0", it ends False.
            ' PortableConversion is only ever turned on here, never cleared.
            Size = CMDs2.Count
            i = 1
            While i <= Size
                cmmd = CMDs2.Item(i)
                '666101
                If i = 1 Then cmmd.ID = CMDs1.Item(1).ID

                If cmmd.Type = PCDLRN.OBTYPE.SET_ACTIVE_TIP Then
                    InVal = cmmd.GetText(PCDLRN.ENUM_FIELD_TYPES.ID, 0)
                    If InStr(InVal, "C") Then CAxisPresent = True Else CAxisPresent = False
                    If InStr(InVal, "TIP") Then PortableConversion = True
                End If
                i = i + 1
            End While

            Size = CMDs2.Count
            i = 1
            While i <= Size
                cmmd = CMDs2.Item(i)
                '666101
                If i = 1 Then cmmd.ID = CMDs1.Item(1).ID

                If cmmd.Type = PCDLRN.OBTYPE.GET_PROBE_DATA Then
                    ' Every probe-loading command already in the target is pointed at the tactile
                    ' arm-1 probe file.
                    cmmd.LoadProbeCommand.FileName = ProbeFileNameArm1_Tactile
                End If

                If cmmd.Type = PCDLRN.OBTYPE.SET_ACTIVE_TIP Then
                    ' Existing tip commands get one of two fixed IDs, chosen by the
                    ' PortableConversion flag settled in the first pass.
                    If Not PortableConversion Then
                        cmmd.ID = "T1A0B0"
                    Else
                        cmmd.ID = "TIP1"
                    End If
                End If
                cmmd.ReDraw()
                i = i + 1
            End While

            ' Moving the insertion point after the last command makes the commands added next
            ' append at the end.
            CMDs2.InsertionPointAfter(CMDs2.LastCommand)    'THIS STAYS HERE, ADDED HERE ON 7312

            If DualArmMode Then
                ' For the second arm

                PCDPP2.CurrentArm = 2

                PCDPP2.Commands.Add(PCDLRN.OBTYPE.GET_PROBE_DATA, True)
                cmmd = PCDPP2.Commands.LastCommand
                cmmd.LoadProbeCommand.FileName = ProbeFileNameArm2_Tactile
                PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_ACTIVE_TIP, True)
                cmmd = PCDPP2.Commands.LastCommand
                cmmd.ActiveTipCommand.TipID = "T1A0B0"
            End If

            ' HERE I'M COPYING THE CONTENT OF FIRST PP INTO THE CLIPBOARD TO PASTE IT INTO CADS ONE
            '==================================================================================
            '==================================================================================

            PCDApp.ActivePartProgram = PCDPP1
            ' Cmd1 is the third source command. The copy and restore loops also start at index 3,
            ' so the first two source commands are never copied.
            Cmd1 = CMDs1.Item(3)
            ' The label is looked up by name; Nothing means the source has no command with that
            ' name, and the conversion is abandoned.
            LabelPartialCmd = CMDs1.Item("CONV_START")
            If LabelPartialCmd Is Nothing Then
                CheckBox3.Checked = False
                MsgBox("Partial conversion not possible. Please add the ""CONV_START"" " & _
                       "label in the source partprogram.", MsgBoxStyle.Critical)
                PartialConversion = False
                ' On failure the half-built target is closed, the source is made active and
                ' visible again, and the open button is re-enabled so the user can retry after
                ' adding the label.
                PCDPP2.Quit()
                PCDApp.ActivePartProgram = PCDPP1
                PCD_EW1.Visible = True
                OpenPPLaserCommand.Enabled = True
                OpenError = True
            Else
                ' From here the edit window is driven command by command, so it is put into
                ' command mode first.
                PCD_EW1.CommandMode()
                SavedCount = 0
                ExpandAllCollapsedGroups(True)
                ' Each command from the third onward is made current and selected. The label test
                ' comes after SelectCommand, so the CONV_START flow-control command itself is part
                ' of the copy. If no label matches, the loop runs to the last command.
                For n = 3 To CMDs1.Count
                    cmmd = CMDs1.Item(n)
                    CMDs1.SetCurrentCommand(cmmd)
                    ' Before copying, every ITER_ALIGN in the range has its measure-all setting
                    ' forced to NO. The old values are saved in SavedMeasureAll in the order met,
                    ' which allows at most 501 entries (indices 0 to 500).
                    If cmmd.Type = PCDLRN.OBTYPE.ITER_ALIGN Then
                        InVal = cmmd.GetText(PCDLRN.ENUM_FIELD_TYPES.MEASURE_ALL_FEATURES, 0)
                        SavedMeasureAll(SavedCount) = InVal
                        RetVal = cmmd.PutText("NO", PCDLRN.ENUM_FIELD_TYPES.MEASURE_ALL_FEATURES, 0)
                        SavedCount = SavedCount + 1
                    End If

                    '==================================================
                    'May be not necessarily... Let's try without that
                    PCD_EW1.SelectCommand()
                    '==================================================

                    If cmmd.IsFlowControl Then
                        If cmmd.FlowControlCommand.Label = LabelPartialCmd.FlowControlCommand.Label Then
                            Exit For
                        End If
                    End If
                Next

                ' The copy happens while the ITER_ALIGN values are still forced to NO, so the
                ' clipboard holds the NO versions.
                PCD_EW1.CopySelectedToClipboard()
                ' The source's ITER_ALIGN commands get their saved values back once they are copied.
                For n = 3 To CMDs1.Count
                    ' The exit test sits at the top of the loop. With SavedCount 0 it leaves at
                    ' once; otherwise the nth ITER_ALIGN from index 3 gets back the nth saved
                    ' value. Example: values "YES","NO" go back to the first and second
                    ' ITER_ALIGN, then the loop stops.
                    If RestoredCount = SavedCount Then Exit For
                    cmmd = CMDs1.Item(n)
                    If cmmd.Type = PCDLRN.OBTYPE.ITER_ALIGN Then
                        RetVal = cmmd.PutText(SavedMeasureAll(RestoredCount), PCDLRN.ENUM_FIELD_TYPES.MEASURE_ALL_FEATURES, 0)
                        RestoredCount = RestoredCount + 1
                    End If
                Next
                ' The target is made active again and the insertion point moved to its end, so the
                ' pasted block follows the rewritten initial commands.
                PCDApp.ActivePartProgram = PCDPP2
                CMDs2.InsertionPointAfter(CMDs2.LastCommand)
                PCD_EW2.PasteFromClipboard()

                ' The counter is reset because the source restore left it equal to SavedCount.
                RestoredCount = 0
                ' Pasted ITER_ALIGN commands get their saved measure-all values back by position:
                ' the first one met gets SavedMeasureAll(0), the next SavedMeasureAll(1), and so on.
                ' This only lines up while the pasted order matches the source order.
                For n = 3 To CMDs2.Count
                    cmmd = CMDs2.Item(n)
                    If cmmd.Type = PCDLRN.OBTYPE.ITER_ALIGN Then
                        RetVal = cmmd.PutText(SavedMeasureAll(RestoredCount), PCDLRN.ENUM_FIELD_TYPES.MEASURE_ALL_FEATURES, 0)
                        RestoredCount = RestoredCount + 1
                        ' The exit test runs after each increment, so the loop stops as soon as
                        ' the last saved value has been written.
                        If SavedCount = RestoredCount Then Exit For
                    End If
                Next

                ' HERE I AM ADDING THE PROBE ARM1, STYLUS A0B0 AND ALIGMENT ON THE FIRST HOLE
                '============================================================================
                '============================================================================

                CMDs2.InsertionPointAfter(CMDs2.LastCommand)
                ' The arm-1 probe file is appended and marked as master arm. DoEvents lets the
                ' form process pending messages between added commands.
                PCDPP2.Commands.Add(PCDLRN.OBTYPE.GET_PROBE_DATA, True)
                AddedCmd = PCDPP2.Commands.LastCommand
                AddedCmd.LoadProbeCommand.FileName = ProbeFileNameArm1
                AddedCmd.SetMasterArm()
                Application.DoEvents()

                CMDs2.InsertionPointAfter(CMDs2.LastCommand)
                PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_ACTIVE_TIP, True)
                AddedCmd = PCDPP2.Commands.LastCommand
                ' The C-axis flag wins over the portable flag. With CAxisPresent True the ID is
                ' "T1A0B0C0" whatever PortableConversion holds; otherwise the portable flag picks
                ' between the two other IDs.
                If CAxisPresent Then
                    AddedCmd.ActiveTipCommand.TipID = "T1A0B0C0"
                Else
                    If Not PortableConversion Then
                        AddedCmd.ActiveTipCommand.TipID = "T1A0B0"
                    End If
                    If PortableConversion Then
                        AddedCmd.ActiveTipCommand.TipID = "TIP1"
                    End If
                End If
                AddedCmd.SetMasterArm()
                Application.DoEvents()

                ' In dual-arm mode a second probe and tip pair is appended for the slave arm. Its
                ' tip ID depends only on CAxisPresent, not on PortableConversion.
                If DualArmMode Then
                    CMDs2.InsertionPointAfter(CMDs2.LastCommand)
                    PCDPP2.Commands.Add(PCDLRN.OBTYPE.GET_PROBE_DATA, True)
                    AddedCmd = CMDs2.LastCommand
                    AddedCmd.SetSlaveArm()
                    AddedCmd = PCDPP2.Commands.LastCommand
                    AddedCmd.LoadProbeCommand.FileName = ProbeFileNameArm2
                    CMDs2.InsertionPointAfter(CMDs2.LastCommand)
                    PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_ACTIVE_TIP, True)
                    AddedCmd = CMDs2.LastCommand
                    If CAxisPresent Then
                        AddedCmd.ActiveTipCommand.TipID = "T1A0B0C0"
                    Else
                        AddedCmd.ActiveTipCommand.TipID = "T1A0B0"
                    End If
                    AddedCmd.SetSlaveArm()
                    Application.DoEvents()
                End If

                ' HERE I AM ADDING THE COMMENTS
                '============================================================================

                For n = 1 To 2
                    PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                    AddedCmd = PCDPP2.Commands.LastCommand
                    AddedCmd.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                    AddedCmd.CommentCommand.Comment = "**"
                    AddedCmd.SetMasterArm()
                    Application.DoEvents()
                Next
                PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                AddedCmd = PCDPP2.Commands.LastCommand
                AddedCmd.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                ' The version text is built from the assembly's major, minor and build numbers. A
                ' version 2.1.45 gives "...CONVERTER,  V.2.1.45", with two spaces before V because
                ' both string parts carry one.
                AddedCmd.CommentCommand.Comment = "** LASER PARTPROGRAM CREATED BY TACTILE >>> CMS CONVERTER, " & _
                                                " V." & My.Application.Info.Version.Major & "." & _
                                                My.Application.Info.Version.Minor & "." & _
                                                My.Application.Info.Version.Build
                AddedCmd.SetMasterArm()
                Application.DoEvents()
                PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                AddedCmd = PCDPP2.Commands.LastCommand
                AddedCmd.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                AddedCmd.CommentCommand.Comment = "** Conversion mode type = " & GlobalConversionType
                AddedCmd.SetMasterArm()
                Application.DoEvents()
                ' Only conversion types 1 and 2 add their own comment block; any other value adds
                ' nothing after the type line.
                If GlobalConversionType = 1 Then
                    GlobalConversionType1_Comments()
                ElseIf GlobalConversionType = 2 Then
                    GlobalConversionType2_Comments()
                End If
                For n = 1 To 2
                    PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                    AddedCmd = PCDPP2.Commands.LastCommand
                    AddedCmd.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                    AddedCmd.CommentCommand.Comment = "**"
                    AddedCmd.SetMasterArm()
                    Application.DoEvents()
                Next


                ' HERE I AM ADDING THE PROBE SPEED = 150 , HE WANTS THIS, FIX
                '===========================================================
                '===========================================================
                If Not PartialConversion Then
                    PCDPP2.Commands.Add(PCDLRN.OBTYPE.OPTIONPROBE, True)
                    AddedCmd = PCDPP2.Commands.LastCommand
                    RetVal = AddedCmd.PutText("150", PCDLRN.ENUM_FIELD_TYPES.SCAN_ACCELERATION, 0)
                    If DualArmMode Then AddedCmd.SetBothArms()
                    AddedCmd.ReDraw()
                    AddedCmd = Nothing
                End If

                For n = 1 To 2
                    PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                    AddedCmd = PCDPP2.Commands.LastCommand
                    AddedCmd.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                    AddedCmd.CommentCommand.Comment = "**"
                    AddedCmd.SetMasterArm()
                    Application.DoEvents()
                Next

                ' HERE I AM ADDING THE SCAN SPEED = 5 , HE WANTS THIS, FIX
                '===========================================================
                '===========================================================
                If Not PortableConversion Then
                    PCDPP2.Commands.Add(PCDLRN.OBTYPE.SCAN_SPEED, True)
                    AddedCmd = PCDPP2.Commands.LastCommand
                    RetVal = AddedCmd.PutText("5", PCDLRN.ENUM_FIELD_TYPES.F_SCANSPEED, 0)  'As of 8818 - Inch = 0.07 
                    If DualArmMode Then AddedCmd.SetBothArms()
                    AddedCmd.ReDraw()
                    AddedCmd = Nothing
                End If

                ' HERE I AM ADDING THE FLY MODE BLENDING , HE WANTS THIS, FIX
                '===========================================================
                '===========================================================
                If Not PortableConversion Then
                    PCDPP2.Commands.Add(PCDLRN.OBTYPE.FLY_MODE, True)
                    AddedCmd = PCDPP2.Commands.LastCommand
                    ' The radius field is set to 15 for every language. The mode word is written
                    ' only for the EN and ES language codes; any other code leaves that field as
                    ' created.
                    RetVal = AddedCmd.PutText("15", PCDLRN.ENUM_FIELD_TYPES.RADIUS_TYPE, 0)
                    If strPCDMISLanguage = "EN" Then RetVal = AddedCmd.PutText("ON", PCDLRN.ENUM_FIELD_TYPES.FLY_MODE_TYPE, 0)
                    If strPCDMISLanguage = "ES" Then RetVal = AddedCmd.PutText("ACT", PCDLRN.ENUM_FIELD_TYPES.FLY_MODE_TYPE, 0)
                    If DualArmMode Then AddedCmd.SetBothArms()
                    AddedCmd.ReDraw()
                    Cmd2 = Nothing
                End If

                For n = 1 To 2
                    PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                    AddedCmd = PCDPP2.Commands.LastCommand
                    AddedCmd.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                    AddedCmd.CommentCommand.Comment = "**"
                    AddedCmd.SetMasterArm()
                    Application.DoEvents()
                Next

                ' HERE I AM ADDING THE IGNORE ALL ERRORS ON ARM1 AND ARM 2
                ' DID REMOVE THIS FROM THE PP LINE IS AN INTERNAL PROCEDURE.
                '==========================================================
                '==========================================================
                '==========================================================
                '==========================================================
                '==========================================================
                For n = 1 To 5
                    PCDPP2.Commands.Add(PCDLRN.OBTYPE.ONERROR, True)
                    AddedCmd = PCDPP2.Commands.LastCommand
                    If strPCDMISLanguage = "ES" Then RetVal = AddedCmd.PutText("SALTAR", PCDLRN.ENUM_FIELD_TYPES.ERROR_MODE, 0)
                    If strPCDMISLanguage = "EN" Then RetVal = AddedCmd.PutText("SKIP", PCDLRN.ENUM_FIELD_TYPES.ERROR_MODE, 0)
                    If DualArmMode Then AddedCmd.SetBothArms()
                    Application.DoEvents()
                Next

                For n = 1 To 2
                    PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                    AddedCmd = PCDPP2.Commands.LastCommand
                    AddedCmd.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                    AddedCmd.CommentCommand.Comment = "**"
                    AddedCmd.SetMasterArm()
                    Application.DoEvents()
                Next

                ' HERE I AM ADDING THE SYNC COMMAND FOR DUAL MODE.
                '==========================================================
                '==========================================================
                If DualArmMode Then
                    ' Sync commands are appended only in dual-arm mode, five in a row, each
                    ' applying to both arms.
                    For n = 1 To 5
                        PCDPP2.Commands.Add(PCDLRN.OBTYPE.MOVE_SYNC, True)
                        AddedCmd = PCDPP2.Commands.LastCommand
                        If DualArmMode Then AddedCmd.SetBothArms()
                    Next
                End If

                For n = 1 To 2
                    PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                    AddedCmd = PCDPP2.Commands.LastCommand
                    AddedCmd.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                    AddedCmd.CommentCommand.Comment = "**"
                    AddedCmd.SetMasterArm()
                    Application.DoEvents()
                    AddedCmd.ReDraw()
                Next

                ' The command references are released before the method returns on the success
                ' path.
                Cmd2 = Nothing
                cmmd = Nothing
                AddedCmd = Nothing

                ' Timer4 is started only on the success path, and only when ScanConversionType is
                ' -1.
                If ScanConversionType = -1 Then Timer4.Enabled = True

                ' The host application's visibility follows the user's preference, and Check1 is
                ' set to match it.
                PCDApp.Visible = IWantPCDMISVisible
                Check1.Checked = IWantPCDMISVisible
            End If
        End If
    End Sub

End Class
