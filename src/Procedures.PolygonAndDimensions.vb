' Rebuilds measurement-program commands by reading each field from the source command Cmd1 and
' writing it into a new command appended to CMDs2, through the PCDLRN automation library. Each
' routine follows the same order: Add appends the new command, Cmd2 is then taken from
' LastCommand, and only after that are fields copied with GetText/PutText or GetPoint/PutPoint
' pairs. Cmd1 must already point at the command being converted before any routine is called.
' InVal, RetVal, ct1, X1, Y1 and Z1 are shared scratch state, reused and overwritten by every
' call. The DoEvents calls between groups of copies let the Windows Forms message loop run during
' these long chains of calls.
Option Strict Off
Option Explicit On

Partial Module Procedures


#Region "Fusione 3.7 - FeatureType"

    ''' <summary>
    ''' Always creates a laser polygon feature, whatever Cmd1's type, and gives it Cmd1's ID. It
    ''' copies thickness, centroid and other points, diameter, side count and direction, then writes
    ''' fixed laser scan settings. It chooses the scan mode from the theoretical diameter.
    ''' </summary>
    Public Sub CasoPolygon()
        '......................................................................
        Dim ThicknessNro As String = ""
        '......................................................................
        CMDs2.Add(PCDLRN.OBTYPE.LASER_POLYGON_FEATURE, True)

        ' Cmd2 must be reassigned right after Add, because every following PutText and PutPoint
        ' acts on whatever Cmd2 refers to.
        Cmd2 = CMDs2.LastCommand
        Cmd2.ID = Cmd1.ID

        ' Turns AutoPH9 off on the new feature before any of its fields are filled.
        Cmd2.FeatureCommand.AutoPH9 = False

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
        ThicknessNro = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS, 0)

        ' Only the exact text "0" counts as no thickness; "0.0" or an empty string falls to the
        ' Else branch and is copied as it stands. If strPCDMISLanguage is neither "ES" nor "EN",
        ' no thickness type is written, and only the "0" value is set.
        If ThicknessNro = "0" Then
            If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("ESPESOR_NING", PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
            If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("THICKNESS_NONE", PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)

            RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS, 0)
        Else
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS, 0)

            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
        End If

        System.Windows.Forms.Application.DoEvents()

        ' GetPoint fills X1, Y1 and Z1, which the next PutPoint calls then write. The theoretical
        ' centroid is written to both the theoretical and target datasets, while the measured
        ' centroid goes only to the measured dataset.
        Cmd1.FeatureCommand.GetPoint(PCDLRN.FPOINT_TYPES.FPOINT_CENTROID, PCDLRN.FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(PCDLRN.FPOINT_TYPES.FPOINT_CENTROID, PCDLRN.FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(PCDLRN.FPOINT_TYPES.FPOINT_CENTROID, PCDLRN.FDATA_DATASET.FDATA_TARG, X1, Y1, Z1)

        Cmd1.FeatureCommand.GetPoint(PCDLRN.FPOINT_TYPES.FPOINT_CENTROID, PCDLRN.FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(PCDLRN.FPOINT_TYPES.FPOINT_CENTROID, PCDLRN.FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)

        System.Windows.Forms.Application.DoEvents()

        ' Point type 1 is copied for the theoretical and measured datasets only, with no target
        ' write.
        Cmd1.FeatureCommand.GetPoint(CType(1, PCDLRN.FPOINT_TYPES), PCDLRN.FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(CType(1, PCDLRN.FPOINT_TYPES), PCDLRN.FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)

        Cmd1.FeatureCommand.GetPoint(CType(1, PCDLRN.FPOINT_TYPES), PCDLRN.FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(CType(1, PCDLRN.FPOINT_TYPES), PCDLRN.FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)

        ' Point type 2002 is handled like the centroid: its theoretical values are also written as
        ' the target, and its measured values are copied separately.
        Cmd1.FeatureCommand.GetPoint(CType(2002, PCDLRN.FPOINT_TYPES), PCDLRN.FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(CType(2002, PCDLRN.FPOINT_TYPES), PCDLRN.FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(CType(2002, PCDLRN.FPOINT_TYPES), PCDLRN.FDATA_DATASET.FDATA_TARG, X1, Y1, Z1)

        Cmd1.FeatureCommand.GetPoint(CType(2002, PCDLRN.FPOINT_TYPES), PCDLRN.FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(CType(2002, PCDLRN.FPOINT_TYPES), PCDLRN.FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)

        System.Windows.Forms.Application.DoEvents()

        Cmd2.FeatureCommand.TheoDiam = Cmd1.FeatureCommand.TheoDiam
        Cmd2.FeatureCommand.MeasDiam = Cmd1.FeatureCommand.TheoDiam

        ' Copies the number of sides and then the three direction components as text, so their
        ' formatting is kept as GetText returns it.
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.N_SIDES, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.N_SIDES, 0)

        System.Windows.Forms.Application.DoEvents()

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDX, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDX, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDY, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDY, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDZ, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDZ, 0)

        System.Windows.Forms.Application.DoEvents()

        ' Theoretical depth is forced to zero instead of being copied from Cmd1.
        RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.THEO_DEPTH, 0)

        System.Windows.Forms.Application.DoEvents()

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.INOUT_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.INOUT_TYPE, 0)

        ' Overscan, clipping and the clip distances below are fixed values written on every
        ' conversion and do not depend on Cmd1.
        RetVal = Cmd2.PutText("3", PCDLRN.ENUM_FIELD_TYPES.LASER_STRIPE_OVERSCAN, 0)
        RetVal = Cmd2.PutText("3", PCDLRN.ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING, 0)
        RetVal = Cmd2.PutText("3", PCDLRN.ENUM_FIELD_TYPES.VERTICAL_CLIPPING, 0)

        System.Windows.Forms.Application.DoEvents()

        RetVal = Cmd2.PutText("100", PCDLRN.ENUM_FIELD_TYPES.LASER_CLIP_UP_DIST, 0)
        RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.LASER_CLIP_LOW_DIST, 0)
        RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.LASER_CLIP_LEFT_DIST, 0)
        RetVal = Cmd2.PutText("100", PCDLRN.ENUM_FIELD_TYPES.LASER_CLIP_RIGHT_DIST, 0)

        ' Reads the diameter already written to Cmd2. For example, 10 gives "3A", 15 or 30 gives
        ' "2A", and 45 or more gives "1A", so 15 and 45 each fall into the upper band.
        If Cmd2.FeatureCommand.TheoDiam < 15 Then
            RetVal = Cmd2.PutText("3A", PCDLRN.ENUM_FIELD_TYPES.SCAN_MODE, 0)
        ElseIf Cmd2.FeatureCommand.TheoDiam >= 15 And Cmd2.FeatureCommand.TheoDiam < 45 Then
            RetVal = Cmd2.PutText("2A", PCDLRN.ENUM_FIELD_TYPES.SCAN_MODE, 0)
        Else
            RetVal = Cmd2.PutText("1A", PCDLRN.ENUM_FIELD_TYPES.SCAN_MODE, 0)
        End If

        RetVal = Cmd2.PutText("NORMAL", PCDLRN.ENUM_FIELD_TYPES.SENSITIVITY_MODE, 0)

        System.Windows.Forms.Application.DoEvents()

        ' The feature is pointed at the new point cloud only when a cloud was created and
        ' GlobalConversionType is 1; otherwise REF_ID keeps whatever the new command was given by
        ' default.
        If PointCloudCreated = True And GlobalConversionType = 1 Then
            RetVal = Cmd2.PutText(NewPointCloudName, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 0)
        End If
    End Sub

#End Region

#Region "Fusione 3.8 - DISPLAY_METAFILE"

    ''' <summary>
    ''' Creates a command of Cmd1's own type and copies its comment text and the screen capture
    ''' scale and quality, each at index 0.
    ''' </summary>
    Public Sub CasoDisplayMetafile()
        '......................................................................
        CMDs2.Add(Cmd1.Type, True)

        Cmd2 = CMDs2.LastCommand

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.COMMENT_FIELD, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.COMMENT_FIELD, 0)

        System.Windows.Forms.Application.DoEvents()

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.SCREEN_CAPTURE_SCALE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SCREEN_CAPTURE_SCALE, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.SCREEN_CAPTURE_QUALITY, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SCREEN_CAPTURE_QUALITY, 0)
    End Sub

#End Region

#Region "Fusione 3.4 - PRINT_COMMAND"

    ''' <summary>
    ''' Writes a three-line documentation comment banner, with "**" lines around a spaced title,
    ''' then a copy of the print command. Because Add appends each time, the banner always comes
    ''' before the print command in CMDs2.
    ''' </summary>
    Public Sub CasoPrintCommand()
        System.Windows.Forms.Application.DoEvents()
        '......................................................................
        CMDs2.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
        ' Cmd2 is reset after each Add, so every comment's type and text go to the comment just
        ' added.
        Cmd2 = CMDs2.LastCommand
        Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
        Cmd2.CommentCommand.Comment = "**"

        System.Windows.Forms.Application.DoEvents()
        '......................................................................
        CMDs2.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
        Cmd2 = CMDs2.LastCommand
        Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
        Cmd2.CommentCommand.Comment = "            P  R  I N  T       C  O  M  M  A  N  D"

        System.Windows.Forms.Application.DoEvents()
        '......................................................................
        CMDs2.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
        Cmd2 = CMDs2.LastCommand
        Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
        Cmd2.CommentCommand.Comment = "**"

        System.Windows.Forms.Application.DoEvents()
        '......................................................................
        CMDs2.Add(Cmd1.Type, True)

        ' From here on, Cmd2 is the copy of the print command itself, and the remaining fields
        ' come from Cmd1.
        Cmd2 = CMDs2.LastCommand

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.PRINT_TO_FILE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.PRINT_TO_FILE, 0)

        '......................................................................
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.FILE_NAME, 2)
        ' The file name is read and written at index 2, unlike the other fields here, which use
        ' index 0; both sides use the same index, so the value lands in the matching slot.
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.FILE_NAME, 2)
        '......................................................................
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.INDEX_START, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.INDEX_START, 0)
        '......................................................................

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.FILE_COMMAND_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.FILE_COMMAND_TYPE, 0)

        System.Windows.Forms.Application.DoEvents()

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.PRINT_TO_PRINTER, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.PRINT_TO_PRINTER, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.PRINT_DELETE_RUNS, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.PRINT_DELETE_RUNS, 0)

        System.Windows.Forms.Application.DoEvents()

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.OUTPUT_DMIS_REPORT, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.OUTPUT_DMIS_REPORT, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.OVERWRITE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.OVERWRITE, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.OUTPUT_FEATURE_NOMS, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.OUTPUT_FEATURE_NOMS, 0)

        System.Windows.Forms.Application.DoEvents()

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.OUTPUT_FEAT_W_DIMENS, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.OUTPUT_FEAT_W_DIMENS, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.MODE_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.MODE_TYPE, 0)
    End Sub

