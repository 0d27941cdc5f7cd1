Imports System.IO
Imports LaserConverter

''' <summary>Opening the host and the tactile program, the choices, creating the laser program.</summary>
<Collection("Host")>
Public Class HostTests
    ''' <summary>
    ''' The fixture parameter is never read; asking for it makes xUnit run HostFixture once for the
    ''' "Host" collection before any test here, so PCDLRN is registered and the probe files exist.
    ''' </summary>
    Public Sub New(fixture As HostFixture)
    End Sub

    ''' <summary>The header every full conversion appends after the probe and tip, mode 1 notes included.</summary>
    Private Shared Function Header(mode As Integer, Optional notes As String() = Nothing, Optional portable As Boolean = False) As List(Of String)
        ' The header opens with two bare "**" comments, the converter banner and the mode number
        ' as text. For example, mode 2 gives "SET_COMMENT ** Conversion mode type = 2".
        Dim lines As New List(Of String) From {"SET_COMMENT **", "SET_COMMENT **",
            "SET_COMMENT ** LASER PARTPROGRAM CREATED BY TACTILE >>> LASER (CMS) CONVERTER,  V.1.0.0",
            "SET_COMMENT ** Conversion mode type = " & mode}
        ' Each note becomes one SET_COMMENT line, in the given order. Every caller in this class
        ' passes notes.
        lines.AddRange(notes.Select(Function(note) "SET_COMMENT " & note))
        lines.AddRange({"SET_COMMENT **", "SET_COMMENT **"})
        ' A portable header leaves out OPTIONPROBE here and SCAN_SPEED and FLY_MODE below, but
        ' keeps every "**" pair. With the six Mode1Notes that gives 28 lines normally and 25 for
        ' portable (22 + notes, or 19 + notes).
        If Not portable Then lines.Add("OPTIONPROBE")
        lines.AddRange({"SET_COMMENT **", "SET_COMMENT **"})
        If Not portable Then lines.AddRange({"SCAN_SPEED", "FLY_MODE"})
        lines.AddRange({"SET_COMMENT **", "SET_COMMENT **"})
        ' Five ONERROR commands follow, then four "**" lines close the header.
        lines.AddRange(Enumerable.Repeat("ONERROR", 5))
        lines.AddRange({"SET_COMMENT **", "SET_COMMENT **", "SET_COMMENT **", "SET_COMMENT **"})
        Return lines
    End Function

    ''' <summary>
    ''' These notes are compared by string equality with the program's comments, so their wording
    ''' must match the output character for character.
    ''' </summary>
    Private Shared ReadOnly Mode1Notes As String() = {"** Machine motion not converted", "** Probe tips not Converted",
        "** All the new laser autofeatures are extracted from a new pointcloud.",
        "** If Scans are converted to Scans + Features, the scan commands are placed at the beginning of the partprogram.",
        "**", "** The new partprogram is ready to ADD all the needed Laser Scans in the top of the PP to cover al the needed areas for feature extraction"}

    <Fact>
    Public Sub OpeningTheHostReadsItsVersionAndListsTheProbeFiles()
        UiThread.Run(
            Sub()
                Restart()
                OpenHost("2018 R2")
                Assert.Equal("2018 R2", PCDApp.VersionString)
                ' The numeric version comes from the chosen version string. "2018 R2" gives 13.2
                ' here, and "2014" gives 9.0 in PartialConversionIsNotOfferedBefore91.
                Assert.Equal(13.2, PCDMIS_Version(0).dblVersionNumber)
                Assert.Equal("EN", strPCDMISLanguage)
                Assert.Equal(HostFixture.ProbeFolder, strProbefilesPath)
                ' The arm 1 list holds paths ending in the probe file names the fixture wrote, and
                ' the arm 2 list gets the same items in the same order.
                Assert.Contains(MainForm.ComboBox1.Items.Cast(Of String)(), Function(item) item.EndsWith("LASER.PRB"))
                Assert.Equal(MainForm.ComboBox1.Items.Cast(Of String)(), MainForm.ComboBox2.Items.Cast(Of String)())
                Assert.True(MainForm.OpenPPTactileCommand.Enabled)
                ' Command1 is turned off once the host is open. Every test therefore starts with
                ' Restart to get a new window before OpenHost.
                Assert.False(MainForm.Command1.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub ShowingAndHidingTheHostFollowsTheBox()
        UiThread.Run(
            Sub()
                Restart()
                OpenHost("2014")
                Assert.True(PCDApp.Visible)
                ' Setting CheckState runs the program's handler at once, so the host's visibility
                ' can be read on the next line without pumping messages.
                MainForm.Check1.CheckState = CheckState.Unchecked
                Assert.False(PCDApp.Visible)
                MainForm.Check1.CheckState = CheckState.Checked
                Assert.True(PCDApp.Visible)
            End Sub)
    End Sub

    <Fact>
    Public Sub OpeningTheTactileProgramDerivesTheNamesAndOffersPartialConversion()
        UiThread.Run(
            Sub()
                Restart()
                OpenHost("2018 R2")
                Dim file = OpenSample()
                ' The last four characters (".prg") are cut off, so both target names sit beside
                ' the source. For example, "...\sample.prg" gives "...\sample_Laser_Mode_1.PRG".
                Dim stem = file.Substring(0, file.Length - 4)
                Assert.Equal(file, SourcePPName)
                Assert.Equal(stem & "_Laser_Mode_1.PRG", LaserPPNameMode1)
                Assert.Equal(stem & "_Laser_Mode_2.PRG", LaserPPNameMode2)
                Assert.EndsWith("Conversion_log.txt", ConversionLogFileName)
                ' Text2 shows the mode 1 target because mode 1 is the default choice after a
                ' restart.
                Assert.Equal(LaserPPNameMode1, MainForm.Text2.Text)
                Assert.False(DualArmMode)
                ' The tactile probe name is read from the opened program and holds only the file
                ' name, while the arm 1 list entries are full paths.
                Assert.Equal("TACTILE.PRB", ProbeFileNameArm1_Tactile)
                Assert.True(MainForm.ComboBox1.Enabled)
                Assert.False(MainForm.ComboBox2.Enabled)
                ' Partial conversion is offered for 2018 R2; the next test shows it stays off for
                ' 2014.
                Assert.True(MainForm.CheckBox3.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub PartialConversionIsNotOfferedBefore91()
        UiThread.Run(
            Sub()
                Restart()
                OpenHost("2014")
                OpenSample()
                ' 2014 maps to 9.0, below the 9.1 in the test name, so CheckBox3 stays disabled.
                Assert.Equal(9.0, PCDMIS_Version(0).dblVersionNumber)
                Assert.False(MainForm.CheckBox3.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub ChoosingTheProbeFileEnablesTheLaserProgram()
        UiThread.Run(
            Sub()
                Restart()
                OpenHost("2018 R2")
                OpenSample()
                Assert.False(MainForm.OpenPPLaserCommand.Enabled)
                ' Choosing a probe enables the laser button and locks the tactile button, so the
                ' source cannot change afterwards. ProbeFileNameArm1 keeps the full path.
                ChooseProbe("LASER.PRB")
                Assert.True(MainForm.OpenPPLaserCommand.Enabled)
                Assert.False(MainForm.OpenPPTactileCommand.Enabled)
                Assert.EndsWith("LASER.PRB", ProbeFileNameArm1)
                Assert.False(MainForm.Timer2.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub TheModeChoosesTheTargetAndTheMotionOptions()
        UiThread.Run(
            Sub()
                Restart()
                OpenHost("2018 R2")
                OpenSample()
                ' Checking a radio button raises its change handler, which sets the mode, the
                ' target name and the motion switches together.
                MainForm.RadioButton2.Checked = True
                Assert.Equal(2, GlobalConversionType)
                Assert.Equal(LaserPPNameMode2, MainForm.Text2.Text)
                Assert.True(ConvertMachineMotion)
                Assert.True(ConvertTools)
                Assert.False(CreateNewPointCloud)
                MainForm.RadioButton1.Checked = True
                Assert.Equal(1, GlobalConversionType)
                ' ConvertTools is not asserted after going back to mode 1.
                Assert.False(ConvertMachineMotion)
                Assert.True(CreateNewPointCloud)
            End Sub)
    End Sub

    <Fact>
    Public Sub TheScanTypeEnablesStartOnceTheLaserProgramExists()
        UiThread.Run(
            Sub()
                Restart()
                OpenHost("2018 R2")
                OpenSample()
                ChooseProbe("LASER.PRB")
                ' ChooseScanType also raises DropDownClosed; setting the index alone is not what
                ' the user does.
                ChooseScanType(1)
                Assert.Equal(1, ScanConversionType)
                Assert.False(MainForm.StartConversionCommand.Enabled)
                ' Start stays disabled until the laser program exists, whatever the scan type.
                ' Once it is created, the laser button and Frame1 are locked.
                MainForm.OpenPPLaserCommand.PerformClick()
                Assert.True(MainForm.StartConversionCommand.Enabled)
                Assert.False(MainForm.OpenPPLaserCommand.Enabled)
                Assert.False(MainForm.Frame1.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub TheOptionsSetTheirSwitches()
        UiThread.Run(
            Sub()
                Restart()
                OpenHost("2018 R2")
                OpenSample()
                MainForm.Check6.CheckState = CheckState.Checked
                Assert.True(ConvertFeaturesToEdgePoints)
                MainForm.CheckBox1.Checked = True
                Assert.True(CP2DFeatures)
                ' CP2DFeatures alone leaves CheckBox4 disabled. Only CheckBox2 (StudsPP) enables
                ' it, and clearing CheckBox2 also clears MeasCylAdapt.
                Assert.False(MainForm.CheckBox4.Enabled)
                MainForm.CheckBox2.Checked = True
                Assert.True(StudsPP)
                Assert.True(MainForm.CheckBox4.Enabled)
                MainForm.CheckBox4.Checked = True
                Assert.True(MeasCylAdapt)
                MainForm.CheckBox2.Checked = False
                Assert.False(MeasCylAdapt)
                Assert.False(MainForm.CheckBox4.Enabled)
                MainForm.CheckBox3.Checked = True
                Assert.True(PartialConversion)
            End Sub)
    End Sub

    <Fact>
    Public Sub CreatingTheLaserProgramAppendsTheHeaderInOrder()
        UiThread.Run(
            Sub()
                Restart()
                OpenHost("2018 R2")
                OpenSample()
                ChooseProbe("LASER.PRB")
                ' Creating the program writes the mode 1 file and makes PCDPP2 the host's active
                ' program.
                MainForm.OpenPPLaserCommand.PerformClick()
                Assert.True(File.Exists(LaserPPNameMode1))
                Assert.Same(PCDApp.ActivePartProgram, PCDPP2)
                ' Four leading commands precede the header, so the full list is 4 + 28 = 32
                ' commands.
                Dim expected As New List(Of String) From {"START_ALIGN A1", "MAN_DCC_MODE", "GET_PROBE_DATA", "SET_ACTIVE_TIP T1A0B0"}
                expected.AddRange(Header(1, Mode1Notes))
                Assert.Equal(expected, Listing(PCDPP2.Commands))
                ' Item 2 is the MAN_DCC_MODE set to DCC, item 3 loads the chosen probe, and the
                ' OPTIONPROBE carries scan acceleration 150.
                Assert.Equal("DCC", PCDPP2.Commands.Item(2).GetText(PCDLRN.ENUM_FIELD_TYPES.MODE_TYPE))
                Assert.EndsWith("LASER.PRB", PCDPP2.Commands.Item(3).LoadProbeCommand.FileName)
                Assert.Equal("150", FirstOfType(PCDPP2.Commands, PCDLRN.OBTYPE.OPTIONPROBE).GetText(PCDLRN.ENUM_FIELD_TYPES.SCAN_ACCELERATION))
                ' Mode 1 can no longer be chosen once the laser program exists.
                Assert.False(MainForm.RadioButton1.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub AProbeTipWithACAxisGivesTheCAxisNoteInMode2()
        UiThread.Run(
            Sub()
                Restart()
                OpenHost("2018 R2")
                OpenSample()
                MainForm.RadioButton2.Checked = True
                ' The fixture wrote "T1A0B0C0" as CAXIS.PRB's tip, which makes CAxisPresent true.
                ChooseProbe("CAXIS.PRB")
                ' An empty file already stands at the mode 1 name. The assertions below show that
                ' the mode 2 file is created as well.
                File.WriteAllText(LaserPPNameMode1, "")
                MainForm.OpenPPLaserCommand.PerformClick()
                Assert.True(File.Exists(LaserPPNameMode1))
                Assert.True(CAxisPresent)
                Assert.False(PortableConversion)
                Assert.True(File.Exists(LaserPPNameMode2))
                ' Listing from position 5 skips the four leading commands. The five mode 2 notes,
                ' the C axis note among them, give a 27-line header.
                Assert.Equal(Header(2, {"** Machine motion converted", "** Probe tips converted", "** The C Axis is set to C=0 in all the tip angles",
                                        "** All the new laser autofeatures are directly measured.", "** The new partprogram is ready to DEBUG."}),
                             Listing(PCDPP2.Commands, 5))
            End Sub)
    End Sub

    <Fact>
    Public Sub APortableProbeTipLeavesOutTheSpeedsAndFlyMode()
        UiThread.Run(
            Sub()
                Restart()
                OpenHost("2018 R2")
                OpenSample()
                ' The "TIP1" tip that the fixture wrote for PORTABLE.PRB sets PortableConversion,
                ' giving the 25-line header without the probe options.
                ChooseProbe("PORTABLE.PRB")
                MainForm.OpenPPLaserCommand.PerformClick()
                Assert.True(PortableConversion)
                Assert.False(CAxisPresent)
                Assert.Equal(Header(1, Mode1Notes, portable:=True), Listing(PCDPP2.Commands, 5))
            End Sub)
    End Sub

    <Fact>
    Public Sub PartialConversionCopiesTheSourceUpToConvStartAfterTheTactileProbe()
        UiThread.Run(
            Sub()
                Restart()
                OpenHost("2018 R2")
                OpenSample()
                ChooseProbe("LASER.PRB")
                MainForm.CheckBox3.Checked = True
                MainForm.OpenPPLaserCommand.PerformClick()
                ' Positions 1 to 14: a leading probe load with the tactile file at 3, the source's
                ' commands through LABEL_CMD CONV_START, then the laser probe load at 13.
                Dim expected As New List(Of String) From {"START_ALIGN A1", "MAN_DCC_MODE", "GET_PROBE_DATA", "SET_ACTIVE_TIP T1A0B0",
                    "GET_PROBE_DATA", "SET_ACTIVE_TIP T1A0B0", "SET_COMMENT Sample part: a plane, a circle, a point, a line, a scan and a distance",
                    "LABEL_CMD CLOUD", "CONTACT_PLANE_FEATURE PLN1", "CONTACT_CIRCLE_FEATURE CIR1", "MOVE_POINT", "LABEL_CMD CONV_START",
                    "GET_PROBE_DATA", "SET_ACTIVE_TIP T1A0B0"}
                ' Only the first fourteen commands are compared; the header and converted commands
                ' follow them.
                Assert.Equal(expected, Listing(PCDPP2.Commands).Take(expected.Count))
                Assert.Equal("TACTILE.PRB", PCDPP2.Commands.Item(3).LoadProbeCommand.FileName)
                Assert.EndsWith("LASER.PRB", PCDPP2.Commands.Item(13).LoadProbeCommand.FileName)
                ' PLN1 keeps the three hits it has in the source.
                Assert.Equal("3", PCDPP2.Commands.Item(9).GetText(PCDLRN.ENUM_FIELD_TYPES.N_HITS))
                ' The partial-conversion banner reads "CMS CONVERTER", unlike the full header, and
                ' no OPTIONPROBE is added.
                Assert.Contains("SET_COMMENT ** LASER PARTPROGRAM CREATED BY TACTILE >>> CMS CONVERTER,  V.1.0.0", Listing(PCDPP2.Commands))
                Assert.DoesNotContain("OPTIONPROBE", Listing(PCDPP2.Commands))
            End Sub)
    End Sub

    <Fact>
    Public Sub PartialConversionLeavesTheSourceIterativeAlignmentsAsTheyWere()
        UiThread.Run(
            Sub()
                Restart()
                OpenHost("2018 R2")
                ' A minimal source with iterative alignment A2 set to MEASURE_ALL_FEATURES=YES
                ' between the two labels. Both the copy in PCDPP2 and the source in PCDPP1 must
                ' still read YES.
                OpenSample("UNITS=MM" & vbLf & "START_ALIGN A1" & vbLf & "MAN_DCC_MODE" & vbLf & "ITER_ALIGN A2" & vbLf &
                           "    MEASURE_ALL_FEATURES=YES" & vbLf & "LABEL_CMD CLOUD" & vbLf & "LABEL_CMD CONV_START" & vbLf)
                ChooseProbe("LASER.PRB")
                MainForm.CheckBox3.Checked = True
                MainForm.OpenPPLaserCommand.PerformClick()
                Assert.Equal("YES", PCDPP2.Commands.Item("A2").GetText(PCDLRN.ENUM_FIELD_TYPES.MEASURE_ALL_FEATURES))
                Assert.Equal("YES", PCDPP1.Commands.Item("A2").GetText(PCDLRN.ENUM_FIELD_TYPES.MEASURE_ALL_FEATURES))
            End Sub)
    End Sub
End Class
