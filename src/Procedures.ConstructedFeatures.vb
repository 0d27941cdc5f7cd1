' Copies one feature command from a source PCDLRN command list into a target list, field by field.
' Each routine starts from the source command already held in Cmd1. It appends a new command of
' the same type to CMDs2, takes it back as Cmd2 and gives it Cmd1's ID. It then reads text fields
' with GetText and points with GetPoint and writes each one to Cmd2. CasoConstructedFeatures
' handles constructed features, including their reference list, offsets and the extra fields of
' constructed scan segments, while CasoGenericFeature copies a smaller set for generic features.
' The shared scratch values InVal, X1, Y1 and Z1 are reused for every field, and RetVal is
' overwritten by each write without being checked.
Imports PCDLRN

Partial Module Procedures


    ''' <summary>
    ''' Adds all constructed feature (Planes, Circles, lines,etc) to do new archive.
    ''' </summary>
    Public Sub CasoConstructedFeatures()

        ' Holds the first reference ID read. Together with SecondRefID it forms one of the two
        ' stop conditions of the reference loop.
        Dim FirstRefID As String = ""
        ' Holds the reference ID read at the second index; it is set once and not changed
        ' afterwards.
        Dim SecondRefID As String = ""
        ' Lets pending window messages run before the copy starts; the same call recurs between
        ' groups of fields and inside both loops so the form stays responsive during long copies.
        System.Windows.Forms.Application.DoEvents()

        ' The new command is created with the source's type, which every field copy below assumes.
        CMDs2.Add(Cmd1.Type, True)
        ' Cmd2 is taken as the last command of CMDs2, which relies on Add having placed the new
        ' command at the end; every later write goes to this command.
        Cmd2 = CMDs2.LastCommand
        ' Copying the ID keeps the feature's name in the target the same as in the source.
        Cmd2.ID = Cmd1.ID
        '----------------------------------
        'Feature----------------------------
        '----------------------------------
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.COORD_TYPE)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.COORD_TYPE)

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.USER_DEFINED_THEOS)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.USER_DEFINED_THEOS)

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.TWO_D_THREE_D_TYPE)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.TWO_D_THREE_D_TYPE)

        ' Copies reference IDs from index 1 upward, at most 10000, and stops at the first empty
        ' text or at an ID equal to both FirstRefID and SecondRefID, which can only happen when
        ' the first two reads were identical. For example, refs A, B, then empty write A and B and
        ' stop at index 3. Refs A, A, A write A twice and stop at index 3 without writing it. Refs
        ' A, B, A, B never match both, so they run until an empty text or the cap.
        For ct1 = 1 To 10000
            System.Windows.Forms.Application.DoEvents()
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.REF_ID, ct1)
            If (InVal = "") Or ((FirstRefID = InVal) And (SecondRefID = InVal)) Then Exit For
            ' On the first pass this check fails because FirstRefID is still empty, and on the
            ' second pass it records the second ID. That is why this line must come before the one
            ' that sets FirstRefID; in the other order the first ID would also land in
            ' SecondRefID.
            If (SecondRefID = "") And (FirstRefID <> "") Then SecondRefID = InVal
            If FirstRefID = "" Then FirstRefID = InVal
            ' Each reference is written at the same index it was read from, so the target keeps
            ' the source order.
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.REF_ID, ct1)
        Next

        ' Offsets are copied index by index until the first empty value, with the same 10000 cap;
        ' unlike the reference loop there is no duplicate check.
        For ct1 = 1 To 10000
            System.Windows.Forms.Application.DoEvents()
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.F_OFFSET, ct1)
            If (InVal = "") Then Exit For
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.F_OFFSET, ct1)
        Next

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.DIM_ID)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.DIM_ID)
        '----------------------------------
        'Geometry---------------------------
        '----------------------------------
        'THEO
        Cmd1.FeatureCommand.GetPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        ' X1, Y1 and Z1 carry the point from GetPoint to PutPoint. The measured read below
        ' overwrites them, so this write has to come first.
        Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        ' The theoretical centroid is also written as the target centroid, so the copy's target
        ' values start equal to the source's theoretical values.
        Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_TARG, X1, Y1, Z1)
        'MEAS
        Cmd1.FeatureCommand.GetPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        System.Windows.Forms.Application.DoEvents()
        '--------------------------------
        'From here just for CURV-----
        '--------------------------------
        'THEO
        Cmd1.FeatureCommand.GetPoint(FPOINT_TYPES.FPOINT_STARTPOINT, FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        ' These lines run for every command passed in, because no type check comes before the
        ' scan-segment block below. The start point is written as six text fields, not with
        ' PutPoint, and each coordinate is converted with CStr.
        RetVal = Cmd2.PutText(CStr(X1), ENUM_FIELD_TYPES.THEO_SX)
        RetVal = Cmd2.PutText(CStr(Y1), ENUM_FIELD_TYPES.THEO_SY)
        RetVal = Cmd2.PutText(CStr(Z1), ENUM_FIELD_TYPES.THEO_SZ)
        'MEAS
        Cmd1.FeatureCommand.GetPoint(FPOINT_TYPES.FPOINT_STARTPOINT, FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        RetVal = Cmd2.PutText(CStr(X1), ENUM_FIELD_TYPES.MEAS_SX)
        RetVal = Cmd2.PutText(CStr(Y1), ENUM_FIELD_TYPES.MEAS_SY)
        RetVal = Cmd2.PutText(CStr(Z1), ENUM_FIELD_TYPES.MEAS_SZ)
        '--------------------------------
        'Due that Laser data cannot obtained from SLOT and tabs do not exist, need to convert to LINE
        'THEO
        Cmd1.FeatureCommand.GetPoint(FPOINT_TYPES.FPOINT_ENDPOINT, FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_ENDPOINT, FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        ' As with the centroid, the theoretical end point also becomes the target end point; the
        ' measured end point is read and written separately below.
        Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_ENDPOINT, FDATA_DATASET.FDATA_TARG, X1, Y1, Z1)
        'MEAS
        Cmd1.FeatureCommand.GetPoint(FPOINT_TYPES.FPOINT_ENDPOINT, FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_ENDPOINT, FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)

        '----------------------------------------------------------
        '----------------------------------------------------------
        'Common features between TABS and SLOTS
        '----------------------------------------------------------
        '----------------------------------------------------------
        'Theo XYZ.
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.USER_DEFINED_THEOS)
        ' USER_DEFINED_THEOS was already copied near the start; this writes the same source value
        ' to it again.
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.USER_DEFINED_THEOS)

        'Theo Diam.
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_DIAM)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_DIAM)

        'Distance to Slot
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.DISTANCE)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.DISTANCE)

        System.Windows.Forms.Application.DoEvents()

        'Theo Length
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_LENGTH)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_LENGTH)

        'Minor Word Toggle ( External)
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.MINOR_WORD_TOGGLE)
        ' The source's MINOR_WORD_TOGGLE text goes into the target's INOUT_TYPE field here.
        ' INOUT_TYPE is written again further down from the source's own INOUT_TYPE, and
        ' MINOR_WORD_TOGGLE gets its own copy later.
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.INOUT_TYPE)

        'offset line = E or Max
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.OFFSET_LINE_METHOD)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.OFFSET_LINE_METHOD)

        'Feature Type = PART
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.FEAT_TYPE)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.FEAT_TYPE)

        'FILTER Type
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.FILTER_TYPE)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.FILTER_TYPE)

        'Radius type = Linear
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.RADIUS_TYPE)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.RADIUS_TYPE)

        'Dimension Name
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.DIM_ID)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.DIM_ID)

        System.Windows.Forms.Application.DoEvents()

        'Inside
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.INOUT_TYPE)
        ' This is the second write to INOUT_TYPE, after the one fed from MINOR_WORD_TOGGLE above.
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.INOUT_TYPE)

        'BestFit Fit = Center
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.BF_MATH_TYPE)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.BF_MATH_TYPE)

        'Dim Display Type Type = Normal
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.DISPLAY_TYPE)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.DISPLAY_TYPE)

        'Minor Word Toggle ( External)
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.MINOR_WORD_TOGGLE)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MINOR_WORD_TOGGLE)

        'TO CENTER / PLANAR DISTANCE
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.LIN_POL_FILT_TYPE)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.LIN_POL_FILT_TYPE)

        'PLANES VECTOR
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_X2)
        ' Each theoretical vector component is read once and written to both the THEO and the MEAS
        ' field of its axis. As a result, the copy's measured vector equals the source's
        ' theoretical one, not the source's measured one.
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_X2)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_X2)
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_Y2)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_Y2)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_Y2)
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_Z2)

        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_Z2)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_Z2)
        System.Windows.Forms.Application.DoEvents()

        'filter = off
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.USE_3DFILTER)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.USE_3DFILTER)

        'Theo Size Tolerance / Length tolerance
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.F_TOLERANCE)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.F_TOLERANCE)

        'Curve Orientation (during curve output): Axial Curve

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.AXIS)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.AXIS)

        'Planar Slot Line 2: = Planar

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.LINE2_ISPLANAR)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.LINE2_ISPLANAR)

        'Curv Type

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.CURVE_TYPE)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.CURVE_TYPE)

        'No Control Pts

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.NUM_CONTROL_POINTS)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.NUM_CONTROL_POINTS)

        System.Windows.Forms.Application.DoEvents()
        'MODE TYPE = stop / go

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.MODE_TYPE)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MODE_TYPE)

        'Thin By Tol

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THINNING_TOL)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THINNING_TOL)

        'Display Hits

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.DISPLAY_HITS)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.DISPLAY_HITS)

        'Skip No.

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SKIP_NUM)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SKIP_NUM)

        'weight

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.WEIGHT)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.WEIGHT)

        'CIRC TYPE

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.CIRC_TYPE)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.CIRC_TYPE)

        'Theo Height

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_HEIGHT)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_HEIGHT)

        'Location

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.F_LOCATION)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.F_LOCATION)

        System.Windows.Forms.Application.DoEvents()

        'SurfVector

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SURFVEC_I)
        ' The surface vector is copied component by component, I, J, then K, for every command
        ' type.
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SURFVEC_I)

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SURFVEC_J)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SURFVEC_J)

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SURFVEC_K)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SURFVEC_K)

        '------------------
        'Const Scan Line
        '------------------
        If Cmd1.Type = OBTYPE.CONST_SCAN_SEG_ARC Or Cmd1.Type = OBTYPE.CONST_SCAN_SEG_LINE Then
            ' Only constructed scan segments, arc or line, reach this block, which copies the scan
            ' vectors, start and end numbers and CPOINT values. Other types end after the surface
            ' vector.
            System.Windows.Forms.Application.DoEvents()

            'INITVECTOR

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SCAN_INITVEC_I)
            ' Init and end vectors are copied as separate I, J, K text fields, each read and
            ' written before the next, because InVal holds only one component at a time.
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SCAN_INITVEC_I)

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SCAN_INITVEC_J)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SCAN_INITVEC_J)

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SCAN_INITVEC_K)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SCAN_INITVEC_K)

            'END VECTOR

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SCAN_ENDVEC_I)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SCAN_ENDVEC_I)

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SCAN_ENDVEC_J)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SCAN_ENDVEC_J)

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SCAN_ENDVEC_K)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SCAN_ENDVEC_K)

            System.Windows.Forms.Application.DoEvents()

            'start num

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.START_NUM)
            ' START_NUM and END_NUM are passed through as text without any conversion.
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.START_NUM)

            'End num

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.END_NUM)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.END_NUM)

            'CPOINT X

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.CPOINT_X)
            ' The CPOINT position X, Y, Z and then its direction I, J, K follow the same
            ' read-then-write pattern.
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.CPOINT_X)

            'CPOINT Y

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.CPOINT_Y)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.CPOINT_Y)

            'CPOINT Z

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.CPOINT_Z)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.CPOINT_Z)

            System.Windows.Forms.Application.DoEvents()

            'CPOINT I

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.CPOINT_I)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.CPOINT_I)

            'CPOINT J

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.CPOINT_J)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.CPOINT_J)

            'CPOINT K

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.CPOINT_K)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.CPOINT_K)
        End If

    End Sub

    ''' <summary>
    ''' Copies a generic feature into a new command of the same type at the end of CMDs2, with Cmd1
    ''' already holding the source. Compared with CasoConstructedFeatures it has no reference or
    ''' offset loops, no TARG points and no start point, but it also copies the measured diameter.
    ''' </summary>
    Public Sub CasoGenericFeature()
        'This option convert generic feature like CIRC to CIRC

        CMDs2.Add(Cmd1.Type, True)
        Cmd2 = CMDs2.LastCommand
        Cmd2.ID = Cmd1.ID
        '----------------------------------
        'Feature----------------------------
        '----------------------------------
        System.Windows.Forms.Application.DoEvents()


        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.GEN_FEAT_TYPE)
        ' The generic feature type is copied first, before any geometry.
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.GEN_FEAT_TYPE)

        '----------------------------------
        'Geometry---------------------------
        '----------------------------------
        'THEO
        Cmd1.FeatureCommand.GetPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        ' Only the THEO and MEAS centroids are written; unlike the constructed case, the
        ' theoretical values are not also written as TARG.
        Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        'MEAS
        Cmd1.FeatureCommand.GetPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        System.Windows.Forms.Application.DoEvents()

        '--------------------------------
        'From here just for CIRC
        '--------------------------------
        'THEO
        Cmd1.FeatureCommand.GetPoint(FPOINT_TYPES.FPOINT_ENDPOINT, FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        ' The end point goes through the same X1, Y1, Z1 scratch values, so each PutPoint has to
        ' follow its own GetPoint.
        Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_ENDPOINT, FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        'MEAS
        Cmd1.FeatureCommand.GetPoint(FPOINT_TYPES.FPOINT_ENDPOINT, FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_ENDPOINT, FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        '--------------------------------
        System.Windows.Forms.Application.DoEvents()

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.GEN_ALIGN_TYPE)
        ' Alignment type, inside/outside type and both diameters are copied as text into the same
        ' field on each side; each RetVal is overwritten by the next write and not checked.
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.GEN_ALIGN_TYPE)

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.INOUT_TYPE)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.INOUT_TYPE)

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_DIAM)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_DIAM)

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.MEAS_DIAM)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_DIAM)
    End Sub
End Module
