Imports LaserConverter
Imports PCDLRN

''' <summary>The conversion's procedures, on a tactile program read by the host stand-in.</summary>
<Collection("Host")>
Public Class ConversionTests
    ''' <summary>
    ''' xUnit supplies the host fixture through this parameter and it is not kept; the Collection
    ''' attribute runs these tests one after another, which they need because StartAt and the
    ''' conversion procedures work on shared state such as CMDs1, CMDs2, Cmd1 and Cmd2, none of
    ''' which this class declares.
    ''' </summary>
    Public Sub New(fixture As HostFixture)
    End Sub

    ''' <summary>
    ''' Opens the host and the program, creates the laser program and sets up as the Start
    ''' button's handler does before its loop; Cmd1 is the source command of that ID or position.
    ''' </summary>
    Private Shared Sub StartAt(command As Object, Optional programText As String = Nothing)
        Restart()
        OpenHost("2018 R2")
        OpenSample(programText)
        ChooseProbe("LASER.PRB")
        MainForm.OpenPPLaserCommand.PerformClick()
        CMDs1 = PCDPP1.Commands
        CMDs2 = PCDPP2.Commands
        CMDs2.InsertionPointAfter(CMDs2.LastCommand)
        ' Item takes either a case-insensitive ID or a 1-based position and gives Nothing when
        ' neither matches, so a wrong ID here shows up later as a null Cmd1.
        Cmd1 = CMDs1.Item(command)
    End Sub

    <Fact>
    Public Sub FeaturesBecomeLaserFeaturesWithTheSourceValues()
        UiThread.Run(
            Sub()
                StartAt("PNT1")
                CasoPoints()
                Assert.True(SameCommand(Cmd2, CMDs2.LastCommand))
                ' Listing from position Count yields just the last command, written as its type
                ' and ID.
                Assert.Equal({"LASER_SURFACE_POINT_FEATURE PNT1"}, Listing(CMDs2, CMDs2.Count))
                Dim x, y, z As Double
                Cmd2.FeatureCommand.GetPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_TARG, x, y, z)
                Assert.Equal({20.0, 80.0, 0.0}, {x, y, z})
                Cmd2.FeatureCommand.GetPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_MEAS, x, y, z)
                Assert.Equal(0.02, z)
                Assert.Equal("THICKNESS_NONE", Cmd2.GetText(ENUM_FIELD_TYPES.THICKNESS_TYPE))
                Assert.Equal("2", Cmd2.GetText(ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING))

                ' The circle is converted in the same session after the point, so this listing
                ' checks that it in turn becomes the last command.
                Cmd1 = CMDs1.Item("CIR1")
                CasoRoundFeatures()
                Assert.Equal({"LASER_CIRCLE_FEATURE CIR1"}, Listing(CMDs2, CMDs2.Count))
                Assert.Equal(20, Cmd2.FeatureCommand.TheoDiam)
                Assert.Equal("2A", Cmd2.GetText(ENUM_FIELD_TYPES.SCAN_MODE))
                Assert.Equal("IN", Cmd2.GetText(ENUM_FIELD_TYPES.INOUT_TYPE))
            End Sub)
    End Sub

    <Fact>
    Public Sub ConesAndCylindersTakeTheirAngleAndVerticalClippingFromTheirSize()
        UiThread.Run(
            Sub()
                ' The cone's diameters 20 and 40 over length 10 give radii that differ by 10
                ' across 10, so the half-angle is 45° and the full angle 90°, which the assertion
                ' expects to six decimal places; the cylinder is given only a length of 40.
                StartAt("CON1", "UNITS=MM" & vbLf & "START_ALIGN A1" & vbLf & "LABEL_CMD CLOUD" & vbLf &
                                "MEASURED_CONE CON1" & vbLf & "    THEO_DIAM#1=20" & vbLf & "    THEO_DIAM#2=40" & vbLf & "    THEO_LENGTH=10" & vbLf &
                                "CONTACT_CYLINDER_FEATURE CYL1" & vbLf & "    THEO_LENGTH=40" & vbLf)
                CasoRoundFeaturesFromMeasured()
                Assert.Equal(90, CDbl(Cmd2.GetText(ENUM_FIELD_TYPES.THEO_ANGLE)), 6)
                Cmd1 = CMDs1.Item("CYL1")
                CasoRoundFeatures()
                Assert.Equal("15", Cmd2.GetText(ENUM_FIELD_TYPES.VERTICAL_CLIPPING))
                Assert.Equal("8", Cmd2.GetText(ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING))
            End Sub)
    End Sub

    <Fact>
    Public Sub CommandsCopiedFieldByFieldKeepEveryIndexedValue()
        UiThread.Run(
            Sub()
                StartAt("TC1", "UNITS=MM" & vbLf & "START_ALIGN A1" & vbLf & "LABEL_CMD CLOUD" & vbLf &
                               "TEMP_COMP TC1" & vbLf & "    TEMPP=2" & vbLf &
                               "97 DMIS1" & vbLf & "    FIELD_WIDTH=8" & vbLf & "    DIGIT_COUNT=3" & vbLf & "    FIELD_WIDTH#1=10" & vbLf & "    DIGIT_COUNT#1=5" & vbLf &
                               "POINTCLOUD COP1" & vbLf & "    REF_ID#1=CLD1" & vbLf & "    REF_ID#2=CLD2" & vbLf)
                CasoThermalComp()
                Assert.Equal("2", Cmd2.GetText(ENUM_FIELD_TYPES.TEMPP))
                Cmd1 = CMDs1.Item("DMIS1")
                CasoDMISFile()
                ' Index 0 holds 3 and index 1 holds 5, matching DIGIT_COUNT=3 and DIGIT_COUNT#1=5
                ' in the source.
                Assert.Equal({"3", "5"}, {Cmd2.GetText(ENUM_FIELD_TYPES.DIGIT_COUNT), Cmd2.GetText(ENUM_FIELD_TYPES.DIGIT_COUNT, 1)})
                Cmd1 = CMDs1.Item("COP1")
                CasoPointcloudOperator()
                Assert.Equal({"CLD1", "CLD2"}, {Cmd2.GetText(ENUM_FIELD_TYPES.REF_ID, 1), Cmd2.GetText(ENUM_FIELD_TYPES.REF_ID, 2)})
            End Sub)
    End Sub

    <Fact>
    Public Sub CommentsKeepTheirTypeAndText()
        UiThread.Run(
            Sub()
                ' Position 5 of the sample program is expected to be a documentation comment with
                ' the text asserted below.
                StartAt(5)
                CasoComments()
                Assert.True(SameCommand(Cmd2, CMDs2.LastCommand))
                Assert.Equal(OBTYPE.SET_COMMENT, Cmd2.Type)
                Assert.Equal(ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION, Cmd2.CommentCommand.CommentType)
                Assert.Equal("Sample part: a plane, a circle, a point, a line, a scan and a distance", Cmd2.CommentCommand.Comment)
            End Sub)
    End Sub

    <Fact>
    Public Sub CommandsWithoutNamedValuesAreCopiedWholeAfterTheLastCommand()
        UiThread.Run(
            Sub()
                StartAt("LIN1")
                Dim count = CMDs2.Count
                ' The insertion point is moved to just after the first command, yet the copy is
                ' still expected as the last command, with the count one higher than before.
                CMDs2.InsertionPointAfter(CMDs2.Item(1))
                CasoCopyPaste_1()
                Assert.Equal(count + 1, CMDs2.Count)
                Assert.True(SameCommand(Cmd2, CMDs2.LastCommand))
                Assert.Equal("CONST_BF_LINE LIN1", Listing(CMDs2, CMDs2.Count).Single())
                Assert.Equal("PNT1", Cmd2.GetText(ENUM_FIELD_TYPES.REF_ID, 2))
                ' The copy must be a new command in the laser program, not the source command
                ' itself.
                Assert.False(SameCommand(Cmd1, Cmd2))
            End Sub)
    End Sub

    <Fact>
    Public Sub TheLaserCommandTakesTheArmOfTheSourceCommand()
        UiThread.Run(
            Sub()
                ' With START_ALIGN and LABEL_CMD first, positions 3 to 6 are the four comments:
                ' ARM=BOTH, ARM=SLAVE, no ARM value and ARM=NONE.
                StartAt(3, "UNITS=MM" & vbLf & "START_ALIGN A1" & vbLf & "LABEL_CMD CLOUD" & vbLf &
                           "SET_COMMENT" & vbLf & "    ARM=BOTH" & vbLf & "SET_COMMENT" & vbLf & "    ARM=SLAVE" & vbLf &
                           "SET_COMMENT" & vbLf & "SET_COMMENT" & vbLf & "    ARM=NONE" & vbLf)
                ' A source without ARM is expected to give MASTER, and ARM=NONE to give BOTH.
                For Each source In {(3, "BOTH"), (4, "SLAVE"), (5, "MASTER"), (6, "BOTH")}
                    Cmd1 = CMDs1.Item(source.Item1)
                    Cmd2 = CMDs2.Add(OBTYPE.SET_COMMENT, True)
                    ' Each new command is first put on the slave arm, and the one for the SLAVE
                    ' case on the master arm, so every expected arm differs from the starting one
                    ' and SetMasterOrSlave must change it for the test to pass.
                    Cmd2.SetSlaveArm()
                    If source.Item2 = "SLAVE" Then Cmd2.SetMasterArm()
                    SetMasterOrSlave()
                    Assert.Equal(source.Item2, If(Cmd2.BothArms, "BOTH", If(Cmd2.SlaveArm, "SLAVE", "MASTER")))
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub PointsOfAScanAreNumberedAcrossItsBasicScansAndMovesStayBetweenThem()
        ' hits(n) writes THEO_X#1=1 through THEO_X#n=n, so each hit's THEO_X equals its index
        ' within its basic scan.
        Dim hits = Function(count As Integer) String.Concat(Enumerable.Range(1, count).Select(Function(i) $"    THEO_X#{i}={i}{vbLf}"))
        UiThread.Run(
            Sub()
                ' Positions: 3 is the DCC scan S1; 4, 6 and 8 are basic scans of 3, 2 and 1 hits;
                ' 5 and 7 are the moves; 9 ends the feature.
                StartAt(4, "UNITS=MM" & vbLf & "START_ALIGN A1" & vbLf & "LABEL_CMD CLOUD" & vbLf &
                           "DCCSCAN_OBJECT S1" & vbLf & "BASIC_SCAN_OBJECT" & vbLf & "    N_HITS=3" & vbLf & hits(3) &
                           "MOVE_POINT" & vbLf & "    XYZ=1,2,3" & vbLf & "BASIC_SCAN_OBJECT" & vbLf & "    N_HITS=2" & vbLf & hits(2) &
                           "MOVE_ROTAB" & vbLf & "    ANGLE_OFFSET=90" & vbLf & "BASIC_SCAN_OBJECT" & vbLf & "    N_HITS=1" & vbLf & hits(1) &
                           "END_MEASURED_FEATURE" & vbLf)
                ' first is the position the conversion's first new command takes, since everything
                ' before it already exists.
                Dim first = CMDs2.Count + 1
                ConvertMachineMotion = True
                ScanConversionType = 1
                ConvertingScan = True
                ScanName = "S1"
                ScanThiknessValue = "0"
                Cmd1 = CMDs1.Item(4)
                int1 = 4
                CasoMeasuredPlaneLineSet()
                CMDs2.InsertionPointAfter(CMDs2.LastCommand)
                ' Add moves the insertion point to this comment, so the expected listing, with
                ' every point before CONST_SET and the comment last, shows that the points are not
                ' placed at the insertion point.
                CMDs2.Add(OBTYPE.SET_COMMENT, True)
                CreateAllThePointsOfBasicScans()
                Assert.Equal({"EW_GROUP_START S1_GRP", "LASER_SURFACE_POINT_FEATURE PNT_1_S1", "LASER_SURFACE_POINT_FEATURE PNT_2_S1",
                              "LASER_SURFACE_POINT_FEATURE PNT_3_S1", "MOVE_POINT", "LASER_SURFACE_POINT_FEATURE PNT_4_S1",
                              "LASER_SURFACE_POINT_FEATURE PNT_5_S1", "MOVE_ROTAB", "LASER_SURFACE_POINT_FEATURE PNT_6_S1",
                              "EW_GROUP_END", "CONST_SET S1", "SET_COMMENT"}, Listing(CMDs2, first))
                ' PNT_5_S1 is the second hit of the second basic scan (3 + 2 = 5), so its THEO_X
                ' is 2.
                Assert.Equal("2", CMDs2.Item("PNT_5_S1").GetText(ENUM_FIELD_TYPES.THEO_X))
                ' first + 4 is the MOVE_POINT after the three points of the first basic scan; its
                ' XYZ of 1,2,3 gives Z = 3.
                Assert.Equal(3, CMDs2.Item(first + 4).MoveCommand.XYZ.Z)
                ' first + 7 is the MOVE_ROTAB after points 4 and 5.
                Assert.Equal("90", CMDs2.Item(first + 7).GetText(ENUM_FIELD_TYPES.ANGLE_OFFSET))
                ' The points total 6 (3 + 2 + 1), and Cmd2 is expected to reference the last of
                ' them at index 6.
                Assert.Equal("PNT_6_S1", Cmd2.GetText(ENUM_FIELD_TYPES.REF_ID, 6))
                ' int1 and Cmd1 are expected to end on position 8, the last basic scan, not on the
                ' END_MEASURED_FEATURE at 9.
                Assert.Equal(8, int1)
                Assert.True(SameCommand(CMDs1.Item(8), Cmd1))
            End Sub)
    End Sub
End Class
