' Copies PCDLRN commands field by field. Each routine appends a new command of Cmd1's type to
' CMDs2 and takes it back as Cmd2. It then reads each field of Cmd1 with GetText and writes the
' same text to the same field type and index on Cmd2 with PutText. The routines take no parameters
' and share Cmd1, Cmd2, CMDs2, InVal, RetVal and ct1, so Cmd1 must point at the source command and
' CMDs2 at the target collection before a call, and every call replaces Cmd2. One routine handles
' feature control frame commands and two handle statistics commands, with Application.DoEvents
' calls spread through them so queued window messages keep being processed during the long run of
' calls.
Partial Module Procedures


    Public Sub CasoFeatureControlFrame()
        CMDs2.Add(Cmd1.Type, True)
        ' LastCommand is read right after Add so that Cmd2 is the command just appended; anything
        ' that added to CMDs2 between these two lines would leave Cmd2 pointing at a different
        ' command.
        Cmd2 = CMDs2.LastCommand
        ' The identifier is carried over so the copy keeps the source's ID; the two statistics
        ' routines below do not copy it.
        Cmd2.ID = Cmd1.ID
        ' Reference IDs are read from index 1 upward and copying stops at the first empty text, so
        ' index 0 is never read. For example, if indexes 1 and 2 hold names and index 3 is empty,
        ' two PutText calls run and the loop exits at 3; a source with 1000 filled entries is
        ' copied up to index 1000 with no further check.
        For ct1 = 1 To 1000
            ' DoEvents lets pending window messages run between the COM calls; any handler that
            ' runs here must not reassign Cmd1, Cmd2 or ct1, because the copy carries on with
            ' whatever those variables then hold.
            Application.DoEvents()
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.REF_ID, ct1)
            If InVal = "" Then Exit For
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.REF_ID, ct1)

        Next
        ' Single-valued fields use index 0, and each one is read into InVal and written straight
        ' back, so the text passes through unchanged; RetVal is overwritten by every PutText and
        ' only holds the latest result.
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.GDT_SYMBOL, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.GDT_SYMBOL, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.SIZE_SYMBOL, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SIZE_SYMBOL, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.NOMINAL, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.NOMINAL, 0)
        ' DoEvents is called after every few field pairs rather than after each one, which bounds
        ' how long queued messages wait while keeping the number of extra calls small.
        Application.DoEvents()
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_PLUS_TOL, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.F_PLUS_TOL, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_MINUS_TOL, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.F_MINUS_TOL, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.FCF_RUNOUT_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.FCF_RUNOUT_TYPE, 0)
        ' Unlike the reference loop, this fixed-range loop copies every index whether it is empty
        ' or not. Indexes 0 to 10 of the three line-2 zone and tolerance fields are therefore
        ' always written, 33 PutText calls in all.
        For ct1 = 0 To 10
            Application.DoEvents()
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.UNEQUAL_TOL_ZONE_LINE2, ct1)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.UNEQUAL_TOL_ZONE_LINE2, ct1)
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.UNEQUAL_TOL_LINE2, ct1)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.UNEQUAL_TOL_LINE2, ct1)
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE2_PLUSTOL, ct1)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE2_PLUSTOL, ct1)
        Next
        ' Both datum fields are copied for indexes 0 through 6, seven entries each, again without
        ' stopping on empty text.
        For ct1 = 0 To 6
            Application.DoEvents()
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DIM_RPT_DATUM, ct1)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DIM_RPT_DATUM, ct1)
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DATUM2, ct1)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DATUM2, ct1)
        Next
        ' Axis entries and their nominals use indexes 1 to 3, not 0.
        For ct1 = 1 To 3
            Application.DoEvents()
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.AXIS, ct1)
            ' A source axis reading "<NEW>" is written to the target as "<DEL>" instead of being
            ' copied, and any other text, including empty, is copied as is. For example, axes "X",
            ' "<NEW>", "Z" arrive on Cmd2 as "X", "<DEL>", "Z".
            If InVal = "<NEW>" Then RetVal = Cmd2.PutText("<DEL>", PCDLRN.ENUM_FIELD_TYPES.AXIS, ct1) Else RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.AXIS, ct1)
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.AXIS_NOMINAL, ct1)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.AXIS_NOMINAL, ct1)
        Next
        ' The modifier and MMB size fields for the three datums are read and written at index 1
        ' rather than 0.
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DATUM1_MODIFIER, 1)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DATUM1_MODIFIER, 1)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DATUM2_MODIFIER, 1)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DATUM2_MODIFIER, 1)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DATUM3_MODIFIER, 1)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DATUM3_MODIFIER, 1)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DATUM1_MMB_SIZE, 1)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DATUM1_MMB_SIZE, 1)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DATUM2_MMB_SIZE, 1)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DATUM2_MMB_SIZE, 1)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DATUM3_MMB_SIZE, 1)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DATUM3_MMB_SIZE, 1)
        Application.DoEvents()
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.THEOBF_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEOBF_TYPE, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.WORK_PLANE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.WORK_PLANE, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.GDT_SYMBOL2, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.GDT_SYMBOL2, 0)
        Application.DoEvents()
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE3_PLUSTOL, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE3_PLUSTOL, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.PERUNIT_LENGTH, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.PERUNIT_LENGTH, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.COMPOSITE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.COMPOSITE, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.UNIT_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.UNIT_TYPE, 0)
        ' Graph analysis has two entries here, at indexes 1 and 2.
        For ct1 = 1 To 2
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.GRAPH_ANALYSIS, ct1)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.GRAPH_ANALYSIS, ct1)
        Next
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.TEXT_ANALYSIS, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.TEXT_ANALYSIS, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.ARROW_MULTIPLIER, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.ARROW_MULTIPLIER, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.ARROW_DENSITY, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.ARROW_DENSITY, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.OUTPUT_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.OUTPUT_TYPE, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.GEN_ALIGN_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.GEN_ALIGN_TYPE, 0)
        Application.DoEvents()
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.PROFILE_FORM_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.PROFILE_FORM_TYPE, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.CUSTOMIZED_DRF, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.CUSTOMIZED_DRF, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.FCF_STANDARD_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.FCF_STANDARD_TYPE, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DESCRIPTION2, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DESCRIPTION2, 0)
        ' FEAT_TYPE is the one field in this block taken from index 1; its neighbours all use
        ' index 0.
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.FEAT_TYPE, 1)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.FEAT_TYPE, 1)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LABEL_ID, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LABEL_ID, 0)
        Application.DoEvents()
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.SHOW_DETAILS, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SHOW_DETAILS, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.SHOW_NOMS, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SHOW_NOMS, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.SHOW_OPTIONS, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SHOW_OPTIONS, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.RPT_DIMENSION_TABLES, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.RPT_DIMENSION_TABLES, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DIM_RPT_DATUM, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DIM_RPT_DATUM, 0)
        ' The eleven line-2 tolerance entries, indexes 0 to 10, are copied before the
        ' single-valued line-2 table settings that follow.
        For ct1 = 0 To 10
            Application.DoEvents()
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE2_TOL, ct1)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE2_TOL, ct1)
        Next
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE2_TBLHDR, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE2_TBLHDR, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE2_FEATNAME, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE2_FEATNAME, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE2_UNUSEDZONE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE2_UNUSEDZONE, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE2_OUTTOL, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE2_OUTTOL, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE2_DEV, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE2_DEV, 0)
        Application.DoEvents()
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE2_DEVPERCENT, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE2_DEVPERCENT, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE2_DEVPERCENT_NOM, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE2_DEVPERCENT_NOM, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE2_USE2DEVIATIONS, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE2_USE2DEVIATIONS, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE2_DEVPERCENT2, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE2_DEVPERCENT2, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE2_AXIS, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE2_AXIS, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE2_NOMINAL, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE2_NOMINAL, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE2_MEAS, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE2_MEAS, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE2_MINUSTOL, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE2_MINUSTOL, 0)
        Application.DoEvents()
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE2_MAX, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE2_MAX, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE2_MIN, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE2_MIN, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE2_ISBILATERAL, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE2_ISBILATERAL, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE2_NUMZONES, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE2_NUMZONES, 0)
        ' The line-3 block repeats the line-2 pattern: eleven tolerance entries, followed by the
        ' single-valued table settings at index 0.
        For ct1 = 0 To 10
            Application.DoEvents()
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE3_TOL, ct1)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE3_TOL, ct1)
        Next
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE3_TBLHDR, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE3_TBLHDR, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE3_FEATNAME, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE3_FEATNAME, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE3_UNUSEDZONE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE3_UNUSEDZONE, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE3_OUTTOL, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE3_OUTTOL, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE3_DEV, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE3_DEV, 0)
        Application.DoEvents()
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE3_DEVPERCENT, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE3_DEVPERCENT, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE3_DEVPERCENT_NOM, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE3_DEVPERCENT_NOM, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE3_USE2DEVIATIONS, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE3_USE2DEVIATIONS, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE3_DEVPERCENT2, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE3_DEVPERCENT2, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE3_NOMINAL, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE3_NOMINAL, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE3_MEAS, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE3_MEAS, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE3_MINUSTOL, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE3_MINUSTOL, 0)
        Application.DoEvents()
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE3_MAX, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE3_MAX, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE3_MIN, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE3_MIN, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE3_ISBILATERAL, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE3_ISBILATERAL, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.LINE3_NUMZONES, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.LINE3_NUMZONES, 0)
        ' The datum reference frame header, segment name, shifts along X, Y and Z and rotations
        ' about X, Y and Z are all copied as text at index 0, so no numeric conversion happens on
        ' the way.
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DRF_TBLHDR, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DRF_TBLHDR, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DRF_SEGNAME, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DRF_SEGNAME, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DRF_SHIFTX, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DRF_SHIFTX, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DRF_SHIFTY, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DRF_SHIFTY, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DRF_SHIFTZ, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DRF_SHIFTZ, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DRF_ROTATIONX, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DRF_ROTATIONX, 0)
        Application.DoEvents()
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DRF_ROTATIONY, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DRF_ROTATIONY, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DRF_ROTATIONZ, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DRF_ROTATIONZ, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.SUMMARY_TBLHDR, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SUMMARY_TBLHDR, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DIM_HEADING, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DIM_HEADING, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.SIMULT_EVAL, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SIMULT_EVAL, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DEV_PERPEN_CENTERLINE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DEV_PERPEN_CENTERLINE, 0)
    End Sub

    ''' <summary>
    ''' Copies a statistics command using only three fields: the statistics type, the directory at
    ''' index 0 and the CAD deviation export setting. Unlike CasoStats it copies only the first
    ''' directory entry, and like CasoStats it leaves the ID alone.
    ''' </summary>
    Public Sub CasoXMLStats()
        ' This uses the same append-then-LastCommand pairing as the frame copy, and Cmd2 is
        ' replaced, so a caller that still needs the previous Cmd2 must keep its own reference to
        ' it.
        CMDs2.Add(Cmd1.Type, True)
        Cmd2 = CMDs2.LastCommand
        Application.DoEvents()
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.STATS_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.STATS_TYPE, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.STATS_DIR, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.STATS_DIR, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.EXPORT_CAD_DEV, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.EXPORT_CAD_DEV, 0)
    End Sub
    ''' <summary>
    ''' Copies a statistics command with its type, database type, trace display, every directory
    ''' entry, read and write locks, memory pages, naming and calculation types, data source and
    ''' transfer directory.
    ''' </summary>
    Public Sub CasoStats()
        CMDs2.Add(Cmd1.Type, True)
        Cmd2 = CMDs2.LastCommand
        Application.DoEvents()
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.STATS_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.STATS_TYPE, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.STATS_DB_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.STATS_DB_TYPE, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DISPLAY_TRACE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DISPLAY_TRACE, 0)
        ' Directory entries start at index 0 here and copying stops at the first empty text. A
        ' command with directories at 0 and 1 and nothing at 2 gets two writes, if index 0 is
        ' empty no directory is written at all, and at most 1001 entries are copied.
        For ct1 = 0 To 1000
            Application.DoEvents()
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.STATS_DIR, ct1)
            If InVal = "" Then Exit For
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.STATS_DIR, ct1)
        Next
        ' The lock and memory page settings are passed through as text, so whatever format GetText
        ' returns is exactly what PutText receives.
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DATA_READ_LOCK, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DATA_READ_LOCK, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DATA_WRITE_LOCK, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DATA_WRITE_LOCK, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DATA_MEM_PAGES, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DATA_MEM_PAGES, 0)
        Application.DoEvents()
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.STAT_NAME_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.STAT_NAME_TYPE, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.STAT_CALC_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.STAT_CALC_TYPE, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.STATS_DATASOURCE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.STATS_DATASOURCE, 0)
        Application.DoEvents()
        ' DISPLAY_TRACE index 0 is written a second time here from the same source text, after the
        ' lock, naming and data source fields have been set.
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.DISPLAY_TRACE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.DISPLAY_TRACE, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.TRANSFER_DIR, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.TRANSFER_DIR, 0)
    End Sub
End Module
