' Converts measured features from a source part program into laser features, best-fit
' constructions or generic points in a target command list. It works through shared module state:
' Cmd1 is the source command being converted, Cmds2 is the target list, and Cmd2/Cmd3 hold the
' commands just added to it. CasoMeasuredPlaneLineSet opens a group, saves the source in
' CmdMemory(0) and raises a NextFeatureIs flag. CasoEndMeasure must run later: it reads that flag,
' builds the plane, line or set from CmdMemory(1) through CmdMemory(HitCounter), and collapses the
' group. Keyword text follows strPCDMISLanguage ("ES" or "EN"), and every warning is appended to
' the conversion log and sets WarningsFound.
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Collections
Imports System.Math
Imports PcdLrn
Imports System.Drawing

Partial Module Procedures




    ''' <summary>
    ''' Replaces the measured round feature in Cmd1 with a laser feature in Cmds2. It copies the
    ''' geometry, sets the thickness, measurement type and clipping fields, and picks a scan mode
    ''' from the feature's size.
    ''' </summary>
    Sub CasoRoundFeaturesFromMeasured()


        ' Each measured type maps to one laser type, and Cmd1.Type has only one value, so at most
        ' one of these six Adds runs.
        If Cmd1.Type = OBTYPE.MEASURED_CIRCLE Then CMDs2.Add(OBTYPE.LASER_CIRCLE_FEATURE, True)
        If Cmd1.Type = OBTYPE.MEASURED_SPHERE Then CMDs2.Add(OBTYPE.LASER_SPHERE_FEATURE, True)
        If Cmd1.Type = OBTYPE.MEASURED_CONE Then CMDs2.Add(OBTYPE.LASER_CONE_FEATURE, True)
        If Cmd1.Type = OBTYPE.MEASURED_CYLINDER Then CMDs2.Add(OBTYPE.LASER_CYLINDER_FEATURE, True)
        If Cmd1.Type = OBTYPE.MEASURED_ROUND_SLOT Then CMDs2.Add(OBTYPE.LASER_SLOT_FEATURE, True)
        If Cmd1.Type = OBTYPE.MEASURED_SQUARE_SLOT Then CMDs2.Add(OBTYPE.LASER_SLOT_SQUARE_FEATURE, True)


        Cmd2 = Cmds2.LastCommand
        ' The new laser feature takes the source ID, so the converted program keeps the same
        ' feature names.
        Cmd2.ID = Cmd1.ID

        ' If the language is neither "ES" nor "EN", no thickness type is written and the field
        ' keeps its default.
        If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("ESPESOR_NING", ENUM_FIELD_TYPES.THICKNESS_TYPE)
        If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("THICKNESS_NONE", ENUM_FIELD_TYPES.THICKNESS_TYPE)

        RetVal = Cmd2.PutText("0", ENUM_FIELD_TYPES.F_THICKNESS)
        ' DoEvents lets the host process pending messages between batches of automation calls
        ' during a long conversion.
        System.Windows.Forms.Application.DoEvents()


        'Position of  the point
        Cmd1.FeatureCommand.getPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        ' getPoint fills X1, Y1 and Z1, which are reused as buffers for every point. The
        ' theoretical centroid goes into both the theoretical and the target sets, so the target
        ' starts at nominal; the measured centroid is copied separately.
        Cmd2.FeatureCommand.putPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.putPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_TARG, X1, Y1, Z1)

        Cmd1.FeatureCommand.getPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Cmd2.FeatureCommand.putPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)

        System.Windows.Forms.Application.DoEvents()

        ' Slot vectors
        Cmd1.FeatureCommand.getPoint(CType(1, FPOINT_TYPES), FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        ' Point type 1 follows the same pattern: theoretical into theoretical and target, measured
        ' into measured.
        Cmd2.FeatureCommand.putPoint(CType(1, FPOINT_TYPES), FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.putPoint(CType(1, FPOINT_TYPES), FDATA_DATASET.FDATA_TARG, X1, Y1, Z1)

        Cmd1.FeatureCommand.getPoint(CType(1, FPOINT_TYPES), FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Cmd2.FeatureCommand.putPoint(CType(1, FPOINT_TYPES), FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)

        Cmd2.FeatureCommand.TheoDiam = Cmd1.FeatureCommand.TheoDiam
        ' The measured diameter receives the theoretical value, not Cmd1's measured diameter, so
        ' the new feature starts at nominal size.
        Cmd2.FeatureCommand.MeasDiam = Cmd1.FeatureCommand.TheoDiam

        ' Cones get zero length, and so do cylinders when StudsPP is off. A cylinder with StudsPP
        ' on falls to the Else branch and keeps its length. A zero length here also steers the
        ' scan-mode choice further down toward the diameter branch.
        If Cmd1.Type = OBTYPE.MEASURED_CONE Or (Cmd1.Type = OBTYPE.MEASURED_CYLINDER And Not StudsPP) Then


            Cmd2.FeatureCommand.TheoLength = 0
            Cmd2.FeatureCommand.MeasLength = 0

        Else

            Cmd2.FeatureCommand.TheoLength = Cmd1.FeatureCommand.TheoLength
            Cmd2.FeatureCommand.MeasLength = Cmd1.FeatureCommand.TheoLength

        End If

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_WIDTH)
        ' The width text is copied unchanged into both the nominal and the measured field.
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_WIDTH)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_WIDTH)

        System.Windows.Forms.Application.DoEvents()

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SLOTVEC_I)
        ' Each slot vector component goes to the nominal, measured and target fields, so all three
        ' agree.
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SLOTVEC_I)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_SLOTVEC_I)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.TARGSLOT_I)

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SLOTVEC_J)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SLOTVEC_J)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_SLOTVEC_J)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.TARGSLOT_J)

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SLOTVEC_K)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SLOTVEC_K)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_SLOTVEC_K)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.TARGSLOT_K)

        System.Windows.Forms.Application.DoEvents()

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_DIAM, 1)
        ' Diameters at index 1 and 2 are copied text for text. Unlike the property copy above, the
        ' measured values here come from Cmd1's measured fields.
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_DIAM, 1)
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.MEAS_DIAM, 1)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_DIAM, 1)
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_DIAM, 2)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_DIAM, 2)
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.MEAS_DIAM, 2)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_DIAM, 2)


        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_ANGLE)
        ' An empty theoretical angle on a cone is computed by CalculoAnguloCono into dblValue,
        ' which is then converted to text for PutText.
        If InVal = "" And (Cmd1.Type = OBTYPE.MEASURED_CONE Or Cmd1.Type = OBTYPE.CONTACT_CONE_FEATURE) Then

            CalculoAnguloCono(Cmd1, dblValue)


            InVal = dblValue

        End If

        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_ANGLE)

        System.Windows.Forms.Application.DoEvents()

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.MEAS_ANGLE)
        ' The same fallback applies to the measured angle. It recomputes from Cmd1, so it writes
        ' the same value as the theoretical fallback.
        If InVal = "" And (Cmd1.Type = OBTYPE.MEASURED_CONE Or Cmd1.Type = OBTYPE.CONTACT_CONE_FEATURE) Then


            CalculoAnguloCono(Cmd1, dblValue)


            InVal = dblValue

        End If
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_ANGLE)

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.INOUT_TYPE)
        ' The in/out type is copied here and written once more near the end, after the clipping
        ' and scan fields have been set.
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.INOUT_TYPE)

        System.Windows.Forms.Application.DoEvents()

        If Cmd1.Type = OBTYPE.MEASURED_CYLINDER Then

            ' Measured cylinders are marked as cylinder measurement type. Below version 10, they
            ' also get a log warning asking for a manual check.
            If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("CILINDRO", ENUM_FIELD_TYPES.CYLINDER_STUD_TYPE)
            If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("CYLINDER", ENUM_FIELD_TYPES.CYLINDER_STUD_TYPE)

            If PCDMIS_Version(0).dblVersionNumber < 10 Then

                ' File number 100 is opened in append mode and closed right away, so each warning
                ' is added to the existing log.
                FileOpen(100, ConversionLogFileName, OpenMode.Append)
                PrintLine(100, "WARNING:  CMD ID =  " & Cmd2.ID & "   " & Cmd2.TypeDescription & "-  Check IN/OUT AND MEASUREMENT TYPE.")
                FileClose(100)
                WarningsFound = True

            End If
        End If

        ' This runs after the cylinder block above, so with StudsPP on, the stud type overwrites
        ' the cylinder type.
        If StudsPP And Cmd2.Type = OBTYPE.LASER_CYLINDER_FEATURE Then

            If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("RESALTE", ENUM_FIELD_TYPES.CYLINDER_STUD_TYPE)
            If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("STUD", ENUM_FIELD_TYPES.CYLINDER_STUD_TYPE)

        End If

        ' This is the default overscan of 3; the sphere and cone/cylinder branches below overwrite
        ' it with 4 or 6.
        RetVal = Cmd2.PutText("3", ENUM_FIELD_TYPES.LASER_STRIPE_OVERSCAN)

        ' Automatic clipping writes fixed values per feature family. Otherwise the values come
        ' from the helper routines, or from HCCylinder for spheres.
        If ClippingParametersAuto = True Then

            If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("OFF", ENUM_FIELD_TYPES.RADIUS_TYPE)
            If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("DES", ENUM_FIELD_TYPES.RADIUS_TYPE)

            If Cmd2.Type = OBTYPE.LASER_CIRCLE_FEATURE Or Cmd2.Type = OBTYPE.LASER_SLOT_FEATURE Or Cmd2.Type = OBTYPE.LASER_SLOT_SQUARE_FEATURE Then

                RetVal = Cmd2.PutText("2.5", ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING)
                RetVal = Cmd2.PutText("3", ENUM_FIELD_TYPES.VERTICAL_CLIPPING)

            ElseIf Cmd2.Type = OBTYPE.LASER_SPHERE_FEATURE Then

                RetVal = Cmd2.PutText("3", ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING)
                RetVal = Cmd2.PutText("4", ENUM_FIELD_TYPES.LASER_STRIPE_OVERSCAN)

            ElseIf Cmd2.Type = OBTYPE.LASER_CONE_FEATURE Or Cmd2.Type = OBTYPE.LASER_CYLINDER_FEATURE Then

                ' Vertical clipping is 0.75 of the source length, halved and rounded to one
                ' decimal. For example, a TheoLength of 20 gives 20*0.75/2 = 7.5. It reads Cmd1,
                ' so cones still get a value even though Cmd2's length was set to 0.
                RetVal = Cmd2.PutText(Math.Round(Cmd1.FeatureCommand.TheoLength * 0.75 / 2, 1), ENUM_FIELD_TYPES.VERTICAL_CLIPPING)
                RetVal = Cmd2.PutText("8", ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING)
                RetVal = Cmd2.PutText("6", ENUM_FIELD_TYPES.LASER_STRIPE_OVERSCAN)

            End If

        Else

            If Cmd2.Type = OBTYPE.LASER_CYLINDER_FEATURE Or Cmd2.Type = OBTYPE.LASER_CONE_FEATURE Then

                ParametersClippingNotAutoCylCone()

            End If

            If Cmd2.Type = OBTYPE.LASER_CIRCLE_FEATURE Or Cmd2.Type = OBTYPE.LASER_SLOT_FEATURE Or Cmd2.Type = OBTYPE.LASER_SLOT_SQUARE_FEATURE Then

                ClippingParametersNotAuto2DFeatures()

            End If

            If Cmd2.Type = OBTYPE.LASER_SPHERE_FEATURE Then RetVal = Cmd2.PutText(HCCylinder, ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING)


        End If

        ' Depth is zero, and the clip window is set from 0 to 100 horizontally and vertically,
        ' whatever clipping mode was chosen above.
        RetVal = Cmd2.PutText("0", ENUM_FIELD_TYPES.THEO_DEPTH)

        RetVal = Cmd2.PutText("100", ENUM_FIELD_TYPES.LASER_CLIP_UP_DIST)
        RetVal = Cmd2.PutText("0", ENUM_FIELD_TYPES.LASER_CLIP_LOW_DIST)

        RetVal = Cmd2.PutText("0", ENUM_FIELD_TYPES.LASER_CLIP_LEFT_DIST)
        RetVal = Cmd2.PutText("100", ENUM_FIELD_TYPES.LASER_CLIP_RIGHT_DIST)

        RetVal = Cmd2.PutText("NORMAL", ENUM_FIELD_TYPES.SENSITIVITY_MODE)

        ' The larger of diameter and length selects the scan mode: up to 15 gives "3A", above 15
        ' up to 45 gives "2A", and anything larger gives "1A". For example, diameter 30 with
        ' length 10 gives "2A", and diameter 10 with length 50 gives "1A".
        If Cmd2.FeatureCommand.TheoDiam >= Cmd2.FeatureCommand.TheoLength Then

            If Cmd2.FeatureCommand.TheoDiam <= 15 Then

                RetVal = Cmd2.PutText("3A", ENUM_FIELD_TYPES.SCAN_MODE)

            ElseIf Cmd2.FeatureCommand.TheoDiam > 15 And Cmd2.FeatureCommand.TheoDiam <= 45 Then

                RetVal = Cmd2.PutText("2A", ENUM_FIELD_TYPES.SCAN_MODE)

            Else

                RetVal = Cmd2.PutText("1A", ENUM_FIELD_TYPES.SCAN_MODE)

            End If

        Else

            If Cmd2.FeatureCommand.TheoLength <= 15 Then

                RetVal = Cmd2.PutText("3A", ENUM_FIELD_TYPES.SCAN_MODE)

            ElseIf Cmd2.FeatureCommand.TheoLength > 15 And Cmd2.FeatureCommand.TheoLength <= 45 Then

                RetVal = Cmd2.PutText("2A", ENUM_FIELD_TYPES.SCAN_MODE)

            Else

                RetVal = Cmd2.PutText("1A", ENUM_FIELD_TYPES.SCAN_MODE)

            End If

        End If

        RetVal = Cmd2.PutText("NORMAL", ENUM_FIELD_TYPES.SENSITIVITY_MODE)

        System.Windows.Forms.Application.DoEvents()

        ' The feature references the new point cloud only when one was created and the conversion
        ' type is 1.
        If PointCloudCreated = True And GlobalConversionType = 1 Then

            RetVal = Cmd2.PutText(NewPointCloudName, ENUM_FIELD_TYPES.REF_ID)

        End If

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.INOUT_TYPE)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.INOUT_TYPE)

        ' For old-version cylinders, three documentation comments are added after the feature. The
        ' message is framed by "**" lines, so the check request stands out in the program.
        If Cmd1.Type = OBTYPE.MEASURED_CYLINDER And PCDMIS_Version(0).dblVersionNumber < 10 Then

            System.Windows.Forms.Application.DoEvents()


            Cmds2.Add(OBTYPE.SET_COMMENT, True)
            Cmd3 = Cmds2.LastCommand

            Cmd3.CommentCommand.CommentType = ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd3.CommentCommand.Comment = "**"

            Cmds2.Add(OBTYPE.SET_COMMENT, True)
            Cmd3 = Cmds2.LastCommand
            Cmd3.CommentCommand.CommentType = ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd3.CommentCommand.Comment = "CHECK IN/OUT TYPE and MEASUREMENT TYPE - " & Cmd2.ID

            Cmds2.Add(OBTYPE.SET_COMMENT, True)
            Cmd3 = Cmds2.LastCommand
            Cmd3.CommentCommand.CommentType = ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd3.CommentCommand.Comment = "**"

            ' Cmd3 is released so it does not keep pointing at the last comment.
            Cmd3 = Nothing

            System.Windows.Forms.Application.DoEvents()

            WarningsFound = True

        End If


    End Sub
    ''' <summary>
    ''' Opens a collapsed-to-be group for a measured plane, line or set. It saves the source command
    ''' in CmdMemory(0), and the flag set here tells CasoEndMeasure which construction to build.
    ''' </summary>
    Sub CasoMeasuredPlaneLineSet()

        CmdMemory(0) = Cmd1
        If Cmd1.Type = OBTYPE.MEASURED_PLANE Then NextFeatureIsMeasPlane = True
        If Cmd1.Type = OBTYPE.MEASURED_LINE Then NextFeatureIsMeasLine = True
        If Cmd1.Type = OBTYPE.MEASURED_SET Then NextFeatureIsMeasSET = True

        ' Group start and end are added as an empty pair. CMD_Start_GRP and CMD_End_GRP keep hold
        ' of them until CasoEndMeasure closes the block.
        Cmds2.Add(OBTYPE.EW_GROUP_START, True)
        Cmd3 = Cmds2.LastCommand

        System.Windows.Forms.Application.DoEvents()

        ' During a scan conversion the group is named after ScanName. When NextFeatureIsBasicScan
        ' is true and no scan is being converted, no group ID is set here.
        If NextFeatureIsBasicScan = False And ConvertingScan = False Then Cmd3.ID = Cmd1.ID & "_GRP"
        If ConvertingScan = True Then Cmd3.ID = ScanName & "_GRP"

        ' For Spanish, the accented "SÍ" is tried first, and the unaccented spelling only if
        ' PutText rejects it.
        If strPCDMISLanguage = "ES" Then RetVal = Cmd3.PutText("SÍ", ENUM_FIELD_TYPES.SHOW_DETAILS)
        If RetVal = False And strPCDMISLanguage = "ES" Then RetVal = Cmd3.PutText("SI", ENUM_FIELD_TYPES.SHOW_DETAILS)
        If strPCDMISLanguage = "EN" Then RetVal = Cmd3.PutText("YES", ENUM_FIELD_TYPES.SHOW_DETAILS)

        System.Windows.Forms.Application.DoEvents()

        CMD_Start_GRP = Cmd3
        Cmd3 = Nothing
        Cmds2.Add(OBTYPE.EW_GROUP_END, True)
        CMD_End_GRP = Cmds2.LastCommand


    End Sub
    ''' <summary>
    ''' Marks a scan that cannot be converted directly with a banner of documentation comments. It
    ''' then replaces the scan with a generic point built from its first boundary point and its
    ''' initial vector, and logs a warning.
    ''' </summary>
    Sub CasoScanToGeneric()

        System.Windows.Forms.Application.DoEvents()


        Cmds2.Add(OBTYPE.SET_COMMENT, True)
        Cmd3 = Cmds2.LastCommand

        Cmd3.CommentCommand.CommentType = ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
        Cmd3.CommentCommand.Comment = "**"

        System.Windows.Forms.Application.DoEvents()


        Cmds2.Add(OBTYPE.SET_COMMENT, True)
        Cmd3 = Cmds2.LastCommand
        Cmd3.CommentCommand.CommentType = ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
        Cmd3.CommentCommand.Comment = "**"

        Cmds2.Add(OBTYPE.SET_COMMENT, True)
        Cmd3 = Cmds2.LastCommand
        Cmd3.CommentCommand.CommentType = ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
        ' Only this comment line carries the source ID; the four "**" lines around it form the
        ' banner.
        Cmd3.CommentCommand.Comment = " SCAN CONVERTED TO GENERIC FEATURE  - - - " & Cmd1.ID

        System.Windows.Forms.Application.DoEvents()


        Cmds2.Add(OBTYPE.SET_COMMENT, True)
        Cmd3 = Cmds2.LastCommand
        Cmd3.CommentCommand.CommentType = ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
        Cmd3.CommentCommand.Comment = "**"

        Cmds2.Add(OBTYPE.SET_COMMENT, True)
        Cmd3 = Cmds2.LastCommand
        Cmd3.CommentCommand.CommentType = ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
        Cmd3.CommentCommand.Comment = "**"

        System.Windows.Forms.Application.DoEvents()

        Cmds2.Add(OBTYPE.GENERIC_CONSTRUCTION, True)
        Cmd2 = Cmds2.LastCommand
        Cmd2.ID = Cmd1.ID

        ' The English keyword is tried first and the Spanish one if PutText fails, whatever
        ' strPCDMISLanguage says.
        RetVal = Cmd2.PutText("POINT", ENUM_FIELD_TYPES.GEN_FEAT_TYPE)
        If RetVal = False Then RetVal = Cmd2.PutText("PUNTO", ENUM_FIELD_TYPES.GEN_FEAT_TYPE)

        ' Index 1 takes the first boundary point. The same value fills both the theoretical and
        ' the measured coordinate, so the generic point starts with no deviation.
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.BOUNDARY_POINT_X, 1)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_X)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_X)

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.BOUNDARY_POINT_Y, 1)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_Y)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_Y)

        System.Windows.Forms.Application.DoEvents()

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.BOUNDARY_POINT_Z, 1)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_Z)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_Z)

        ' The scan's initial vector becomes the point's direction, again for both theoretical and
        ' measured.
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SCAN_INITVEC_I)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_I)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_I)

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SCAN_INITVEC_J)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_J)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_J)

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SCAN_INITVEC_K)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_K)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_K)

        System.Windows.Forms.Application.DoEvents()

        FileOpen(100, ConversionLogFileName, OpenMode.Append)
        PrintLine(100, "WARNING:  CMD ID =  " & Cmd1.ID & "    -  SCAN converted to GENERIC FEATURE ")
        FileClose(100)
        WarningsFound = True

    End Sub
    ''' <summary>
    ''' Closes a block opened by CasoMeasuredPlaneLineSet. It builds the construction from the hits
    ''' saved in CmdMemory, then clears that state so the next block starts empty. CMD_Start_GRP
    ''' must have been set by that routine first.
    ''' </summary>
    Sub CasoEndMeasure()

        ' New commands are inserted after the current last command, so the construction lands
        ' after the hits it references.
        CMDs2.InsertionPointAfter(CMDs2.LastCommand)

        If NextFeatureIsMeasPlane = True Then

            Cmds2.Add(OBTYPE.CONST_BF_PLANE, True)
            Cmd2 = Cmds2.LastCommand

            Cmd2.ID = CmdMemory(0).ID

            System.Windows.Forms.Application.DoEvents()

            ' Reference slot ct1 takes the ID of hit ct1. When HitCounter is 0, the loop does not
            ' run and the plane has no inputs.
            For ct1 = 1 To HitCounter

                RetVal = Cmd2.PutText(CmdMemory(ct1).ID, ENUM_FIELD_TYPES.REF_ID, ct1)
                CmdMemory(ct1) = Nothing
                System.Windows.Forms.Application.DoEvents()

            Next ct1

            CmdMemory(0) = Nothing
            HitCounter = 0
            NextFeatureIsMeasPlane = False

            CMD_End_GRP = Nothing
            ' Setting show-details to "NO" and redrawing collapses the group that
            ' CasoMeasuredPlaneLineSet opened with details shown.
            RetVal = CMD_Start_GRP.PutText("NO", ENUM_FIELD_TYPES.SHOW_DETAILS)
            CMD_Start_GRP.ReDraw()
            CMD_Start_GRP = Nothing

        End If

        System.Windows.Forms.Application.DoEvents()

        If NextFeatureIsMeasLine = True Then

            Cmds2.Add(OBTYPE.CONST_BF_LINE, True)
            Cmd2 = Cmds2.LastCommand
            Cmd2.ID = CmdMemory(0).ID

            ' If the first spelling of the 2D/3D keyword is rejected, the other spelling is tried.
            RetVal = Cmd2.PutText("D3", ENUM_FIELD_TYPES.TWO_D_THREE_D_TYPE)
            If RetVal = False Then RetVal = Cmd2.PutText("3D", ENUM_FIELD_TYPES.TWO_D_THREE_D_TYPE)

            For ct1 = 1 To HitCounter

                RetVal = Cmd2.PutText(CmdMemory(ct1).ID, ENUM_FIELD_TYPES.REF_ID, ct1)
                CmdMemory(ct1) = Nothing

                System.Windows.Forms.Application.DoEvents()

            Next ct1

            CmdMemory(0) = Nothing
            HitCounter = 0
            NextFeatureIsMeasLine = False

            CMD_End_GRP = Nothing
            RetVal = CMD_Start_GRP.PutText("NO", ENUM_FIELD_TYPES.SHOW_DETAILS)
            CMD_Start_GRP.ReDraw()

            CMD_Start_GRP = Nothing

        End If

        ' A measured set becomes a constructed set from the same saved hits, with the same cleanup
        ' as the plane and line branches.
        If NextFeatureIsMeasSET = True Then

            Cmds2.Add(OBTYPE.CONST_SET, True)
            Cmd2 = Cmds2.LastCommand
            Cmd2.ID = CmdMemory(0).ID

            For ct1 = 1 To HitCounter


                RetVal = Cmd2.PutText(CmdMemory(ct1).ID, ENUM_FIELD_TYPES.REF_ID, ct1)
                CmdMemory(ct1) = Nothing
                System.Windows.Forms.Application.DoEvents()

            Next ct1

            CmdMemory(0) = Nothing
            HitCounter = 0
            NextFeatureIsMeasSET = False

            CMD_End_GRP = Nothing
            RetVal = CMD_Start_GRP.PutText("NO", ENUM_FIELD_TYPES.SHOW_DETAILS)
            CMD_Start_GRP.ReDraw()

            CMD_Start_GRP = Nothing


        End If

        ' Ends a scan-conversion block: the scan flags are cleared, an end-of-measured-feature
        ' command is added and HitCounter is reset.
        If EndMEASFromScan = True Then

            EndMEASFromScan = False
            ConvertingScan = False

            Cmds2.Add(OBTYPE.END_MEASURED_FEATURE, True)

            HitCounter = 0

        End If

    End Sub

End Module
