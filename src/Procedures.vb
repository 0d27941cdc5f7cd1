' Holds the shared state for copying commands from one PCDLRN part program into another, along
' with the procedures that act on it. Public fields carry the automation objects, the source
' command Cmd1, the newly added Cmd2, the target collection CMDs2, and flags and counters that the
' procedures read and set between calls. SearchAllThePartprogramForScans walks PCDPP1's commands,
' records scans in ScanCommand with end-of-measure marks in EndMeasureCommand, and logs each one.
' Each Caso procedure appends one command of Cmd1's type to CMDs2 and copies fields into it, so
' Cmd1 and CMDs2 must be set first. DestroyPCDMISObjects drops the automation references, with the
' application last.
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO

Partial Module Procedures

  ''' <summary>
  ''' Prefix for the method name that VerifyCloudLabel writes to trace output and uses as the
  ''' message box title.
  ''' </summary>
  Private Const ConstClassName As String = "Procedures"

  ''' <summary>
  ''' Bounds 0 to 100 give 101 entries; nothing in this module fills them.
  ''' </summary>
  Public PCDMIS_Version(100) As PCDMIS_Version_EX

  Public Property strPCDMISVersion As String = String.Empty
  Public strPCDMISLanguage As String = ""
  ''' <summary>
  ''' Module-wide loop counter shared by DestroyPCDMISObjects, CasoIterativeAlign and CasoBestFit;
  ''' each overwrites it, so none of them may run inside another's ct1 loop.
  ''' </summary>
  Public ct1 As Long

  Public int1 As Long = 0


  '*******************************************************************
  Public PCDApp As PCDLRN.Application = Nothing
  Public PCDPPs As PCDLRN.PartPrograms = Nothing

  Public PCDPP1 As PCDLRN.PartProgram = Nothing
  Public PCDPP2 As PCDLRN.PartProgram = Nothing
  Public PCDPPDummy As PCDLRN.PartProgram
  Public CMDs1 As PCDLRN.Commands = Nothing
  Public CMDs2 As PCDLRN.Commands = Nothing
  ''' <summary>
  ''' Cmd1 is the source command the Caso procedures read; they set Cmd2 to the command they just
  ''' appended to CMDs2.
  ''' </summary>
  Public Cmd1 As PCDLRN.Command = Nothing
  Public Cmd2 As PCDLRN.Command = Nothing
  Public Cmd3 As PCDLRN.Command = Nothing

  Public LabelPartialCmd As PCDLRN.Command = Nothing
  Public CMD_Start_GRP As PCDLRN.Command = Nothing
  Public CMD_End_GRP As PCDLRN.Command = Nothing

  ''' <summary>
  ''' Declared bounds give 1001 and 10001 slots, and DestroyPCDMISObjects clears exactly indices 0
  ''' through 1000 and 0 through 10000.
  ''' </summary>
  Public CmdMemory(1000) As PCDLRN.Command
  Public ScanCommand(10000) As PCDLRN.Command
  Public CMDCloud As PCDLRN.Command = Nothing

  Public PartProgram1Units As PCDLRN.UNITTYPE = 0
  Public PCD_CW1 As PCDLRN.CadWindow = Nothing
  Public PCD_CW2 As PCDLRN.CadWindow = Nothing

  Public PCD_EW1 As PCDLRN.EditWindow = Nothing
  Public PCD_EW2 As PCDLRN.EditWindow = Nothing

  Public PCD_RW1 As PCDLRN.ReportWindow = Nothing
  Public PCD_RW2 As PCDLRN.ReportWindow = Nothing
  '*******************************************************************


  Public strProbefilesPath As String = ""

  Public strProbeFileName(1000) As String

  Public LaserPPNameMode1 As String = ""
  Public LaserPPNameMode2 As String = ""
  Public SourcePPName As String = ""
  Public DualArmMode As Boolean = False
  Public ConvertMachineMotion As Boolean = False
  Public ConvertTools As Boolean = False
  Public CAxisPresent As Boolean = False
  Public CreateNewPointCloud As Boolean = False
  Public NewPointCloudName As String = ""
  Public PointCloudCreated As Boolean = False
  Public ConvertFeaturesToEdgePoints As Boolean = False
  Public NextFeatureIsMeasPlane As Boolean = False
  Public NextFeatureIsMeasLine As Boolean = False
  Public NextFeatureIsMeasSET As Boolean = False
  Public LastAlignmentID As String = ""
  Public EndMEASFromScan As Boolean = False
  Public IterativeJustCreated As Boolean = False
  Public CommandCounter As Double = 0


  Public StartTime As Date = Nothing
  Public EstimatedTime As Date = Nothing
  Public LastEstimatedTime As Date = Nothing
  Public CurrentTime As Date = Nothing
  Public ClippingParametersAuto As Boolean = False
  Public ScanConversionType As Integer = -1
  Public GlobalConversionType As Integer = 0

  Public ErrorsFound As Boolean = False
  Public WarningsFound As Boolean = False

  Public Counter As Long = 0
  Public TotalCommands As Long = 0
  Public HitCounter As Long = 0

  Public X1 As Double = 0
  Public Y1 As Double = 0
  Public Z1 As Double = 0
  Public InVal As String = ""
  ''' <summary>
  ''' Receives each PutText result. Nothing for a Boolean is False, and every copy overwrites the
  ''' value, so only the last result survives.
  ''' </summary>
  Public RetVal As Boolean = Nothing

  Public InvalMemory As String = ""

  Public dblValue As Double = 0


  Public ConvertingScan As Boolean = False
  Public NextFeatureIsBasicScan As Boolean = False
  Public ThisIsABasicScanAlone As Boolean = False
  Public ScanName As String = ""
  Public ScanThiknessValue As String = ""

  Public ConvertedFeature As Boolean = False
  Public ConversionLogFileName As String = ""

  'ReportVector
  Private ReportVector As PCDLRN.PointData =
      CreateObject("PCDLRN.PointData")

  'COUNTERS
  Public HCSurfacePoints As Double = 0
  Public VCSurfacePoints As Double = 0
  Public HCEdgePoints As Double = 0
  Public VCEdgePoints As Double = 0
  Public SpacerEdgePoints As Double = 0
  Public IndentEdgePoints As Double = 0
  Public HC2DFeatures As Double = 0
  Public VC2DFeatures As Double = 0
  Public CP2DFeatures As Boolean
  Public CPInternal2DFeatures As Double = 0
  Public CPExternal2DFeatures As Double = 0
  Public HCCylinder As Double = 0
  Public VCCylinder As Double = 0
  Public StudsPP As Boolean
  Public CPInternalCylinder As Double = 0
  Public CPExternalCylinder As Double = 0

  ''' <summary>
  ''' Parallel to KeyToOpen by index; DefineKeys fills both from index 1.
  ''' </summary>
  Public KeyToRead(500) As String
  Public KeyToOpen(500) As String

  Public ProbeFilesOK As Boolean = False
  Public ProbeFileArm1_OK As Boolean = False
  Public ProbeFileArm2_OK As Boolean = False
  Public ProbeFileNameArm1 As String = ""
  Public ProbeFileNameArm2 As String = ""
  Public ProbeFileNameArm1_Tactile As String = ""
  Public ProbeFileNameArm2_Tactile As String = ""

  Public LogFileCompleteName As String = ""
  ''' <summary>
  ''' Indexed like ScanCommand by SearchAllThePartprogramForScans: a True entry at n means slot n
  ''' stands for the END_MEASURED_FEATURE after the scan at n-1, not for a scan.
  ''' </summary>
  Public EndMeasureCommand(10000) As Boolean
  Public ScanCommandCounter As Integer = 0
  Public ThereAreScanCommands As Boolean = False
  Public ThisIsTheFirstScanConverted As Boolean = True

  Public Timer2Interval As Boolean = True
  Public Timer3Interval As Boolean = True
  Public Timer4Interval As Boolean = True
  Public PartialConversion As Boolean = False
  Public MeasCylAdapt As Boolean = False
  Public IWantPCDMISVisible As Boolean = True
  Public PortableConversion As Boolean = False


  ''' <summary>
  ''' Releases the automation references by setting them to Nothing in a fixed order: commands and
  ''' command arrays, then windows, then part programs and their collection, and the application
  ''' last. PartProgram1Units is reset to 0 along with them.
  ''' </summary>
  Public Sub DestroyPCDMISObjects()

    CMDs1 = Nothing
    CMDs2 = Nothing
    Cmd1 = Nothing
    Cmd2 = Nothing
    Cmd3 = Nothing
    CMD_Start_GRP = Nothing
    CMD_End_GRP = Nothing
    LabelPartialCmd = Nothing

    For ct1 = 0 To 10000 'total 10000
      ScanCommand(ct1) = Nothing
    Next

    For ct1 = 0 To 1000 'total 1000
      CmdMemory(ct1) = Nothing
    Next

    PartProgram1Units = 0
    PCD_CW1 = Nothing
    PCD_CW2 = Nothing
    PCD_EW1 = Nothing
    PCD_EW2 = Nothing
    PCD_RW1 = Nothing
    PCD_RW2 = Nothing

    PCDPPDummy = Nothing
    PCDPP1 = Nothing
    PCDPP2 = Nothing
    PCDPPs = Nothing
    PCDApp = Nothing

  End Sub

  ''' <summary>
  ''' This fills parallel tables: KeyToRead(i) is a plugin release key, and KeyToOpen(i) is the
  ''' PluginsLocation path under that same key. Index 0 and indices never
  ''' assigned stay Nothing, so readers must skip them.
  ''' </summary>
  Public Sub DefineKeys()

    KeyToRead(1) =
        "SOFTWARE\Wow6432Node\WAI\PC-DMIS\2013 MR1\PLUGINS\Release\32-bit"
    KeyToOpen(1) = KeyToRead(1) & "\PluginsLocation"

    KeyToRead(2) =
        "SOFTWARE\Wow6432Node\WAI\PC-DMIS\2013 MR1\PLUGINS\Release\64-bit"
    KeyToOpen(2) = KeyToRead(2) & "\PluginsLocation"


    KeyToRead(3) =
        "SOFTWARE\Wow6432Node\WAI\PC-DMIS\2014\PLUGINS\Release\32-bit"
    KeyToOpen(3) = KeyToRead(3) & "\PluginsLocation"

    KeyToRead(4) =
        "SOFTWARE\Wow6432Node\WAI\PC-DMIS\2014\PLUGINS\Release\64-bit"
    KeyToOpen(4) = KeyToRead(4) & "\PluginsLocation"

    KeyToRead(5) =
        "SOFTWARE\Wow6432Node\WAI\PC-DMIS\2014.1\PLUGINS\Release\32-bit"
    KeyToOpen(5) = KeyToRead(5) & "\PluginsLocation"

    KeyToRead(6) =
        "SOFTWARE\Wow6432Node\WAI\PC-DMIS\2014.1\PLUGINS\Release\64-bit"
    KeyToOpen(6) = KeyToRead(6) & "\PluginsLocation"

    KeyToRead(7) =
        "SOFTWARE\Wow6432Node\WAI\PC-DMIS\2015.0\PLUGINS\Release\32-bit"
    KeyToOpen(7) = KeyToRead(7) & "\PluginsLocation"

    KeyToRead(8) =
        "SOFTWARE\Wow6432Node\WAI\PC-DMIS\2015.0\PLUGINS\Release\64-bit"
    KeyToOpen(8) = KeyToRead(8) & "\PluginsLocation"

    KeyToRead(9) =
        "SOFTWARE\Wow6432Node\WAI\PC-DMIS\2015.1\PLUGINS\Release\32-bit"
    KeyToOpen(9) = KeyToRead(9) & "\PluginsLocation"

    KeyToRead(10) =
        "SOFTWARE\Wow6432Node\WAI\PC-DMIS\2015.1\PLUGINS\Release\64-bit"
    KeyToOpen(10) = KeyToRead(10) & "\PluginsLocation"


    KeyToRead(11) =
    "SOFTWARE\Wow6432Node\Hexagon\PC-DMIS\2016.0\PLUGINS\Release\32-bit"
    KeyToOpen(11) = KeyToRead(11) & "\PluginsLocation"

    KeyToRead(12) =
    "SOFTWARE\Wow6432Node\Hexagon\PC-DMIS\2016.0\PLUGINS\Release\64-bit"
    KeyToOpen(12) = KeyToRead(12) & "\PluginsLocation"

    KeyToRead(13) =
    "SOFTWARE\Wow6432Node\Hexagon\PC-DMIS\2017 R1\PLUGINS\Release\32-bit"
    KeyToOpen(13) = KeyToRead(13) & "\PluginsLocation"

    KeyToRead(14) =
    "SOFTWARE\Wow6432Node\Hexagon\PC-DMIS\2017 R1\PLUGINS\Release\64-bit"
    KeyToOpen(14) = KeyToRead(14) & "\PluginsLocation"

    KeyToRead(15) =
    "SOFTWARE\Wow6432Node\Hexagon\PC-DMIS\2017 R2\PLUGINS\Release\32-bit"
    KeyToOpen(15) = KeyToRead(15) & "\PluginsLocation"

    KeyToRead(16) =
    "SOFTWARE\Wow6432Node\Hexagon\PC-DMIS\2017 R2\PLUGINS\Release\64-bit"
    KeyToOpen(16) = KeyToRead(16) & "\PluginsLocation"

    ' Index 17 is never assigned, so the tables jump from 16 to 18, and from 18 on only 64-bit
    ' keys are listed.
    KeyToRead(18) =
    "SOFTWARE\Wow6432Node\Hexagon\PC-DMIS\2018 R1\PLUGINS\Release\64-bit"
    KeyToOpen(18) = KeyToRead(18) & "\PluginsLocation"

    KeyToRead(19) =
    "SOFTWARE\Wow6432Node\Hexagon\PC-DMIS\2018 R2\PLUGINS\Release\64-bit"
    KeyToOpen(19) = KeyToRead(19) & "\PluginsLocation"

  End Sub


  ''' <summary>
  ''' Rebuilds the scan table from PCDPP1's command list, which Commands.Item indexes from 1.
  ''' ScanCommandCounter restarts at 0 and is incremented before use, so the first scan lands in
  ''' ScanCommand(1); a scan followed by END_MEASURED_FEATURE takes two slots. Example: a scan at
  ''' command 5 followed by its end-measure, then a scan at command 9 followed by anything else,
  ''' give ScanCommand(1)=command 5, EndMeasureCommand(2)=True, ScanCommand(3)=command 9,
  ''' EndMeasureCommand(4)=False and a counter of 3. ThereAreScanCommands is only set True here,
  ''' never reset.
  ''' </summary>
  Public Sub SearchAllThePartprogramForScans()

    Dim Counter As Integer = 0
    Dim ProgressPercent As Integer = 0


    CMDs1 = PCDPP1.Commands
    ScanCommandCounter = 0

    For Counter = 1 To CMDs1.Count

      If Counter >= 9998 Then
        ReDim Preserve ScanCommand(Counter + 1)
      End If

      ' Lets the form repaint and handle input during a long walk.
      Application.DoEvents()
      If CMDs1.Item(Counter).IsScan = True _
      Or CMDs1.Item(Counter).IsBasicScan = True Then
        ThereAreScanCommands = True
        ScanCommandCounter = ScanCommandCounter + 1
        ScanCommand(ScanCommandCounter) = CMDs1.Item(Counter)

        ' The log is opened in append mode and closed after each line, so file number 100 is free
        ' again before the next scan or the closing marker reuses it.
        FileOpen(100, ConversionLogFileName, OpenMode.Append)
        PrintLine(100, "Found SCAN: " &
        ScanCommand(ScanCommandCounter).ID &
        " - " & ScanCommand(ScanCommandCounter).TypeDescription)
        FileClose(100)

        If CMDs1.Item(Counter + 1) IsNot Nothing Then

          If CMDs1.Item(Counter + 1).Type =
          PCDLRN.OBTYPE.END_MEASURED_FEATURE Then
            ScanCommandCounter = ScanCommandCounter + 1
            EndMeasureCommand(ScanCommandCounter) = True
            Application.DoEvents()

          Else
            ' With no end-measure after the scan, the counter is not advanced, so the False mark
            ' sits in the next slot, which the next scan found will take over.
            EndMeasureCommand(ScanCommandCounter + 1) = False
          End If
        Else
          ' If nothing follows a scan, it is the last command and the search ends here.
          Exit For
        End If

      End If

      ' Percentage of position over TotalCommands, rounded to two places and then to a whole
      ' number: Counter 37 of 120 gives 0.3083, then 0.31, then 31. The result depends on
      ' TotalCommands holding the command count.
      ProgressPercent = Math.Round(Math.Round((Counter / TotalCommands), 2) * 100)
      Form1.ProgressBar1.Value = ProgressPercent
      Form1.ProgressBar1.Refresh()

    Next

    FileOpen(100, ConversionLogFileName, OpenMode.Append)
    ' A lone # line closes the scan list in the log.
    PrintLine(100, "#")
    FileClose(100)

    Form1.ProgressBar1.Value = 0

  End Sub

  ''' <summary>
  ''' Reports through the ByRef flag whether CMDs1 has a command with the ID CLOUD, found with
  ''' Commands.Item; True means it is missing. CMDs1 must already be set, as
  ''' SearchAllThePartprogramForScans does. If the lookup throws, a warning box shows the message
  ''' and the flag keeps the False assigned first.
  ''' </summary>
  Public Sub VerifyCloudLabel(ByRef ErrorCloudLabel As Boolean)

    Dim METHOD_NAME As String =
        String.Format("{0} - {1}", ConstClassName, "VerifyCloudLabel")

    Try
      ErrorCloudLabel = False
      CMDCloud = CMDs1.Item("CLOUD")
      If CMDCloud Is Nothing Then
        ErrorCloudLabel = True
      Else
        ' The found command is only needed for the check, so the module-level reference is dropped
        ' at once.
        CMDCloud = Nothing
      End If
      Trace.WriteLine(String.Format("{0} - ErrorCloudLabel = {1}",
    METHOD_NAME, ErrorCloudLabel))
    Catch ex As Exception
      MessageBox.Show(ex.Message, METHOD_NAME,
          MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Try


  End Sub

  ''' <summary>
  ''' Appends an alignment command of Cmd1's type to CMDs2 and copies the IDs, the two REF_ID
  ''' entries, axis, feature, offset and alignment list from Cmd1. Only a START_ALIGN updates
  ''' LastAlignmentID, using the new command's ID; other alignment types leave it unchanged.
  ''' </summary>
  Public Sub CasoAlignment1()

    ' START ALIGN RPS
    ' START ALIGN
    '   ALIGN/XFORMPROBE
    '   ALIGN/F(Y), TOLERANCE,.0025
    '   ALIGN/LEVEL,ZPLUS,FEAT,IDENTICAL,Y,X
    '   ALIGN/ORIGIN,FEAT,POINT,X,Y,Z
    ' END ALIGN

    CMDs2.Add(Cmd1.Type, True)
    ' LastCommand is read right after Add to get the command just created; every Caso procedure
    ' follows this Add-then-LastCommand order.
    Cmd2 = CMDs2.LastCommand
    Cmd2.AlignmentCommand.ID = Cmd1.AlignmentCommand.ID
    Cmd2.AlignmentCommand.InitID = Cmd1.AlignmentCommand.InitID

    'REFID
    InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.REF_ID, 1)
    RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 1)

    InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.REF_ID, 2)
    RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 2)
    Application.DoEvents()

    Cmd2.AlignmentCommand.AboutAxis = Cmd1.AlignmentCommand.AboutAxis
    Cmd2.AlignmentCommand.AXIS = Cmd1.AlignmentCommand.AXIS
    Cmd2.AlignmentCommand.FeatID = Cmd1.AlignmentCommand.FeatID
    Cmd2.AlignmentCommand.Offset = Cmd1.AlignmentCommand.Offset

    If Cmd1.Type = PCDLRN.OBTYPE.START_ALIGN Then
      LastAlignmentID = Cmd2.ID
    End If

    InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.ALIGN_LIST, 0)
    RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.ALIGN_LIST, 0)

  End Sub

  ''' <summary>
  ''' Copies only the F_OFFSET and AXIS fields at index 0 into the new command.
  ''' </summary>
  Public Sub CasoAlignmentRotateOffset()

    CMDs2.Add(Cmd1.Type, True)
    Cmd2 = CMDs2.LastCommand
    InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_OFFSET, 0)
    RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.F_OFFSET, 0)

    InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.AXIS, 0)
    RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.AXIS, 0)

  End Sub

  ''' <summary>
  ''' Copies a recall-alignment command. With a non-empty external ID, the external ID and file ID
  ''' are copied and LastAlignmentID takes the new command's own ID. With an empty external ID,
  ''' InitID is copied and LastAlignmentID takes that recalled ID instead.
  ''' </summary>
  Public Sub CasoRecallAlign()

    'RECALL/ALIGN, ID3

    CMDs2.Add(Cmd1.Type, True)
    Cmd2 = CMDs2.LastCommand
    If Not Cmd1.AlignmentCommand.ExternalID = "" Then
      Cmd2.AlignmentCommand.ExternalID = Cmd1.AlignmentCommand.ExternalID
      Cmd2.AlignmentCommand.ExternalFileID =
          Cmd1.AlignmentCommand.ExternalFileID
      LastAlignmentID = Cmd2.ID
    Else
      Cmd2.AlignmentCommand.InitID = Cmd1.AlignmentCommand.InitID
      LastAlignmentID = Cmd2.AlignmentCommand.InitID
    End If

  End Sub

  ''' <summary>
  ''' Copies an iterative alignment: tolerance, start and error labels, fixture tolerance, three
  ''' axis entries and the measure-all setting, then the level, rotate and origin reference lists.
  ''' Each list is read from index 1 until GetText returns an empty string or 1000 entries are
  ''' copied. For example, level references at indices 1 and 2 are copied, and the empty index 3
  ''' ends that loop. IterativeJustCreated is left True at the end for other code to read.
  ''' </summary>
  Public Sub CasoIterativeAlign()

    '73 ALIGN/LEVEL,ZPLUS,FEAT,IDENTICAL,PLN_SURF_,PLN_SURF_
    '74 ALIGN/ORIGIN,FEAT,POINT,CIR_1_,PLN_SURF_,PLN_SURF_
    '75 ALIGN/NORMALDIST,0.2 , BF_1 , Y-
    '0 ALIGN/F(N),TOLERANCE,.001,START LABEL,5

    '76 ALIGN/LEVEL,ZPLUS,FEAT,IDENTICAL,PLN_SURF_,PLN_SURF_
    '77 ALIGN/ORIGIN,FEAT,POINT,CIR_1_,PLN_SURF_,PLN_SURF_

    CMDs2.Add(Cmd1.Type, True)
    Cmd2 = CMDs2.LastCommand
    InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_TOLERANCE, 0)
    RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.F_TOLERANCE, 0)

    InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.START_LABEL, 0)
    RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.START_LABEL, 0)

    InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.FIXTURE_TOL, 0)
    RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.FIXTURE_TOL, 0)

    InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.ERROR_LABEL, 0)
    RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.ERROR_LABEL, 0)

    ' AXIS entries are copied at indices 1 to 3 here, whereas CasoAlignmentRotateOffset uses index
    ' 0.
    For ct1 = 1 To 3
      InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.AXIS, ct1)
      RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.AXIS, ct1)
      Application.DoEvents()
    Next


    InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.MEASURE_ALL_FEATURES, 0)
    RetVal =
    Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.MEASURE_ALL_FEATURES, 0)


    For ct1 = 1 To 1000
      InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LEVEL_REF_ID, ct1)
      If InVal = "" Then
        Exit For
      Else
        RetVal =
        Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LEVEL_REF_ID, ct1)
        Application.DoEvents()
      End If

    Next

    For ct1 = 1 To 1000
      InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.ROTATE_REF_ID, ct1)
      If InVal = "" Then
        Exit For
      Else
        RetVal =
        Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.ROTATE_REF_ID, ct1)
        Application.DoEvents()
      End If

    Next

    For ct1 = 1 To 1000
      InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.ORIGIN_REF_ID, ct1)
      If InVal = "" Then
        Exit For
      Else
        RetVal = _
        Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.ORIGIN_REF_ID, ct1)
        Application.DoEvents()
      End If

    Next

    InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.MEASURE_ALL_FEATURES, 0)

    IterativeJustCreated = True

  End Sub

  ''' <summary>
  ''' Copies a best-fit alignment: math type, axis, weights, the three autofit constraints at
  ''' indices 0 to 2, scaling, the three position and three angle offsets at indices 1 to 3, and the
  ''' display and threshold settings, then one row per input feature.
  ''' </summary>
  Public Sub CasoBestFit()


    '1 AUTO FEAT/PLANE
    '2 GOTO/X(7.7801),Y(3.8358),Z(-1.3012)
    '3 PTMEAS/CART,2.7404, 3.3717, -3.179, 0, 0, 0
    '4 PTMEAS/CART,7.5775, 6.3617, -3.224, 0, 0, 0
    '5 PTMEAS/CART,10.257, 1.6861, -3.2028, 0, 0, 0
    '6 ENDMES,/SAVE, NO
    '7 DECL/PLANE,PLN_SURF_,RIGHT,NORMAL,ZPLUS,CART,6.318, 3.7547, -3.1899, 0, 0, 1
    '8 BEST_FIT_SETUP/F(PLN_SURF_)
    '9 F(PLN_SURF_) = BEST_FIT/PLANE,PLN_SURF_
    '10 F(PLN_SURF_) = BEST_FIT/PLANE,TYPE=BEST FIT / PROJECTED,PLN_SURF_,AUTO=YES,CONSTRAIN MAGNITUDE=YES,CONSTRAIN TWIST=YES
    '11 OUTPUT/FA(PLN_SURF_), MATH, CART, IJK

    CMDs2.Add(Cmd1.Type, True)
    Cmd2 = CMDs2.LastCommand
    InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.BF_MATH_TYPE, 0)
    RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.BF_MATH_TYPE, 0)

    InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.AXIS, 0)
    RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.AXIS, 0)

    InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.CREATE_WEIGHTS, 0)
    RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.CREATE_WEIGHTS, 0)

    For ct1 = 0 To 2
      ' DoEvents inside each copy loop keeps the form responsive while the automation calls run.
      Application.DoEvents()
      InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.AUTOFIT_CONSTRAINT, ct1)
      RetVal =
      Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.AUTOFIT_CONSTRAINT, ct1)
    Next

    InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.USE_SCALING, 0)
    RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.USE_SCALING, 0)

    For ct1 = 1 To 3
      Application.DoEvents()
      InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_OFFSET, ct1)
      RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.F_OFFSET, ct1)
    Next

    For ct1 = 1 To 3
      Application.DoEvents()
      InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.ANGLE_OFFSET, ct1)
      RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.ANGLE_OFFSET, ct1)
    Next

    InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.REPIERCE_CAD, 0)
    RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.REPIERCE_CAD, 0)

    InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.SHOW_IDS, 0)
    RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SHOW_IDS, 0)

    Application.DoEvents()
    InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.SHOW_DETAILS, 0)
    RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SHOW_DETAILS, 0)

    InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DEV_THRESHOLD, 0)
    RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DEV_THRESHOLD, 0)

    ' Rows start at index 1 and stop at the first empty REF_ID, so the other fields at that index
    ' are not copied. With two input features, rows 1 and 2 are copied and the empty REF_ID at 3
    ' ends the loop. Each row copies feature type, item used and the X, Y and Z deviations at the
    ' same index.
    For ct1 = 1 To 1000
      Application.DoEvents()
      InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.REF_ID, ct1)
      If InVal = "" Then
        Exit For
      Else
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.REF_ID, ct1)
      End If

      InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.FEAT_TYPE, ct1)
      RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.FEAT_TYPE, ct1)

      InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.ITEM_USED, ct1)
      RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.ITEM_USED, ct1)

      Application.DoEvents()
      InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DEV_X, ct1)
      RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DEV_X, ct1)

      InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DEV_Y, ct1)
      RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DEV_Y, ct1)

      InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DEV_Z, ct1)
      RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DEV_Z, ct1)

    Next

  End Sub


End Module