#End Region

#Region "Fusione 3.8 - DIMENSION_TRUE_START_POSITION"

    ''' <summary>
    ''' Copies a dimension command of Cmd1's type, including its list of references, analysis and
    ''' output settings and half angle. The fit, centerline deviation and radius type are added only
    ''' for the true start position type.
    ''' </summary>
    Public Sub CasoDimensionStart()
        '......................................................................
        CMDs2.Add(Cmd1.Type, True)

        Cmd2 = CMDs2.LastCommand
        Cmd2.ID = Cmd1.ID

        ' InvalMemory holds the previous reference so the loop can spot a repeat. It is cleared
        ' first so that the first read, at index 1, is never taken for one.
        InvalMemory = ""
        ct1 = 1
        Do While True
            System.Windows.Forms.Application.DoEvents()

            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.REF_ID, ct1)

            ' The loop stops on an empty reference or on one equal to the previous one. For
            ' example, reads of "A", "B", "B" copy A and B, then stop at the third read. Two
            ' identical consecutive references therefore end the copy early.
            If InVal = "" Or InVal = InvalMemory Then
                Exit Do
            End If

            InvalMemory = InVal

            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.REF_ID, ct1)

            ct1 += 1

            ' The cap bounds the loop if the source never returns an empty or repeated value. At
            ' most 1000 references, indices 1 to 1000, are copied.
            If ct1 > 1000 Then Exit Do
        Loop

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.GRAPH_ANALYSIS, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.GRAPH_ANALYSIS, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.TEXT_ANALYSIS, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.TEXT_ANALYSIS, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.ARROW_MULTIPLIER, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.ARROW_MULTIPLIER, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.OUTPUT_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.OUTPUT_TYPE, 0)

        System.Windows.Forms.Application.DoEvents()

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DIM_HALF_ANGLE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DIM_HALF_ANGLE, 0)

        ' This routine can be called for other dimension types, since it adds Cmd1.Type; these
        ' three fields are copied only when the source is a true start position.
        If Cmd1.Type = PCDLRN.OBTYPE.DIMENSION_TRUE_START_POSITION Then
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.FIT, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.FIT, 0)

            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DEV_PERPEN_CENTERLINE, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DEV_PERPEN_CENTERLINE, 0)

            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.RADIUS_TYPE, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.RADIUS_TYPE, 0)
        End If
    End Sub

#End Region

#Region "Fusione 3.8 - DIMENSION_GENERAL_DIMENSION"

    ''' <summary>
    ''' Copies a general dimension of Cmd1's type. It copies the references and modifiers, then
    ''' units, analysis, length, angle, output, nominal, tolerances and deviation angle, each at
    ''' index 0.
    ''' </summary>
    Public Sub CasoGeneralDimensions()
        '......................................................................
        CMDs2.Add(Cmd1.Type, True)

        Cmd2 = CMDs2.LastCommand
        Cmd2.ID = Cmd1.ID

        ' All five reference slots, indices 0 to 4, are copied, even when a slot is empty.
        For ct1 = 0 To 4
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.REF_ID, ct1)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.REF_ID, ct1)

            System.Windows.Forms.Application.DoEvents()
        Next

        ' Modifiers are copied only until the first empty one, so a gap hides any modifier after
        ' it.
        For ct1 = 0 To 4
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.TP_MODIFIER, ct1)

            If InVal = "" Then Exit For

            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.TP_MODIFIER, ct1)
        Next

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.UNIT_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.UNIT_TYPE, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.GRAPH_ANALYSIS, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.GRAPH_ANALYSIS, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.TEXT_ANALYSIS, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.TEXT_ANALYSIS, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.ARROW_MULTIPLIER, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.ARROW_MULTIPLIER, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DIM_LENGTH, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DIM_LENGTH, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.ANGULARITY_NOM_ANGLE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.ANGULARITY_NOM_ANGLE, 0)

        System.Windows.Forms.Application.DoEvents()

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.ARROW_DENSITY, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.ARROW_DENSITY, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.OUTPUT_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.OUTPUT_TYPE, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.NOMINAL, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.NOMINAL, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_PLUS_TOL, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.F_PLUS_TOL, 0)

        System.Windows.Forms.Application.DoEvents()

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_MINUS_TOL, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.F_MINUS_TOL, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DEVIATION_ANGLE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DEVIATION_ANGLE, 0)
    End Sub

