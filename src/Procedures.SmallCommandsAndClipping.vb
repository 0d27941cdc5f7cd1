' Copies small PC-DMIS commands (trace fields, read points, gap/retrolinear, assignments, positive
' reports) from a source command into a target command list. It also rewrites a measured torus as
' a generic torus construction framed by documentation comments, and sets clipping parameters on
' cylinder, cone and 2D features. All procedures share module-level state: Cmd1 is the source
' command, CMDs2 the target collection and Cmd2 the command being written, while InVal, RetVal and
' X1, Y1, Z1 serve as scratch. Each Caso procedure appends with CMDs2.Add and then takes the new
' command from LastCommand, whereas the clipping procedures create nothing and expect Cmd1 and
' Cmd2 to be set already. CalculateNewCylinderNominal finds the two ends of a cylinder axis and
' the one nearer the first hit, which the cylinder clipping procedure uses to move the centroid.
Imports System.Math
Imports PCDLRN

Partial Module Procedures

    ' TEMPORAL


    Sub CasoTraceField()

        ' CARACTERISTICA TRACE
        CMDs2.Add(Cmd1.Type, True)
        ' Add appends a command of Cmd1's type and LastCommand fetches it, so Cmd2 is the command
        ' just added; nothing else may append to CMDs2 between these two calls.
        Cmd2 = CMDs2.LastCommand
        ' Pumps pending Windows Forms messages between automation calls.
        System.Windows.Forms.Application.DoEvents()
        '
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.DISPLAY_TRACE, 0)
        ' Each field is copied as text at index 0; PutText's result lands in RetVal and is
        ' overwritten by the next copy.
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.DISPLAY_TRACE, 0)
        '
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.TRACE_VALUE_LIMIT, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.TRACE_VALUE_LIMIT, 0)
        '
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.TRACE_NAME, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.TRACE_NAME, 0)
        '
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.TRACE_VALUE, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.TRACE_VALUE, 0)
        '
    End Sub

    ''' <summary>
    ''' Recreates a read point under Cmd1's ID and copies the theoretical and measured XYZ and IJK
    ''' values one field at a time as text.
    ''' </summary>
    Sub CasoReadPoint()

        ' CARACTERISTICA READ POINT
        CMDs2.Add(Cmd1.Type, True)
        Cmd2 = CMDs2.LastCommand
        ' The ID is copied here but not in the trace, gap or assign cases, so the new read point
        ' keeps the source name.
        Cmd2.ID = Cmd1.ID
        System.Windows.Forms.Application.DoEvents()
        '
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_X, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_X, 0)
        '
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_Y, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_Y, 0)
        '
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_Z, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_Z, 0)
        '
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_I, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_I, 0)
        '
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_J, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_J, 0)
        '
        System.Windows.Forms.Application.DoEvents()
        '
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_K, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_K, 0)
        '
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.MEAS_X, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_X, 0)
        '
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.MEAS_Y, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_Y, 0)
        '
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.MEAS_Z, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_Z, 0)
        '
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.MEAS_I, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_I, 0)
        '
        System.Windows.Forms.Application.DoEvents()
        '
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.MEAS_J, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_J, 0)
        '
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.MEAS_K, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_K, 0)
        '
        '

    End Sub

    ''' <summary>
    ''' Only one type-specific field is copied, chosen by Cmd1's type; for any other type the new
    ''' command is added with nothing copied into it.
    ''' </summary>
    Sub CasoGapRetrolinear()

        ' CARACTERISTICA GAP RETROLINEAR
        CMDs2.Add(Cmd1.Type, True)
        Cmd2 = CMDs2.LastCommand
        System.Windows.Forms.Application.DoEvents()
        '
        If Cmd1.Type = OBTYPE.GAP_ONLY Then
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.GAP_ONLY_TYPE, 0)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.GAP_ONLY_TYPE, 0)
        End If
        '
        If Cmd1.Type = OBTYPE.RETROLINEAR_ONLY Then
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.RET_ONLY_TYPE, 0)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.RET_ONLY_TYPE, 0)
        End If
        '
    End Sub

    ''' <summary>
    ''' Copies the destination expression and then the source expression of an assignment.
    ''' </summary>
    Sub CasoAssign()

        ' CARACTERISTICA ASSIGN
        CMDs2.Add(Cmd1.Type, True)
        Cmd2 = CMDs2.LastCommand
        System.Windows.Forms.Application.DoEvents()
        '
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.DEST_EXPR, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.DEST_EXPR, 0)
        '
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SRC_EXPR, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SRC_EXPR, 0)

    End Sub

    ''' <summary>
    ''' Copies the three axis switches and the display option of a positive report.
    ''' </summary>
    Sub CasoPositiveReport()
        ' CARACTERISTICA POSITIVE REPORT
        CMDs2.Add(Cmd1.Type, True)
        Cmd2 = CMDs2.LastCommand
        System.Windows.Forms.Application.DoEvents()
        '
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.POS_REPORT_AXIS_X, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.POS_REPORT_AXIS_X, 0)
        '
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.POS_REPORT_AXIS_Y, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.POS_REPORT_AXIS_Y, 0)
        '
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.POS_REPORT_AXIS_Z, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.POS_REPORT_AXIS_Z, 0)
        '
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.POS_REPT_DISPLAY_OPTION, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.POS_REPT_DISPLAY_OPTION, 0)
        '
    End Sub

    ' PROCEDIMIENTO PARA TRANSFORMAR TORUS MEDIDOS (SÓLO TORUS MEDIO OVALADOS O PARABÓLICOS)
    Sub CasoMeasuredTorus()

        ' CREACIÓN COMENTARIOS
        For ct1 = 1 To 2
            ' Two "**" documentation comments, then a heading carrying Cmd1's ID, then two more,
            ' frame the converted feature in the target program; each is configured right after
            ' Add through LastCommand.
            CMDs2.Add(OBTYPE.SET_COMMENT, True)
            Cmd2 = CMDs2.LastCommand
            Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd2.CommentCommand.Comment = "**"
            System.Windows.Forms.Application.DoEvents()
        Next
        ' COMENTARIO 1
        CMDs2.Add(OBTYPE.SET_COMMENT, True)
        Cmd2 = CMDs2.LastCommand
        Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
        Cmd2.CommentCommand.Comment = "** TORUS" & "  " & Cmd1.ID & "  " & "CONVERTED TO GENERIC TORUS FEATURE"
        System.Windows.Forms.Application.DoEvents()
        For ct1 = 1 To 2
            CMDs2.Add(OBTYPE.SET_COMMENT, True)
            Cmd2 = CMDs2.LastCommand
            Cmd2.CommentCommand.CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
            Cmd2.CommentCommand.Comment = "**"
            System.Windows.Forms.Application.DoEvents()
        Next
        ' CREACIÓN CARACTERISTICA
        CMDs2.Add(OBTYPE.GENERIC_CONSTRUCTION, True)
        Cmd2 = CMDs2.LastCommand
        ' The generic construction takes over the torus ID, so the new feature carries the same
        ' name.
        Cmd2.ID = Cmd1.ID
        '
        RetVal = Cmd2.PutText("TORUS", ENUM_FIELD_TYPES.GEN_FEAT_TYPE, 0)
        ' The feature type is tried first as the English keyword and, if PutText reports failure,
        ' as the Spanish one.
        If Not RetVal Then RetVal = Cmd2.PutText("TORO", ENUM_FIELD_TYPES.GEN_FEAT_TYPE, 0)
        '
        Cmd1.FeatureCommand.GetPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        ' X1, Y1, Z1 are shared scratch: each GetPoint overwrites them before its matching
        ' PutPoint, so every get must stay directly paired with its put.
        Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd1.FeatureCommand.GetPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        System.Windows.Forms.Application.DoEvents()
        Cmd1.FeatureCommand.GetPoint(FPOINT_TYPES.FPOINT_VECTOR, FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_VECTOR, FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd1.FeatureCommand.GetPoint(FPOINT_TYPES.FPOINT_VECTOR, FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_VECTOR, FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        System.Windows.Forms.Application.DoEvents()

        'Tipo Alineacion
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.GEN_ALIGN_TYPE, 0)
        ' Alignment type, major diameter and minor diameter are copied as text for both the
        ' theoretical and measured sets.
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.GEN_ALIGN_TYPE, 0)
        'Diametro Theo y Diametro Meas
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_DIAM, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_DIAM, 0)
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.MEAS_DIAM, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_DIAM, 0)
        'Diametro menor Theo y Diametro menor Meas
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_MINOR_DIAMETER, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_MINOR_DIAMETER, 0)
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.MEAS_MINOR_DIAMETER, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_MINOR_DIAMETER, 0)


        ' File number 100 is opened for append, given one line with the source line counter, and
        ' closed at once, so the log grows by one line per converted torus; WarningsFound then
        ' flags the run.
        FileOpen(100, ConversionLogFileName, OpenMode.Append)
        PrintLine(100, "TORUS feature " & Cmd1.ID & " converted to generic torus since it is NOT a laser feature. Source PP Line = " & Counter)
        FileClose(100)
        '
        WarningsFound = True

    End Sub

    ''' <summary>
    ''' Returns through ByRef parameters the two ends of the theoretical axis (center plus and minus
    ''' half the length along the vector) and 1 or 2 for the end nearer the first theoretical hit.
    ''' Example: center (0,0,0), vector (0,0,1) and length 20 give ends (0,0,10) and (0,0,-10); a
    ''' first hit at (5,0,9) lies about 5.1 from end 1 and 19.6 from end 2, so the result is 1.
    ''' </summary>
    Public Sub CalculateNewCylinderNominal(ByVal InputCmd As PCDLRN.Command, ByRef NewX1 As Double, ByRef NewY1 As Double, ByRef NewZ1 As Double, ByRef NewX2 As Double, ByRef NewY2 As Double, ByRef NewZ2 As Double, ByRef EstimatedBestSolution As Integer)

        Dim CenterX As Double = 0
        Dim CenterY As Double = 0
        Dim CenterZ As Double = 0
        Dim HitEnd_X As Double = 0
        Dim HitEnd_Y As Double = 0
        Dim HitEnd_Z As Double = 0
        Dim TheoLength As Double = 0
        Dim MidHeight As Double = 0
        Dim Vector_X As Double = 0
        Dim Vector_Y As Double = 0
        Dim Vector_Z As Double = 0

        Dim Dist_OrigenInit_HitInit As Double = 0
        Dim Dist_OrigenInit_HitEnd As Double = 0

        Dim PtHitInit As PCDLRN.PointData = Nothing, PtHitEnd As PCDLRN.PointData = Nothing

        InputCmd.FeatureCommand.GetPoint(PCDLRN.FPOINT_TYPES.FPOINT_CENTROID, PCDLRN.FDATA_DATASET.FDATA_THEO, CenterX, CenterY, CenterZ)
        InputCmd.FeatureCommand.GetPoint(PCDLRN.FPOINT_TYPES.FPOINT_VECTOR, PCDLRN.FDATA_DATASET.FDATA_THEO, Vector_X, Vector_Y, Vector_Z)
        TheoLength = InputCmd.FeatureCommand.TheoLength
        ' A zero length makes both ends equal the center, so the distances tie and the result is
        ' 1.
        MidHeight = TheoLength / 2

        ' End 1 lies along the vector and end 2 opposite it; the vector is used as read, so a
        ' non-unit vector scales the offset.
        NewX1 = CenterX + Vector_X * MidHeight
        NewY1 = CenterY + Vector_Y * MidHeight
        NewZ1 = CenterZ + Vector_Z * MidHeight
        NewX2 = CenterX - Vector_X * MidHeight
        NewY2 = CenterY - Vector_Y * MidHeight
        NewZ2 = CenterZ - Vector_Z * MidHeight

        ' Hits are read as theoretical centroids in part coordinates under the parent program's
        ' current alignment; the comparison below uses the first hit.
        PtHitInit = InputCmd.FeatureCommand.GetHit(1, PCDLRN.FHITDATA_TYPES.FHITDATA_CENTROID, PCDLRN.FDATA_DATASET.FDATA_THEO, PCDLRN.FDATA_COORDSYS.FDATA_PART, InputCmd.Parent.CurrentAlignment.ID, PCDLRN.ENUM_PLANE_TYPE.PLANE_TOP)
        PtHitEnd = InputCmd.FeatureCommand.GetHit(InputCmd.FeatureCommand.NumHits, PCDLRN.FHITDATA_TYPES.FHITDATA_CENTROID, PCDLRN.FDATA_DATASET.FDATA_THEO, PCDLRN.FDATA_COORDSYS.FDATA_PART, InputCmd.Parent.CurrentAlignment.ID, PCDLRN.ENUM_PLANE_TYPE.PLANE_TOP)

        ' CenterX, CenterY, CenterZ are reused for the first hit, replacing the feature center
        ' read above.
        CenterX = PtHitInit.X
        CenterY = PtHitInit.Y
        CenterZ = PtHitInit.Z

        HitEnd_X = PtHitEnd.X
        HitEnd_Y = PtHitEnd.Y
        HitEnd_Z = PtHitEnd.Z

        Dist_OrigenInit_HitInit = Sqrt((NewX1 - CenterX) ^ 2 + (NewY1 - CenterY) ^ 2 + (NewZ1 - CenterZ) ^ 2)
        Dist_OrigenInit_HitEnd = Sqrt((NewX2 - CenterX) ^ 2 + (NewY2 - CenterY) ^ 2 + (NewZ2 - CenterZ) ^ 2)

        ' Equal distances resolve to end 1.
        If Dist_OrigenInit_HitInit <= Dist_OrigenInit_HitEnd Then
            EstimatedBestSolution = 1
        Else
            EstimatedBestSolution = 2
        End If

    End Sub

    ''' <summary>
    ''' Writes clipping, overscan and optional stud settings onto Cmd2 from module settings; for
    ''' measured cylinders and cones with MeasCylAdapt set, it first moves the centroid to one end
    ''' of the axis.
    ''' </summary>
    Public Sub ParametersClippingNotAutoCylCone()
        Dim VCFromLength As Double = 0
        If Cmd1.Type = PCDLRN.OBTYPE.MEASURED_CYLINDER Or Cmd1.Type = PCDLRN.OBTYPE.MEASURED_CONE Then
            If MeasCylAdapt = True Then
                Dim NewX1 As Double = 0
                Dim NewY1 As Double = 0
                Dim NewZ1 As Double = 0
                Dim EstimatedBestSolution As Integer = 0

                ' X1, Y1, Z1 receive end 1 and the local NewX1, NewY1, NewZ1 receive end 2; the
                ' calculation reads Cmd1, not Cmd2.
                CalculateNewCylinderNominal(Cmd1, X1, Y1, Z1, NewX1, NewY1, NewZ1, EstimatedBestSolution)
                ' The measured length is also taken from Cmd1's theoretical length, so both
                ' lengths match.
                Cmd2.FeatureCommand.TheoLength = Cmd1.FeatureCommand.TheoLength
                Cmd2.FeatureCommand.MeasLength = Cmd1.FeatureCommand.TheoLength

                ' The vertical clipping set in this block is written again after it from the
                ' larger of VCCylinder and 45 percent of the length.
                RetVal = Cmd2.PutText(CStr(VCCylinder), ENUM_FIELD_TYPES.VERTICAL_CLIPPING, 0)
                RetVal = Cmd2.PutText(CStr(Round(Cmd1.FeatureCommand.TheoLength * 0.8, 1)), ENUM_FIELD_TYPES.VERTICAL_CLIPPING, 0)
                RetVal = Cmd2.PutText(CStr(HCCylinder), ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING, 0)

                ' The end nearer the first hit becomes the theoretical, measured and target
                ' centroid.
                If EstimatedBestSolution = 1 Then
                    Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
                    Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
                    Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_TARG, X1, Y1, Z1)
                Else
                    Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_THEO, NewX1, NewY1, NewZ1)
                    Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_MEAS, NewX1, NewY1, NewZ1)
                    Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_TARG, NewX1, NewY1, NewZ1)
                End If
            End If
        End If

        ' Vertical clipping is the larger of VCCylinder and 90 percent of half the theoretical
        ' length, rounded to one decimal. Example: a length of 30 gives 13.5, which replaces a
        ' VCCylinder of 10; with a VCCylinder of 15 that setting is kept.
        VCFromLength = Round(Cmd1.FeatureCommand.TheoLength * 0.9 / 2, 1)
        If VCFromLength > VCCylinder Then
            RetVal = Cmd2.PutText(CStr(VCFromLength), ENUM_FIELD_TYPES.VERTICAL_CLIPPING, 0)
        Else
            RetVal = Cmd2.PutText(CStr(VCCylinder), ENUM_FIELD_TYPES.VERTICAL_CLIPPING, 0)
        End If
        RetVal = Cmd2.PutText(CStr(HCCylinder), ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING, 0)

        ' Laser stripe overscan is set to 6 on every call.
        RetVal = Cmd2.PutText("6", ENUM_FIELD_TYPES.LASER_STRIPE_OVERSCAN, 0)
        '
        If StudsPP Then
            ' In stud mode a horizontal clipping of 10 replaces the HCCylinder value just written.
            RetVal = Cmd2.PutText("10", ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING, 0)
            ' Keyword text follows the PC-DMIS language code; when it is neither "EN" nor "ES",
            ' stud type and radius type are left unchanged.
            If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("STUD", ENUM_FIELD_TYPES.CYLINDER_STUD_TYPE, 0)
            If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("RESALTE", ENUM_FIELD_TYPES.CYLINDER_STUD_TYPE, 0)
            If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("ON", ENUM_FIELD_TYPES.RADIUS_TYPE, 0)
            If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("ACT", ENUM_FIELD_TYPES.RADIUS_TYPE, 0)
            RetVal = Cmd2.PutText(CStr(CPExternalCylinder), ENUM_FIELD_TYPES.OUTER_SPACER, 0)
            RetVal = Cmd2.PutText(CStr(CPInternalCylinder), ENUM_FIELD_TYPES.INNER_SPACER, 0)
            ' Lengths and offset come from VCCylinder, not the feature length. Example: a
            ' VCCylinder of 8 gives theoretical and measured length 8, offset 4 and an index-2
            ' theoretical length of 4.4.
            RetVal = Cmd2.PutText(CStr(Round(VCCylinder, 1)), ENUM_FIELD_TYPES.THEO_LENGTH, 0)
            RetVal = Cmd2.PutText(CStr(Round(VCCylinder, 1)), ENUM_FIELD_TYPES.MEAS_LENGTH, 0)
            RetVal = Cmd2.PutText(CStr(Round(VCCylinder / 2, 1)), ENUM_FIELD_TYPES.F_OFFSET, 0)
            RetVal = Cmd2.PutText(CStr(Round(VCCylinder * 0.55, 1)), ENUM_FIELD_TYPES.THEO_LENGTH, 2)
        Else
            If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("OFF", ENUM_FIELD_TYPES.RADIUS_TYPE, 0)
            If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("DES", ENUM_FIELD_TYPES.RADIUS_TYPE, 0)
        End If
    End Sub

    ''' <summary>
    ''' Writes horizontal and vertical clipping for 2D features from module settings; only when
    ''' CP2DFeatures is set does it turn the radius type on and write the outer and inner spacers,
    ''' otherwise the radius type is left as it is.
    ''' </summary>
    Public Sub ClippingParametersNotAuto2DFeatures()
        RetVal = Cmd2.PutText(CStr(HC2DFeatures), ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING, 0)
        RetVal = Cmd2.PutText(CStr(VC2DFeatures), ENUM_FIELD_TYPES.VERTICAL_CLIPPING, 0)
        '
        If CP2DFeatures Then
            If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("ON", ENUM_FIELD_TYPES.RADIUS_TYPE, 0)
            If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("ACT", ENUM_FIELD_TYPES.RADIUS_TYPE, 0)
            RetVal = Cmd2.PutText(CStr(CPExternal2DFeatures), ENUM_FIELD_TYPES.OUTER_SPACER, 0)
            RetVal = Cmd2.PutText(CStr(CPInternal2DFeatures), ENUM_FIELD_TYPES.INNER_SPACER, 0)
        End If
    End Sub


End Module
