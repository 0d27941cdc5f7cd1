' Converts one source command, held in Cmd1, into a replacement command appended to the CMDs2
' command list. It copies the source's ID, nominal and measured geometry and field texts through
' GetPoint/PutPoint and GetText/PutText. CasoRarePoints turns angle, corner and high points and
' notches into generic constructed features. CasoRoundFeatures turns circles, ellipses, spheres,
' cones and cylinders into laser features and fills in laser scan settings. Both work on shared
' module state (Cmd1, Cmd2, CMDs2, InVal, RetVal, X1/Y1/Z1, strPCDMISLanguage), so Cmd1 and CMDs2
' must be set before either is called, and each call overwrites Cmd2; conversions needing
' attention append a line to the conversion log and set WarningsFound.
Imports System
Imports System.Array
Imports System.Collections
Imports Microsoft.Win32
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.VisualBasic
Imports System.Security


Partial Module Procedures

    ''' <summary>
    ''' Writes a five-line documentation banner ahead of the new feature: two "**" lines, a
    ''' description line and two more "**" lines. For a source type other than the four tested
    ''' below, the description comment is still added but gets no text.
    ''' </summary>
    Sub CasoRarePoints()
        For ct1 = 1 To 2
            CMDs2.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
            ' LastCommand is read right after each Add so the property sets apply to the comment
            ' just inserted; reading it later would return whatever was added afterwards.
            Cmd2 = CMDs2.LastCommand
            Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd2.CommentCommand.Comment = "**"
            ' DoEvents lets the host process pending window messages between automation calls,
            ' keeping the UI responsive while many commands are inserted.
            Application.DoEvents()
        Next

        'Add the comment to the point feature about the converstion
        CMDs2.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
        Cmd2 = CMDs2.LastCommand
        Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
        ' The branch picks the wording from the source type and embeds the source ID, tying the
        ' banner to the generic feature added below.
        If Cmd1.Type = PCDLRN.OBTYPE.CONTACT_ANGLE_POINT_FEATURE Then
            Cmd2.CommentCommand.Comment = "** ANGLE POINT  " & Cmd1.ID & "  CONVERTED TO GENERIC POINT FEATURE"
        ElseIf Cmd1.Type = PCDLRN.OBTYPE.CONTACT_CORNER_POINT_FEATURE Then
            Cmd2.CommentCommand.Comment = "** CORNER POINT  " & Cmd1.ID & "  CONVERTED TO GENERIC POINT FEATURE"
        ElseIf Cmd1.Type = PCDLRN.OBTYPE.CONTACT_HIGH_POINT_FEATURE Then
            Cmd2.CommentCommand.Comment = "**  HIGH POINT  " & Cmd1.ID & "  CONVERTED TO GENERIC POINT FEATURE"
        ElseIf Cmd1.Type = PCDLRN.OBTYPE.CONTACT_SLOT_NOTCH_FEATURE Then
            Cmd2.CommentCommand.Comment = "** NOTCH  " & Cmd1.ID & "  CONVERTED TO GENERIC SQUARESLOT "
        End If

        Application.DoEvents()

        For ct1 = 1 To 2
            CMDs2.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
            Cmd2 = CMDs2.LastCommand
            Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd2.CommentCommand.Comment = "**"
            Application.DoEvents()
        Next

        ' The replacement is a generic construction that takes over the source's ID.
        CMDs2.Add(PCDLRN.OBTYPE.GENERIC_CONSTRUCTION, True)
        Cmd2 = CMDs2.LastCommand
        Cmd2.ID = Cmd1.ID
        Application.DoEvents()

        If Cmd1.Type = PCDLRN.OBTYPE.CONTACT_ANGLE_POINT_FEATURE Or Cmd1.Type = PCDLRN.OBTYPE.CONTACT_CORNER_POINT_FEATURE Or Cmd1.Type = PCDLRN.OBTYPE.CONTACT_HIGH_POINT_FEATURE Then
            ' The feature type text must match the host language; with a language other than EN or
            ' ES neither line runs and no type text is written.
            If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("POINT", PCDLRN.ENUM_FIELD_TYPES.GEN_FEAT_TYPE, 0)
            If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("PUNTO", PCDLRN.ENUM_FIELD_TYPES.GEN_FEAT_TYPE, 0)
        ElseIf Cmd1.Type = PCDLRN.OBTYPE.CONTACT_SLOT_NOTCH_FEATURE Then
            If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("SQUARE_SLOT", PCDLRN.ENUM_FIELD_TYPES.GEN_FEAT_TYPE, 0)
            If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("RANURA_CUADRADA", PCDLRN.ENUM_FIELD_TYPES.GEN_FEAT_TYPE, 0)
        End If

        ' X1/Y1/Z1 act as a shared scratch triple: each GetPoint fills them and the next PutPoint
        ' writes them out, so every get/put pair must stay adjacent. The centroid is copied
        ' separately for nominal (THEO) and measured (MEAS) data.
        Cmd1.FeatureCommand.GetPoint(PCDLRN.FPOINT_TYPES.FPOINT_CENTROID, PCDLRN.FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(PCDLRN.FPOINT_TYPES.FPOINT_CENTROID, PCDLRN.FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)

        Cmd1.FeatureCommand.GetPoint(PCDLRN.FPOINT_TYPES.FPOINT_CENTROID, PCDLRN.FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(PCDLRN.FPOINT_TYPES.FPOINT_CENTROID, PCDLRN.FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Application.DoEvents()

        ' Point type 1 is copied the same way as the centroid, nominal first and then measured.
        Cmd1.FeatureCommand.GetPoint(CType(1, PCDLRN.FPOINT_TYPES), PCDLRN.FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(CType(1, PCDLRN.FPOINT_TYPES), PCDLRN.FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)

        Cmd1.FeatureCommand.GetPoint(CType(1, PCDLRN.FPOINT_TYPES), PCDLRN.FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(CType(1, PCDLRN.FPOINT_TYPES), PCDLRN.FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Application.DoEvents()

        'Rotation Vectors
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.SLOTVEC_I, 0)
        ' Each slot vector component is read from the nominal field only and written to both the
        ' nominal and measured fields, so the measured vector equals the nominal one.
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SLOTVEC_I, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.MEAS_SLOTVEC_I, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.SLOTVEC_J, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SLOTVEC_J, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.MEAS_SLOTVEC_J, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.SLOTVEC_K, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SLOTVEC_K, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.MEAS_SLOTVEC_K, 0)
        Application.DoEvents()

        'Align type DEPENDENT
        If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("DEPENDENT", PCDLRN.ENUM_FIELD_TYPES.GEN_ALIGN_TYPE, 0)
        If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("DEPENDIENTE", PCDLRN.ENUM_FIELD_TYPES.GEN_ALIGN_TYPE, 0)

        'Width
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_WIDTH, 0)
        ' The source width becomes the generic feature's diameter; as with the length below, only
        ' the nominal value is read, and it fills both the theo and meas fields.
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEO_DIAM, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.MEAS_DIAM, 0)

        'Length
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_LENGTH, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEO_LENGTH, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.MEAS_LENGTH, 0)
        Application.DoEvents()

        ' File number 100 is opened in append mode and closed again before the method ends, so the
        ' same number can be reopened by the next logging step. Counter is written as the source
        ' line reference.
        FileOpen(100, ConversionLogFileName, OpenMode.Append, OpenAccess.Default, OpenShare.Default)

        If Cmd1.Type = PCDLRN.OBTYPE.CONTACT_ANGLE_POINT_FEATURE Then
            PrintLine(100, "ANGLE POINT feature " & Cmd1.ID & " converted to generic POINT since it is NOT a laser feature. Source PP Line = " & Counter)
        ElseIf Cmd1.Type = PCDLRN.OBTYPE.CONTACT_CORNER_POINT_FEATURE Then
            PrintLine(100, "CORNER POINT feature " & Cmd1.ID & " converted to generic POINT since it is NOT a laser feature. Source PP Line = " & Counter)
        ElseIf Cmd1.Type = PCDLRN.OBTYPE.CONTACT_HIGH_POINT_FEATURE Then
            PrintLine(100, "HIGH POINT feature " & Cmd1.ID & " converted to generic POINT since it is NOT a laser feature. Source PP Line = " & Counter)
        ElseIf Cmd1.Type = PCDLRN.OBTYPE.CONTACT_SLOT_NOTCH_FEATURE Then
            PrintLine(100, "NOTCH feature " & Cmd1.ID & " converted to generic SQUARE SLOT since it is NOT a laser feature. Source PP Line = " & Counter)
        End If

        FileClose(100)
        ' WarningsFound is set even when none of the four branches wrote a log line.
        WarningsFound = True
    End Sub

    ''' <summary>
    ''' Builds a laser feature from a round tactile feature in stages: an optional ellipse banner,
    ''' type mapping, and a copy of the geometry. Fixed laser defaults come next, then clipping and
    ''' scan settings that depend on feature type, size and the automatic-clipping option, and
    ''' finally version-dependent warnings.
    ''' </summary>
    Sub CasoRoundFeatures()

        'Add the comment to the point feature about the converstion.  Do not do it for ELLIPSE features since they are handled differently
        If Cmd1.Type = PCDLRN.OBTYPE.CONTACT_ELLIPSE_FEATURE Then
            Application.DoEvents()

            CMDs2.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
            Cmd3 = CMDs2.LastCommand
            Cmd3.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd3.CommentCommand.Comment = "**"
            Application.DoEvents()

            CMDs2.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
            Cmd3 = CMDs2.LastCommand
            Cmd3.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd3.CommentCommand.Comment = "Ellipse converted to LASER CIRCLE"
            Application.DoEvents()

            CMDs2.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
            Cmd3 = CMDs2.LastCommand
            Cmd3.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd3.CommentCommand.Comment = "**"
            ' Cmd3 is used only for the banner comments and is released after the last one,
            ' leaving Cmd2 for the feature added next.
            Cmd3 = Nothing
            Application.DoEvents()
        End If


        ' Circle and ellipse both become a laser circle, while sphere, cone and cylinder each
        ' become their laser form. Source type is a single value, so at most one of these Ifs adds
        ' a command, and Cmd2 is then taken as the last command in CMDs2.
        If Cmd1.Type = PCDLRN.OBTYPE.CONTACT_CIRCLE_FEATURE Or Cmd1.Type = PCDLRN.OBTYPE.CONTACT_ELLIPSE_FEATURE Then CMDs2.Add(PCDLRN.OBTYPE.LASER_CIRCLE_FEATURE, True)
        If Cmd1.Type = PCDLRN.OBTYPE.CONTACT_SPHERE_FEATURE Then CMDs2.Add(PCDLRN.OBTYPE.LASER_SPHERE_FEATURE, True)
        If Cmd1.Type = PCDLRN.OBTYPE.CONTACT_CONE_FEATURE Then CMDs2.Add(PCDLRN.OBTYPE.LASER_CONE_FEATURE, True)
        If Cmd1.Type = PCDLRN.OBTYPE.CONTACT_CYLINDER_FEATURE Then CMDs2.Add(PCDLRN.OBTYPE.LASER_CYLINDER_FEATURE, True)

        Cmd2 = CMDs2.LastCommand
        Cmd2.ID = Cmd1.ID
        Cmd2.FeatureCommand.AutoPH9 = False

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
        ' The thickness test compares text against "0", so a value written as "0.0" takes the Else
        ' branch and is copied unchanged. On a match, the thickness type is set to none in the
        ' host language and the thickness to 0.
        If Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS, 0) = "0" Then
            If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("ESPESOR_NING", PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
            If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("THICKNESS_NONE", PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)

            RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS, 0)
        Else
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS, 0)
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
        End If
        Application.DoEvents()

        'Position XYZ
        Cmd1.FeatureCommand.GetPoint(PCDLRN.FPOINT_TYPES.FPOINT_CENTROID, PCDLRN.FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(PCDLRN.FPOINT_TYPES.FPOINT_CENTROID, PCDLRN.FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        ' The nominal centroid is written to both THEO and TARG, so the target position starts at
        ' the nominal one; the measured centroid is copied separately below.
        Cmd2.FeatureCommand.PutPoint(PCDLRN.FPOINT_TYPES.FPOINT_CENTROID, PCDLRN.FDATA_DATASET.FDATA_TARG, X1, Y1, Z1)

        Cmd1.FeatureCommand.GetPoint(PCDLRN.FPOINT_TYPES.FPOINT_CENTROID, PCDLRN.FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(PCDLRN.FPOINT_TYPES.FPOINT_CENTROID, PCDLRN.FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Application.DoEvents()

        'Position IJK
        Cmd1.FeatureCommand.GetPoint(CType(1, PCDLRN.FPOINT_TYPES), PCDLRN.FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        ' Point type 1 follows the same pattern: nominal into THEO and TARG, measured into MEAS.
        Cmd2.FeatureCommand.PutPoint(CType(1, PCDLRN.FPOINT_TYPES), PCDLRN.FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(CType(1, PCDLRN.FPOINT_TYPES), PCDLRN.FDATA_DATASET.FDATA_TARG, X1, Y1, Z1)

        Cmd1.FeatureCommand.GetPoint(CType(1, PCDLRN.FPOINT_TYPES), PCDLRN.FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(CType(1, PCDLRN.FPOINT_TYPES), PCDLRN.FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Application.DoEvents()

        'Diameter and Length
        Cmd2.FeatureCommand.TheoDiam = Cmd1.FeatureCommand.TheoDiam
        ' Measured diameter and length are seeded from the source's nominal values, not its
        ' measured ones.
        Cmd2.FeatureCommand.MeasDiam = Cmd1.FeatureCommand.TheoDiam
        Cmd2.FeatureCommand.TheoLength = Cmd1.FeatureCommand.TheoLength
        Cmd2.FeatureCommand.MeasLength = Cmd1.FeatureCommand.TheoLength
        Application.DoEvents()

        'RMEASFEATID XYZ
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDX, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDX, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDY, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDY, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDZ, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDZ, 0)
        Application.DoEvents()

        'Depth
        RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.THEO_DEPTH, 0)

        'Check In/Out
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.INOUT_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.INOUT_TYPE, 0)
        Application.DoEvents()

        RetVal = Cmd2.PutText("3", PCDLRN.ENUM_FIELD_TYPES.LASER_STRIPE_OVERSCAN, 0)

        'Clipping Params
        RetVal = Cmd2.PutText("2.5", PCDLRN.ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING, 0)
        RetVal = Cmd2.PutText("3", PCDLRN.ENUM_FIELD_TYPES.VERTICAL_CLIPPING, 0)
        RetVal = Cmd2.PutText("100", PCDLRN.ENUM_FIELD_TYPES.LASER_CLIP_UP_DIST, 0)
        RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.LASER_CLIP_LOW_DIST, 0)
        RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.LASER_CLIP_LEFT_DIST, 0)
        RetVal = Cmd2.PutText("100", PCDLRN.ENUM_FIELD_TYPES.LASER_CLIP_RIGHT_DIST, 0)
        Application.DoEvents()

        'Sensitivity Mode
        RetVal = Cmd2.PutText("NORMAL", PCDLRN.ENUM_FIELD_TYPES.SENSITIVITY_MODE, 0)

        ' Radius type is switched off in the host language, then clipping is chosen by the new
        ' feature's type.
        If ClippingParametersAuto = True Then  'Clipping Parameters are AUTOMATIC. Code below will only execute when Clipping Params set to Automatic in the conversion window
            'Radius Type OFF
            If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("OFF", PCDLRN.ENUM_FIELD_TYPES.RADIUS_TYPE, 0)
            If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("DES", PCDLRN.ENUM_FIELD_TYPES.RADIUS_TYPE, 0)

            ' For circles and slot types the automatic values equal the defaults already written;
            ' spheres get 3 horizontal and 4 vertical.
            If Cmd2.Type = PCDLRN.OBTYPE.LASER_CIRCLE_FEATURE Or Cmd2.Type = PCDLRN.OBTYPE.LASER_SLOT_FEATURE Or Cmd2.Type = PCDLRN.OBTYPE.LASER_SLOT_SQUARE_FEATURE Then
                RetVal = Cmd2.PutText("2.5", PCDLRN.ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING, 0)
                RetVal = Cmd2.PutText("3", PCDLRN.ENUM_FIELD_TYPES.VERTICAL_CLIPPING, 0)

            ElseIf Cmd2.Type = PCDLRN.OBTYPE.LASER_SPHERE_FEATURE Then
                RetVal = Cmd2.PutText("3", PCDLRN.ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING, 0)
                RetVal = Cmd2.PutText("4", PCDLRN.ENUM_FIELD_TYPES.VERTICAL_CLIPPING, 0)

            ElseIf Cmd2.Type = PCDLRN.OBTYPE.LASER_CONE_FEATURE Or Cmd2.Type = PCDLRN.OBTYPE.LASER_CYLINDER_FEATURE Then
                ' Cones and cylinders clip vertically to three-eighths of the nominal length,
                ' rounded to one decimal. For example, a length of 20 gives 20 * 0.75 / 2 = 7.5.
                ' That same value also replaces the THEO_LENGTH copied earlier.
                If Not Cmd1.FeatureCommand.TheoLength = 0 Then
                    RetVal = Cmd2.PutText(Math.Round(Cmd1.FeatureCommand.TheoLength * 0.75 / 2, 1), PCDLRN.ENUM_FIELD_TYPES.VERTICAL_CLIPPING, 0)
                    RetVal = Cmd2.PutText(Math.Round(Cmd1.FeatureCommand.TheoLength * 0.75 / 2, 1), PCDLRN.ENUM_FIELD_TYPES.THEO_LENGTH, 0)
                Else
                    'LENGTH VALUE = 0 Will look at the Depth Value for the CylCone case
                    InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_ENDING_DEPTH, 0)
                    ' With a zero length, the ending depth is used instead; its text must convert
                    ' with CDbl or an exception is raised. For example, a depth of 12 gives 12 *
                    ' 0.75 / 2 = 4.5.
                    RetVal = Cmd2.PutText(Math.Round(CDbl(InVal) * 0.75 / 2, 1), PCDLRN.ENUM_FIELD_TYPES.VERTICAL_CLIPPING, 0)
                End If
                ' Cones and cylinders then get 8 for horizontal clipping and 6 for overscan,
                ' replacing the 2.5 and 3 written above.
                RetVal = Cmd2.PutText("8", PCDLRN.ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING, 0)
                RetVal = Cmd2.PutText("6", PCDLRN.ENUM_FIELD_TYPES.LASER_STRIPE_OVERSCAN, 0)
            End If

        Else
            'CYLCONE CASE ONLY - Heights and HC when Clipping Parameters are NOT AUTOMATIC. Code below will only execute when Clipping Params set to Non-Automatic in the conversion window
            If Cmd2.Type = PCDLRN.OBTYPE.LASER_CYLINDER_FEATURE Or Cmd2.Type = PCDLRN.OBTYPE.LASER_CONE_FEATURE Then ParametersClippingNotAutoCylCone()

            ' With manual clipping, the settings are delegated by type: cylinders and cones to
            ' ParametersClippingNotAutoCylCone, 2D types to ClippingParametersNotAuto2DFeatures,
            ' while spheres take HCCylinder directly as horizontal clipping.
            If Cmd2.Type = PCDLRN.OBTYPE.LASER_CIRCLE_FEATURE Or Cmd2.Type = PCDLRN.OBTYPE.LASER_SLOT_FEATURE Or Cmd2.Type = PCDLRN.OBTYPE.LASER_SLOT_SQUARE_FEATURE Then ClippingParametersNotAuto2DFeatures()

            If Cmd2.Type = PCDLRN.OBTYPE.LASER_SPHERE_FEATURE Then RetVal = Cmd2.PutText(HCCylinder, PCDLRN.ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING, 0)
        End If

        Application.DoEvents()

        'SCAN MODE
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_ENDING_DEPTH, 0)
        ' Scan mode comes from the new feature's nominal diameter, already copied from the source.
        ' A diameter up to 15 gives 3A, above 15 up to 45 gives 2A, and anything larger gives 1A.
        ' For example, a diameter of 30 gives 2A.
        If Cmd2.FeatureCommand.TheoDiam <= 15 Then
            RetVal = Cmd2.PutText("3A", PCDLRN.ENUM_FIELD_TYPES.SCAN_MODE, 0)
        ElseIf Cmd2.FeatureCommand.TheoDiam > 15 And Cmd2.FeatureCommand.TheoDiam <= 45 Then
            RetVal = Cmd2.PutText("2A", PCDLRN.ENUM_FIELD_TYPES.SCAN_MODE, 0)
        Else
            RetVal = Cmd2.PutText("1A", PCDLRN.ENUM_FIELD_TYPES.SCAN_MODE, 0)
        End If

        'Sensitivity Mode
        RetVal = Cmd2.PutText("NORMAL", PCDLRN.ENUM_FIELD_TYPES.SENSITIVITY_MODE, 0)
        Application.DoEvents()

        'Laser Ref Id Converted
        '#Note:  If pointcloud created and GlobalConversiontype=1, assign pointcloud reference storage id name
        If PointCloudCreated = True And GlobalConversionType = 1 Then
            ' Only when a point cloud has been created and GlobalConversionType is 1 does the
            ' feature get NewPointCloudName as its reference; otherwise REF_ID is not written.
            RetVal = Cmd2.PutText(NewPointCloudName, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 0)
        End If

        'CHECK In/Out TYPE
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.INOUT_TYPE, 0)
        ' In/out type is copied a second time, after the clipping and scan settings have been
        ' written.
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.INOUT_TYPE, 0)
        Application.DoEvents()

        ' For a cylinder on a host version below 10, three documentation comments are appended
        ' after the new feature, naming its ID so its check in/out and measurement type can be
        ' reviewed by hand.
        If Cmd1.Type = PCDLRN.OBTYPE.CONTACT_CYLINDER_FEATURE And PCDMIS_Version(0).dblVersionNumber < 10 Then
            'Add a comment for check in/out type and meas type since it can't be translated correctly
            CMDs2.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
            Cmd3 = CMDs2.LastCommand
            Cmd3.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd3.CommentCommand.Comment = "**"
            Application.DoEvents()

            CMDs2.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
            Cmd3 = CMDs2.LastCommand
            Cmd3.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd3.CommentCommand.Comment = "CHECK IN/OUT TYPE and MEASUREMENT TYPE" & " - " & Cmd2.ID
            CMDs2.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
            Cmd3 = CMDs2.LastCommand
            Cmd3.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd3.CommentCommand.Comment = "**"
            Cmd3 = Nothing
            WarningsFound = True
        End If

        Application.DoEvents()

        If Cmd1.Type = PCDLRN.OBTYPE.CONTACT_ELLIPSE_FEATURE Then
            ' Ellipse conversions are also logged under the source ID, using the same
            ' open-append-close pattern on file number 100.
            FileOpen(100, ConversionLogFileName, OpenMode.Append, OpenAccess.Default, OpenShare.Default)
            PrintLine(100, "WARNING: CMD ID = " & Cmd1.ID & "   TACTILE ELLIPSE CONVERTED TO LASER CIRCLE.")
            FileClose(100)
            WarningsFound = True
        End If

        'Convert Cylinder Stud Type to CYLINDER
        'Convert Measurement Type to CYLINDER
        If PCDMIS_Version(0).dblVersionNumber < 10 And Cmd1.Type = PCDLRN.OBTYPE.CONTACT_CYLINDER_FEATURE Then
            ' The same version and type test as the comment block above: the stud type is set to
            ' cylinder in the host language, and a warning naming Cmd2's ID and type description
            ' is logged.
            If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("CILINDRO", PCDLRN.ENUM_FIELD_TYPES.CYLINDER_STUD_TYPE, 0)  'ERROR WITH SPANISH LANGUAGE HERE
            If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("CYLINDER", PCDLRN.ENUM_FIELD_TYPES.CYLINDER_STUD_TYPE, 0)

            FileOpen(100, ConversionLogFileName, OpenMode.Append, OpenAccess.Default, OpenShare.Default)

            PrintLine(100, "WARNING:  CMD ID =  " & Cmd2.ID & "   " & Cmd2.TypeDescription & "-  Check IN/OUT AND MEASUREMENT TYPE.")
            WarningsFound = True
            FileClose(100)
        End If
    End Sub

End Module