#End Region

#Region "Fusione 3.8 - DIMENSION_DISTANCES"

    ''' <summary>
    ''' Copies a distance dimension of Cmd1's type. It copies reference slots 0 to 4, as in the
    ''' general dimension, then the perpendicular/parallel and radius types, the nominal, the
    ''' tolerances and the math type.
    ''' </summary>
    Public Sub CasoDistances()
        '......................................................................
        CMDs2.Add(Cmd1.Type, True)

        Cmd2 = CMDs2.LastCommand
        Cmd2.ID = Cmd1.ID

        ' Every slot from 0 to 4 is written whether or not it holds a reference.
        For ct1 = 0 To 4
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.REF_ID, ct1)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.REF_ID, ct1)

            System.Windows.Forms.Application.DoEvents()
        Next

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.PERP_PARALLEL_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.PERP_PARALLEL_TYPE, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.RADIUS_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.RADIUS_TYPE, 0)

        System.Windows.Forms.Application.DoEvents()

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.NOMINAL, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.NOMINAL, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_PLUS_TOL, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.F_PLUS_TOL, 0)

        System.Windows.Forms.Application.DoEvents()

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_MINUS_TOL, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.F_MINUS_TOL, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.BF_MATH_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.BF_MATH_TYPE, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.RADIUS_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.RADIUS_TYPE, 0)
    End Sub

#End Region

#Region "Fusione 3.8 - DIMENSION_PROFILE"

    ''' <summary>
    ''' Copies a profile dimension of Cmd1's type, with a single reference at index 0 and its form,
    ''' column, best-fit, work plane and tolerance settings.
    ''' </summary>
    Public Sub CasoDimensionProfile()
        '......................................................................
        CMDs2.Add(Cmd1.Type, True)

        Cmd2 = CMDs2.LastCommand
        Cmd2.ID = Cmd1.ID

        System.Windows.Forms.Application.DoEvents()

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.REF_ID, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.PROFILE_FORM_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.PROFILE_FORM_TYPE, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.COL132_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.COL132_TYPE, 0)

        System.Windows.Forms.Application.DoEvents()

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.THEOBF_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEOBF_TYPE, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.WORK_PLANE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.WORK_PLANE, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_PLUS_TOL, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.F_PLUS_TOL, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_MINUS_TOL, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.F_MINUS_TOL, 0)
    End Sub

#End Region

#Region "Fusione 3.8 - POINT_CLOUD_OPERATOR"

    ''' <summary>
    ''' Copies a point cloud operator of Cmd1's type. It copies the operator type first, then its
    ''' references, then the boolean type and the maximum deviation.
    ''' </summary>
    Public Sub CasoPointcloudOperator()
        '......................................................................
        CMDs2.Add(Cmd1.Type, True)

        Cmd2 = CMDs2.LastCommand
        Cmd2.ID = Cmd1.ID

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.OPERTYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.OPERTYPE, 0)

        System.Windows.Forms.Application.DoEvents()

        ' References are read from index 1 upward and stop at the first empty one, up to 1000.
        ' Unlike the start-position loop, a repeated value does not end the copy.
        For ct1 = 1 To 1000
            System.Windows.Forms.Application.DoEvents()

            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.REF_ID, ct1)

            If InVal = "" Then Exit For

            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.REF_ID, ct1)
        Next

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.COP_BOOLEANTYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.COP_BOOLEANTYPE, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DEV_MAX, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DEV_MAX, 0)
    End Sub

#End Region

End Module
