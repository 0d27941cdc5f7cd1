' Builds a new laser part program in PC-DMIS from a tactile source program picked on the form. The
' tactile-open handler opens the source, derives the mode-1 and mode-2 destination names and the
' log path, and enables CheckBox3 by PC-DMIS version. The laser-open handler deletes an old mode-1
' output, then calls the full or partial creation routine chosen by GlobalConversionType and
' PartialConversion, and finally checks the source for a CLOUD label. The full routine adds the
' destination program, copies the first command ID from the source, reads tip IDs to set
' CAxisPresent and PortableConversion, and appends a header of comments and machine settings.
' State passes through form-level fields such as PCDPP2, Cmd2, CMDs1 and the conversion flags, so
' the source must be opened before the destination.
Imports System.IO
Imports PCDLRN
Imports PcdmisSettings

Partial Friend Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Source-file picker for Command2_Click, which resets its filter to *.prg on every click
    ''' before showing it.
    ''' </summary>
    Public CommonDialog1Open As OpenFileDialog

    Public WithEvents StartConversionCommand As System.Windows.Forms.Button
    Public WithEvents Text2 As System.Windows.Forms.TextBox
    Public WithEvents Text1 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' OpenError is only ever set to True here, on an existing destination file or on any
    ''' exception, never back to False, so callers must pass it in as False.
    ''' </summary>
    Private Sub OpenPartProgram2FullConversion(ByRef PPName As String, ByRef MachineName As String, ByRef OpenError As Boolean)
        Dim ExisteixPP As String
        Dim n As Integer
        Dim i As Long
        Try
            ' Dir returns the file name when PPName exists and an empty string otherwise, so any
            ' existing destination stops the run rather than being overwritten.
            ExisteixPP = Dir(PPName)
            ' CheckBox3 is disabled whether or not the destination program gets created.
            CheckBox3.Enabled = False
            If ExisteixPP <> "" Then
                MsgBox(" The partprogram " & ExisteixPP & " exists. Please DELETE it before continue.  ", vbExclamation)
                OpenError = True
            Else
                PCDPPs = PCDApp.PartPrograms
                ' The new program takes the source units and the arm-1 probe file in OFFLINE mode,
                ' and becomes the active program, which is why the next line reads
                ' ActivePartProgram.
                PCDPPs.Add(PPName, PartProgram1Units, "OFFLINE", ProbeFileNameArm1)
                PCDPP2 = PCDApp.ActivePartProgram
                PCD_CW2 = PCDPP2.CadWindows.Item(1)
                PCD_EW2 = PCDPP2.EditWindow
                PCD_RW2 = PCDPP2.ReportWindow
                PCD_EW2.Visible = True
                PCD_CW2.Visible = True
                PCD_RW2.Visible = False
                Check1.CheckState = CheckState.Checked
                If DualArmMode = True Then
                    PCDPP2.ToggleMasterSlaveMode()
                End If
                CMDs2 = PCDPP2.Commands

                ' Walks the commands the new program starts with; CMDs1 must already hold at least
                ' one command, because the first destination command takes the ID of the first
                ' source command.
                For n = 1 To CMDs2.Count
                    Cmd2 = CMDs2.Item(n)
                    If n = 1 Then
                        Cmd2.ID = CMDs1.Item(n).ID
                    End If
                    If Cmd2.Type = PCDLRN.OBTYPE.MAN_DCC_MODE Then
                        RetVal = Cmd2.PutText("DCC", PCDLRN.ENUM_FIELD_TYPES.MODE_TYPE)
                    End If
                    If Cmd2.Type = PCDLRN.OBTYPE.SET_ACTIVE_TIP Then
                        InVal = Cmd2.GetText(PCDLRN.ENUM_FIELD_TYPES.ID)
                        ' InStr returns a position, so any "C" in the tip ID counts: "T1A0B0C0"
                        ' sets CAxisPresent, "T1A0B0" clears it, and with several tip commands the
                        ' last one decides.
                        If InStr(InVal, "C") Then
                            CAxisPresent = True
                        Else
                            CAxisPresent = False
                        End If
                        ' PortableConversion is only ever raised here, never cleared, so a value
                        ' of True set earlier in the session stays True.
                        If InStr(InVal, "TIP") Then
                            PortableConversion = True
                        End If
                    End If

                Next

                ' Moves the insertion point to the end so each following Add appends after the
                ' default commands.
                CMDs2.InsertionPointAfter(CMDs2.LastCommand)

                If DualArmMode = True Then
                    ' In dual-arm mode arm 2 gets its own probe load and tip command; the tip ID
                    ' is T1A0B0C0 when a C axis was seen, otherwise TIP1 for a portable source or
                    ' T1A0B0 for any other.
                    PCDPP2.CurrentArm = 2
                    PCDPP2.Commands.Add(PCDLRN.OBTYPE.GET_PROBE_DATA, True)
                    Cmd2 = PCDPP2.Commands.LastCommand
                    Cmd2.LoadProbeCommand.FileName = ProbeFileNameArm2
                    Cmd2.ReDraw()
                    PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_ACTIVE_TIP, True)
                    Cmd2 = PCDPP2.Commands.LastCommand
                    If CAxisPresent = True Then
                        Cmd2.ActiveTipCommand.TipID = "T1A0B0C0"
                    Else
                        If PortableConversion = False Then
                            Cmd2.ActiveTipCommand.TipID = "T1A0B0"
                        End If
                        If PortableConversion = True Then
                            Cmd2.ActiveTipCommand.TipID = "TIP1"
                        End If
                    End If
                    Cmd2.ReDraw()
                End If

                ' The header is built strictly in order: two "**" spacer comments, the converter
                ' version, the conversion mode, the mode-specific notes, then spacers around the
                ' machine settings; each comment goes to the master arm and DoEvents keeps the
                ' form responsive.
                For i = 1 To 2
                    PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                    Cmd2 = PCDPP2.Commands.LastCommand
                    Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                    Cmd2.CommentCommand.Comment = "**"
                    Cmd2.SetMasterArm()
                    Cmd2.ReDraw()
                    System.Windows.Forms.Application.DoEvents()
                Next

                PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                Cmd2 = PCDPP2.Commands.LastCommand
                Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                ' The version is joined from three parts, so version 2.5.1 gives "V.2.5.1".
                Cmd2.CommentCommand.Comment = "** LASER PARTPROGRAM CREATED BY TACTILE >>> LASER (CMS) CONVERTER,  V." & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build
                Cmd2.SetMasterArm()
                Cmd2.ReDraw()
                System.Windows.Forms.Application.DoEvents()

                PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                Cmd2 = PCDPP2.Commands.LastCommand
                Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                Cmd2.CommentCommand.Comment = "** Conversion mode type = " & GlobalConversionType
                Cmd2.SetMasterArm()
                Cmd2.ReDraw()
                System.Windows.Forms.Application.DoEvents()

                ' Only modes 1 and 2 add explanatory notes; any other value skips straight to the
                ' spacers.
                If GlobalConversionType = 1 Then
                    GlobalConversionType1_Comments()
                ElseIf GlobalConversionType = 2 Then
                    GlobalConversionType2_Comments()
                End If


                For i = 1 To 2
                    PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                    Cmd2 = PCDPP2.Commands.LastCommand
                    Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                    Cmd2.CommentCommand.Comment = "**"
                    Cmd2.SetMasterArm()
                    Cmd2.ReDraw()
                    System.Windows.Forms.Application.DoEvents()
                Next

                ' The scan acceleration, scan speed and fly mode settings are added only for
                ' non-portable sources; in dual-arm mode each applies to both arms.
                If Not PortableConversion Then
                    PCDPP2.Commands.Add(PCDLRN.OBTYPE.OPTIONPROBE, True)
                    Cmd2 = PCDPP2.Commands.LastCommand
                    RetVal = Cmd2.PutText("150", PCDLRN.ENUM_FIELD_TYPES.SCAN_ACCELERATION)
                    Cmd2.ReDraw()
                    If DualArmMode Then
                        Cmd2.SetBothArms()
                    End If
                    Cmd2 = Nothing
                End If

                For i = 1 To 2
                    PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                    Cmd2 = PCDPP2.Commands.LastCommand
                    Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                    Cmd2.CommentCommand.Comment = "**"
                    Cmd2.SetMasterArm()
                    Cmd2.ReDraw()
                    System.Windows.Forms.Application.DoEvents()
                Next

                If Not PortableConversion Then
                    PCDPP2.Commands.Add(PCDLRN.OBTYPE.SCAN_SPEED, True)
                    Cmd2 = PCDPP2.Commands.LastCommand
                    RetVal = Cmd2.PutText("5", PCDLRN.ENUM_FIELD_TYPES.F_SCANSPEED)
                    Cmd2.ReDraw()
                    If DualArmMode Then
                        Cmd2.SetBothArms()
                    End If
                    Cmd2 = Nothing
                End If

                ' From here each Add first resets the insertion point after the current last
                ' command and uses the returned command instead of re-reading LastCommand.
                If Not PortableConversion Then
                    Cmd2 = PCDPP2.Commands.LastCommand
                    PCDPP2.Commands.InsertionPointAfter(Cmd2)
                    Cmd2 = PCDPP2.Commands.Add(PCDLRN.OBTYPE.FLY_MODE, True)
                    ' Fly mode gets a radius of 15 and toggle index 2 on its fly-mode field.
                    RetVal = Cmd2.PutText("15", PCDLRN.ENUM_FIELD_TYPES.RADIUS_TYPE)
                    RetVal = Cmd2.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.FLY_MODE_TYPE)
                    Cmd2.ReDraw()
                    If DualArmMode Then
                        Cmd2.SetBothArms()
                    End If
                    Cmd2 = Nothing
                End If

                For i = 1 To 2
                    Cmd2 = PCDPP2.Commands.LastCommand
                    PCDPP2.Commands.InsertionPointAfter(Cmd2)
                    Cmd2 = PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                    Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                    Cmd2.CommentCommand.Comment = "**"
                    Cmd2.SetMasterArm()
                    Cmd2.ReDraw()
                    System.Windows.Forms.Application.DoEvents()

                Next

                ' Adds five ONERROR commands, each with toggle index 1 on its error type and index
                ' 2 on its error mode.
                For i = 1 To 5
                    Cmd2 = PCDPP2.Commands.LastCommand
                    PCDPP2.Commands.InsertionPointAfter(Cmd2)
                    Cmd2 = PCDPP2.Commands.Add(PCDLRN.OBTYPE.ONERROR, True)
                    RetVal = Cmd2.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.ERROR_TYPE)
                    RetVal = Cmd2.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.ERROR_MODE)
                    Cmd2.ReDraw()
                    If DualArmMode Then
                        Cmd2.SetBothArms()
                    End If
                    System.Windows.Forms.Application.DoEvents()
                Next

                For i = 1 To 2
                    Cmd2 = PCDPP2.Commands.LastCommand
                    PCDPP2.Commands.InsertionPointAfter(Cmd2)
                    Cmd2 = PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                    Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                    Cmd2.CommentCommand.Comment = "**"
                    Cmd2.SetMasterArm()
                    Cmd2.ReDraw()
                    System.Windows.Forms.Application.DoEvents()

                Next

                If DualArmMode = True Then
                    ' Five MOVE_SYNC commands are added only in dual-arm mode, so the inner check
                    ' is always true.
                    For i = 1 To 5
                        Cmd2 = PCDPP2.Commands.LastCommand
                        PCDPP2.Commands.InsertionPointAfter(Cmd2)
                        Cmd2 = PCDPP2.Commands.Add(PCDLRN.OBTYPE.MOVE_SYNC, True)
                        Cmd2.ReDraw()
                        If DualArmMode = True Then
                            Cmd2.SetBothArms()
                        End If
                    Next
                End If

                For i = 1 To 2
                    Cmd2 = PCDPP2.Commands.LastCommand
                    PCDPP2.Commands.InsertionPointAfter(Cmd2)
                    Cmd2 = PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                    Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                    Cmd2.CommentCommand.Comment = "**"
                    Cmd2.SetMasterArm()
                    Cmd2.ReDraw()
                    System.Windows.Forms.Application.DoEvents()

                Next

                Cmd2 = Nothing


                ' With ScanConversionType at -1, OpenPPLaser leaves the start button disabled, and
                ' Timer4 is enabled here instead.
                If ScanConversionType = -1 Then
                    Timer4.Enabled = True
                End If


                ' Check1 was forced on when the program was created; here both it and PC-DMIS
                ' visibility go back to the user's choice.
                PCDApp.Visible = IWantPCDMISVisible
                Check1.Checked = IWantPCDMISVisible

            End If
        Catch excep As Exception
            ' Commands added before the failure stay in the destination program; only OpenError
            ' tells the caller that something went wrong.
            MessageBox.Show(excep.Message, String.Format("{0} - {1}", ConstClassName, "OpenPartProgram2FullConversion()"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            OpenError = True
        End Try
    End Sub

    ''' <summary>
    ''' Appends six documentation comments to the end of PCDPP2, which must already be set; errors
    ''' are shown but not passed back, so the caller goes on building the header.
    ''' </summary>
    Private Sub GlobalConversionType1_Comments()
        Try
            PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
            Cmd2 = PCDPP2.Commands.LastCommand
            Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd2.CommentCommand.Comment = "** Machine motion not converted"
            Cmd2.SetMasterArm()
            Cmd2.ReDraw()
            System.Windows.Forms.Application.DoEvents()

            PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
            Cmd2 = PCDPP2.Commands.LastCommand
            Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd2.CommentCommand.Comment = "** Probe tips not Converted"
            Cmd2.SetMasterArm()
            Cmd2.ReDraw()
            System.Windows.Forms.Application.DoEvents()

            PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
            Cmd2 = PCDPP2.Commands.LastCommand
            Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd2.CommentCommand.Comment = "** All the new laser autofeatures are extracted from a new pointcloud."
            Cmd2.SetMasterArm()
            Cmd2.ReDraw()
            System.Windows.Forms.Application.DoEvents()

            PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
            Cmd2 = PCDPP2.Commands.LastCommand
            Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd2.CommentCommand.Comment = "** If Scans are converted to Scans + Features, the scan commands are placed at the beginning of the partprogram."
            Cmd2.SetMasterArm()
            Cmd2.ReDraw()
            System.Windows.Forms.Application.DoEvents()

            PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
            Cmd2 = PCDPP2.Commands.LastCommand
            Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd2.CommentCommand.Comment = "**"
            Cmd2.SetMasterArm()
            Cmd2.ReDraw()
            System.Windows.Forms.Application.DoEvents()

            PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
            Cmd2 = PCDPP2.Commands.LastCommand
            Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd2.CommentCommand.Comment = "** The new partprogram is ready to ADD all the needed Laser Scans in the top of the PP to cover al the needed areas for feature extraction"
            Cmd2.SetMasterArm()
            Cmd2.ReDraw()
            System.Windows.Forms.Application.DoEvents()
        Catch excep As Exception
            MessageBox.Show(excep.Message, String.Format("{0} - {1}", ConstClassName, "GlobalConversionType1_Comments()"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' The C-axis note is added only when CAxisPresent was set while the caller scanned the tip
    ''' commands, so this must run after that scan.
    ''' </summary>
    Private Sub GlobalConversionType2_Comments()
        Try
            PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
            Cmd2 = PCDPP2.Commands.LastCommand
            Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd2.CommentCommand.Comment = "** Machine motion converted"
            Cmd2.SetMasterArm()
            Cmd2.ReDraw()
            System.Windows.Forms.Application.DoEvents()
            PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
            Cmd2 = PCDPP2.Commands.LastCommand
            Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd2.CommentCommand.Comment = "** Probe tips converted"
            Cmd2.SetMasterArm()
            Cmd2.ReDraw()
            System.Windows.Forms.Application.DoEvents()
            If CAxisPresent Then
                PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                Cmd2 = PCDPP2.Commands.LastCommand
                Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                Cmd2.CommentCommand.Comment = "** The C Axis is set to C=0 in all the tip angles"
                Cmd2.SetMasterArm()
                Cmd2.ReDraw()
                System.Windows.Forms.Application.DoEvents()
            End If
            PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
            Cmd2 = PCDPP2.Commands.LastCommand
            Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd2.CommentCommand.Comment = "** All the new laser autofeatures are directly measured."
            Cmd2.SetMasterArm()
            Cmd2.ReDraw()
            System.Windows.Forms.Application.DoEvents()
            PCDPP2.Commands.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
            Cmd2 = PCDPP2.Commands.LastCommand
            Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd2.CommentCommand.Comment = "** The new partprogram is ready to DEBUG. "
            Cmd2.SetMasterArm()
            Cmd2.ReDraw()
            System.Windows.Forms.Application.DoEvents()

        Catch excep As Exception
            MessageBox.Show(excep.Message, String.Format("{0} - {1}", ConstClassName, "GlobalConversionType2_Comments()"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' The button is disabled while the source loads and is enabled again only on cancel or on an
    ''' open error.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OpenPPTactileCommand.Click

        Dim LaserPPname As String = ""
        Dim OpenError As Boolean = False

        OpenPPTactileCommand.Enabled = False
        CommonDialog1Open.Filter = "PC●DMIS Partprograms | *.prg"

        If CommonDialog1Open.ShowDialog() = DialogResult.Cancel Then CommonDialog1Open.FileName = ""
        ' A cancelled dialog or an empty file name ends the handler without touching the source
        ' program.
        If CommonDialog1Open.FileName = "" Then
            OpenPPTactileCommand.Enabled = True
            Exit Sub
        End If
        Text1.Text = CommonDialog1Open.FileName
        SourcePPName = CommonDialog1Open.FileName
        ' The parentheses pass the file name by value, so OpenPartProgram1 cannot change the
        ' dialog's FileName through its ByRef parameter.
        OpenPartProgram1((CommonDialog1Open.FileName), "OFFLINE", OpenError)
        If OpenError = True Then
            OpenPPLaserCommand.Enabled = False
            OpenPPTactileCommand.Enabled = True
            Text1.Text = "Origin Tactile partprogram"
            Text2.Text = "Destination laser partprogram"
            Exit Sub
        End If
        ' Drops the last four characters as the extension, so "C:\parts\A.prg" gives
        ' "C:\parts\A_Laser_Mode_1.PRG", and cutting at the last backslash gives the log path
        ' "C:\parts\Conversion_log.txt".
        LaserPPname = Strings.Left(CommonDialog1Open.FileName, Len(CommonDialog1Open.FileName) - 4)
        LaserPPNameMode1 = LaserPPname & "_Laser_Mode_1.PRG"
        LaserPPNameMode2 = LaserPPname & "_Laser_Mode_2.PRG"
        int1 = InStrRev(LaserPPname, "\")
        LaserPPname = Strings.Left(LaserPPname, int1)
        ConversionLogFileName = LaserPPname & "Conversion_log.txt"
        ' Text2 shows the destination for the current mode; with any other mode value it keeps its
        ' previous text.
        If GlobalConversionType = 1 Then
            Text2.Text = LaserPPNameMode1
        ElseIf GlobalConversionType = 2 Then
            Text2.Text = LaserPPNameMode2
        End If
        ' CheckBox3 is enabled for PC-DMIS 9.1 or any major version above 9; for other versions
        ' this handler does not change it.
        If PCDApp.MajorVersion = 9 And PCDApp.MinorVersion = 1 Then
            CheckBox3.Enabled = True
        End If
        If PCDApp.MajorVersion > 9 Then
            CheckBox3.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Builds the destination program for the selected mode and then checks the source for a CLOUD
    ''' label.
    ''' </summary>
    Private Sub OpenPPLaser(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OpenPPLaserCommand.Click

        Dim OpenError As Boolean = False
        Dim LabelCloudNotFound As Boolean = True

        OpenPPLaserCommand.Enabled = False
        Try

            ' Only the mode-1 output is deleted beforehand, so an existing mode-2 file stops
            ' creation with the delete message instead.
            If GlobalConversionType = 1 And Not String.IsNullOrEmpty(LaserPPNameMode1) Then
                With New FileInfo(LaserPPNameMode1)
                    If .Exists Then
                        .Delete()
                    End If
                End With
            End If

            ' Exactly one of the four mode and partial combinations is called; with any other mode
            ' value nothing is created, OpenError stays False, and the run counts as a success.
            If GlobalConversionType = 1 And Not PartialConversion Then
                OpenPartProgram2FullConversion(LaserPPNameMode1, "OFFLINE", OpenError)
            ElseIf GlobalConversionType = 2 And Not PartialConversion Then
                OpenPartProgram2FullConversion(LaserPPNameMode2, "OFFLINE", OpenError)
            End If

            If GlobalConversionType = 1 And PartialConversion Then
                OpenPartProgram2PartialConversion(LaserPPNameMode1, "OFFLINE", OpenError)
            ElseIf GlobalConversionType = 2 And PartialConversion Then
                OpenPartProgram2PartialConversion(LaserPPNameMode2, "OFFLINE", OpenError)
            End If

            ' After a successful creation the mode radio buttons are locked, so the mode cannot
            ' change once the destination exists.
            If OpenError = True Then
                OpenPPLaserCommand.Enabled = True
                RadioButton1.Enabled = True
                RadioButton2.Enabled = True
            Else
                If ScanConversionType > -1 Then
                    StartConversionCommand.Enabled = True
                End If
                RadioButton1.Enabled = False
                RadioButton2.Enabled = False
            End If
            ' The label check runs after creation whether or not it failed; when the label is
            ' missing, PC-DMIS is shown with the source program active so the label can be added
            ' there.
            VerifyCloudLabel(LabelCloudNotFound)
            If LabelCloudNotFound = True Then
                MsgBox("I can't find the ""CLOUD"" label indicating the CLOUD position. Please add a label called ""CLOUD"" in the source partprogram before to start conversion. ", vbExclamation)
                PCDApp.Visible = True
                Check1.Checked = True
                PCDApp.ActivePartProgram = PCDPP1
                Exit Sub
            End If

        Catch excep As Exception
            ' Any exception is only reported; the laser button stays disabled unless the creation
            ' step had already turned it back on.
            MessageBox.Show(excep.Message, String.Format("{0} - {1}", ConstClassName, "OpenPPLaser"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub
End Class
