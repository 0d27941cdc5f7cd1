' Rebuilds commands from a source part program in a destination program. Each Caso routine reads
' the source command from Cmd1, adds a command of the same type to CMDs2, and copies fields across
' by field type and index through GetText and PutText, leaving the new command in Cmd2. Several
' loops walk indexed fields until the source returns empty text. Commands that cannot be copied
' completely append a line to the conversion log and set WarningsFound. CasoContacts instead turns
' contact hits into laser surface points, chained through HitCounter and CmdMemory. Some commands
' are copied whole through the edit windows' clipboard, and the inside-scan variants hand the new
' command back through a ByRef argument so the caller can place later commands after it.
Imports PCDLRN
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Math

Partial Module Procedures

    '***********************************************************************************************************************************************************
    '* MAIN FUNCTION TO SCAN ALL THE COMMANDS IN THE CURRENTLY OPEN PART PROGRAM - THROUGH THE COMMANDS ARRAY
    '***********************************************************************************************************************************************************

    '***********************************************************************************************************************************************************
    '* POINTCLOUD ADD PARTPROGRAM
    '***********************************************************************************************************************************************************

    Public Sub CasoPointcloudAlign()
        ' The new command is added with the source's type and then read back from LastCommand, so
        ' Cmd2 is always the command just appended to the end of the destination list.
        CMDs2.Add(Cmd1.Type, True)
        Cmd2 = CMDs2.LastCommand

        ' The reference id is read at index 1 while SHOW_DETAILS uses index 0, so each field keeps
        ' the index the source command uses for it.
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.REF_ID, 1)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.REF_ID, 1)

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SHOW_DETAILS, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SHOW_DETAILS, 0)

        ' Copies one theoretical and measured point set per index, starting at 1 and capped at
        ' 1000; with three pairs in the source, indices 1 to 3 are copied and the empty THEO_X at
        ' index 4 ends the loop.
        For ct1 = 1 To 1000
            ' DoEvents lets pending window messages run during the long run of field copies.
            System.Windows.Forms.Application.DoEvents()
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_X, ct1)
            ' Only THEO_X decides the end of the list, so the other fields at an index are copied
            ' without being checked for emptiness.
            If InVal = "" Then
                Exit For
            End If


            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_X, ct1)

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_Y, ct1)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_Y, ct1)

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_Z, ct1)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_Z, ct1)

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_I, ct1)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_I, ct1)

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_J, ct1)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_J, ct1)
            System.Windows.Forms.Application.DoEvents()

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_K, ct1)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_K, ct1)


            ' The measured values go to the same index as their theoretical values, keeping each
            ' pair together in the destination.
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.MEAS_X, ct1)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_X, ct1)

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.MEAS_Y, ct1)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_Y, ct1)
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.MEAS_Z, ct1)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MEAS_Z, ct1)
        Next

    End Sub

    '***********************************************************************************************************************************************************
    '* THERMAL COMPENSATION COMMAND. AVISO PARA QUE EDITE MANUALMENTE EL COMANDO
    '***********************************************************************************************************************************************************

    Public Sub CasoThermalComp()

        CMDs2.Add(Cmd1.Type, True)
        Cmd2 = CMDs2.LastCommand

        'COMMON STARTER CODE FOR AXIS AND POINT DATA


        For ct1 = 1 To 3
            System.Windows.Forms.Application.DoEvents()
            ' ORIGIN is copied at indices 1 to 3 with no emptiness check, so all three slots are
            ' always written.
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.ORIGIN, ct1)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.ORIGIN, ct1)

        Next

        ' The material coefficient goes through the TempCompCommand object rather than through
        ' GetText and PutText.
        InVal = Cmd1.TempCompCommand.MaterialCoefficient
        Cmd2.TempCompCommand.MaterialCoefficient = InVal

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.REF_TEMP, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.REF_TEMP, 0)

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.HIGH_THRESHOLD, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.HIGH_THRESHOLD, 0)
        System.Windows.Forms.Application.DoEvents()

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.LOW_THRESHOLD, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.LOW_THRESHOLD, 0)

        ' The sensor list and the temperature fields are single values, all at index 0.
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SENSOR_LIST, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SENSOR_LIST, 0)

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.TEMPX, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.TEMPX, 0)
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.TEMPY, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.TEMPY, 0)
        System.Windows.Forms.Application.DoEvents()
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.TEMPZ, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.TEMPZ, 0)
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.TEMPP, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.TEMPP, 0)

        'COMMON CODE ENDING

        Microsoft.VisualBasic.FileOpen(100, ConversionLogFileName, Microsoft.VisualBasic.OpenMode.Append)
        ' The compensation method is not among the copied fields, so the user is told in the log
        ' to set it by hand.
        PrintLine(100, "TEMP COMP COMMAND FOUND. " & "Please edit the command and select the option for Compensation Method. ")
        ' File number 100 is closed right after the line is written, so each warning reaches the
        ' log at once and the number is free for the next warning.
        FileClose(100)
        ' WarningsFound records that at least one command needs manual attention after the
        ' conversion.
        WarningsFound = True
        Exit Sub

    End Sub

    '***********************************************************************************************************************************************************
    '* LOOP START COMMAND
    '***********************************************************************************************************************************************************

    Public Sub CasoLoopStart()

        CMDs2.Add(Cmd1.Type, True)
        Cmd2 = CMDs2.LastCommand
        'It is essential to assign the destination command ID and label to avoid linked sub issues
        'This is for the case of programming translations
        Cmd2.ID = Cmd1.ID

        'COMMON STARTER CODE FOR AXIS AND POINT DATA

        System.Windows.Forms.Application.DoEvents()
        ' START_NUM and END_NUM set the loop's range and are copied at index 0 before the indexed
        ' skip list.
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SHOW_IDS, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SHOW_IDS, 0)
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.START_NUM, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.START_NUM, 0)
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.END_NUM, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.END_NUM, 0)

        ' SKIP_NUM entries are copied from index 1 until the first empty one, up to 1000; two skip
        ' values copy indices 1 and 2, then index 3 comes back empty.
        For ct1 = 1 To 1000
            System.Windows.Forms.Application.DoEvents()

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SKIP_NUM, ct1)

            'Check for when we can't read any more values, and exit the loop

            If InVal = "" Then
                Exit For
            End If

            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SKIP_NUM, ct1)

        Next

        ' The X, Y, Z and angle offsets applied on each pass of the loop are single fields at
        ' index 0.
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.X_OFFSET, 0) : RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.X_OFFSET, 0)
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.Y_OFFSET, 0) : RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.Y_OFFSET, 0)
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.Z_OFFSET, 0) : RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.Z_OFFSET, 0)
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.ANGLE_OFFSET, 0) : RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.ANGLE_OFFSET, 0)

    End Sub

    '***********************************************************************************************************************************************************
    '* CONTROL PAIR BLOCK
    '***********************************************************************************************************************************************************

    Public Sub CasoControlPairs()

        CMDs2.Add(Cmd1.Type, True)
        Cmd2 = CMDs2.LastCommand

        System.Windows.Forms.Application.DoEvents()
        'READING INFORMATION ABOUT THE COMMAND

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.MODE_TYPE, 0)
        ' MODE_TYPE and ID are copied before the label and the expression.
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.MODE_TYPE, 0)

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.ID, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.ID, 0)

        'CONTROL PAIR LABEL TEMPLATE-OUTPUT
        System.Windows.Forms.Application.DoEvents()
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.LABEL_ID, 0)
        ' Spaces in the label become underscores, so a label "LABEL A" is written as "LABEL_A".
        InVal = Replace(InVal, " ", "_")

        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.LABEL_ID, 0)

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SRC_EXPR, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SRC_EXPR, 0)
        ' Besides the SRC_EXPR text, the expression is copied directly through the
        ' FlowControlCommand object, after the text has been written.
        Cmd2.FlowControlCommand.Expression = Cmd1.FlowControlCommand.Expression

    End Sub

    '***********************************************************************************************************************************************************
    '* FUNCTION START SUB COMMAND - ASIGNMENT CARRIED OUT BUT MIGHT BE PROBLEMATIC IN PCDLRN IF THE EXPRESSIONS OR THE VARIABLES ARE AMBIGUOUS OR ALREADY DECLARED
    '***********************************************************************************************************************************************************

    Public Sub CasoStartSub()

        CMDs2.Add(Cmd1.Type, True)
        Cmd2 = CMDs2.LastCommand
        'It is essential to set command ID explicitly for sub types, otherwise the loading will not be possible in PCDLRN
        Cmd2.ID = Cmd1.ID

        'COMMON STARTER CODE FOR AXIS AND POINT DATA

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SUB_NAME, 0)
        ' The subroutine name is copied before the argument list.
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SUB_NAME, 0)

        ' Each index holds one argument, made of its DEST_EXPR, SRC_EXPR and DESCRIPTION; the loop
        ' copies indices from 1 and stops at the first argument whose DEST_EXPR is empty, so any
        ' argument after an empty one is not copied.
        For ct1 = 1 To 1000
            System.Windows.Forms.Application.DoEvents()
            'Check for the destination command to be blank to exit the loop

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.DEST_EXPR, ct1)
            If InVal = "" Then
                Exit For
            End If

            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.DEST_EXPR, ct1)

            'THIS IS EQUALIZED TO A VALUE OR AN EXPRESSION
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SRC_EXPR, ct1)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SRC_EXPR, ct1)

            'IN THE .INI FILE THIS IS THE STATEMENT BEFORE THE "=" SIGN
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.DESCRIPTION, ct1)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.DESCRIPTION, ct1)

        Next

    End Sub

    '***********************************************************************************************************************************************************
    '* FUNCTION CALL SUB COMMAND - ASIGNMENT CARRIED OUT BUT MIGHT BE PROBLEMATIC IN PCDLRN IF THE EXPRESSIONS OR THE VARIABLES ARE AMBIGUOUS OR ALREADY DECLARED
    '***********************************************************************************************************************************************************

    Public Sub CasoCallSub()

        ' The call's ID is copied as in CasoStartSub, and then the subroutine name and the file
        ' that holds it.
        CMDs2.Add(Cmd1.Type, True)
        Cmd2 = CMDs2.LastCommand
        Cmd2.ID = Cmd1.ID ' FOR PROGRAMMING TRANSLATIONS
        'COMMON STARTER CODE FOR AXIS AND POINT DATA


        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SUB_NAME, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SUB_NAME, 0)
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.FILE_NAME, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.FILE_NAME, 0)

        ' Exactly 30 argument slots are copied with no emptiness check, so unused slots are
        ' written with whatever the source returns, and arguments beyond 30 are not copied.
        For ct1 = 1 To 30
            System.Windows.Forms.Application.DoEvents()

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SRC_EXPR, ct1)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SRC_EXPR, ct1)

        Next

    End Sub


    '******************************************************************************************************************************
    '*FILE MANAGEMENT COMMANDS
    '******************************************************************************************************************************

    Public Sub CasoFileManagement()

        CMDs2.Add(Cmd1.Type, True)
        Cmd2 = CMDs2.LastCommand
        Cmd2.ID = Cmd1.ID ' FOR PROGRAMMING TRANSLATIONS
        'READING INFORMATION ABOUT THE COMMAND
        System.Windows.Forms.Application.DoEvents()
        ' FILE_COMMAND_TYPE is copied first; the remaining fields follow at the indices the source
        ' uses.
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.FILE_COMMAND_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.FILE_COMMAND_TYPE, 0)

        ' FILE_NAME is read at indices 1 and 2, so both file name slots are carried over.
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.FILE_NAME, 1)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.FILE_NAME, 1)

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.FILE_NAME, 2)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.FILE_NAME, 2)

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.FILE_POINTER, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.FILE_POINTER, 0)

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.READ_WRITE, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.READ_WRITE, 0)

        System.Windows.Forms.Application.DoEvents()
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.DEST_EXPR, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.DEST_EXPR, 0)
        ' Tries the source expression first and copies SRC_EXPR as plain text only when no
        ' expression comes back.
        InVal = Cmd1.GetExpression(ENUM_FIELD_TYPES.SRC_EXPR, 0)

        If InVal = "" Then
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SRC_EXPR, 0)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SRC_EXPR, 0)
        Else
            ' A non-empty expression is written with SetExpression, so an expression in the source
            ' stays an expression in the destination.
            RetVal = Cmd2.SetExpression(InVal, ENUM_FIELD_TYPES.SRC_EXPR, 0)
        End If

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.DELETE_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.DELETE_TYPE, 0)

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.BUFFER_SIZE_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.BUFFER_SIZE_TYPE, 0)

        ' DELETE_TYPE, BUFFER_SIZE_TYPE and FAIL_ON_EXIST are copied even when they do not apply
        ' to this file operation.
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.FAIL_ON_EXIST, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.FAIL_ON_EXIST, 0)

    End Sub

    '******************************************************************************************************************************
    '*DMIS FILE COMMANDS
    '******************************************************************************************************************************

    Public Sub CasoDMISFile()

        CMDs2.Add(Cmd1.Type, True)
        Cmd2 = CMDs2.LastCommand

        'READING INFORMATION ABOUT THE COMMAND
        System.Windows.Forms.Application.DoEvents()
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.FILE_POINTER, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.FILE_POINTER, 0)

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.READ_WRITE, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.READ_WRITE, 0)

        ' SRC_EXPR is copied at indices 0 and 1 before the single DEST_EXPR.
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SRC_EXPR, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SRC_EXPR, 0)
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.SRC_EXPR, 1)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.SRC_EXPR, 1)

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.DEST_EXPR, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.DEST_EXPR, 0)
        'RESULT BLOCK



        For ct1 = 0 To 1000
            System.Windows.Forms.Application.DoEvents()

            ' This loop starts at index 0. Each FIELD_WIDTH is written before it is checked, so
            ' the empty value at the ending index is also written to the destination.
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.FIELD_WIDTH, ct1)


            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.FIELD_WIDTH, ct1)



            ' DIGIT_COUNT is copied only for indices whose FIELD_WIDTH is non-empty; a single
            ' format pair at index 0 copies index 0, then writes the empty index 1 and stops.
            If InVal = "" Then
                Exit For
            End If

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.DIGIT_COUNT, ct1)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.DIGIT_COUNT, ct1)

        Next


        'COMMON CODE ENDING


    End Sub

    ''' <summary>
    ''' Turns one contact hit into a laser surface point, but only while the next feature is flagged
    ''' as a measured plane, line or set. CmdMemory(0) must already hold a command, because its ID
    ''' names every point created here.
    ''' </summary>
    Public Sub CasoContacts()

        If NextFeatureIsMeasPlane = True Or NextFeatureIsMeasLine = True Or NextFeatureIsMeasSET = True Then
            System.Windows.Forms.Application.DoEvents()
            ' The first point goes right after CMD_Start_GRP. Each later point goes after the
            ' point stored for the previous hit, so the points stay in hit order.
            CMDs2.InsertionPointAfter(CMD_Start_GRP)
            ' Example: on the first hit HitCounter goes from 0 to 1 and the insertion point stays
            ' after CMD_Start_GRP; on the second it becomes 2 and the point goes after
            ' CmdMemory(1).
            HitCounter = HitCounter + 1
            If HitCounter > 1 Then
                CMDs2.InsertionPointAfter(CmdMemory(HitCounter - 1))
            End If
            'This creation is done before the properties are actually set. That is why the 'construction dialogue' appears in the constructor. Interesting.
            CMDs2.Add(OBTYPE.LASER_SURFACE_POINT_FEATURE, True)
            ' The point is inserted mid-list, so Cmd2 is taken from CurrentCommand rather than
            ' LastCommand.
            Cmd2 = CMDs2.CurrentCommand

            ' A first command with ID "PLN1" gives points named "PLN1_PT_1", "PLN1_PT_2" and so
            ' on.
            Cmd2.ID = CmdMemory(0).ID & "_PT_" & HitCounter
            Cmd2.FeatureCommand.AutoPH9 = False
            System.Windows.Forms.Application.DoEvents()

            ' The thickness type keyword depends on the language setting; any value other than
            ' "ES" or "EN" leaves the thickness type as the new command created it.
            If strPCDMISLanguage = "ES" Then

                RetVal = Cmd2.PutText("ESPESOR_NING", ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)

            End If

            If strPCDMISLanguage = "EN" Then

                RetVal = Cmd2.PutText("THICKNESS_NONE", ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)

            End If

            RetVal = Cmd2.PutText("0", ENUM_FIELD_TYPES.F_THICKNESS, 0)
            System.Windows.Forms.Application.DoEvents()

            'GETTING DATA VALUES
            Cmd1.FeatureCommand.GetPoint(PCDLRN.FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
            ' The theoretical centroid is written to both the theoretical and the target data
            ' sets.
            Cmd2.FeatureCommand.PutPoint(PCDLRN.FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
            'FOR A LINE OPERATION THE TARGET APPEARS IN THE CLIPBOARD AS A POINT AS WELL
            Cmd2.FeatureCommand.PutPoint(PCDLRN.FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_TARG, X1, Y1, Z1)
            Cmd1.FeatureCommand.GetPoint(PCDLRN.FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
            Cmd2.FeatureCommand.PutPoint(PCDLRN.FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
            System.Windows.Forms.Application.DoEvents()
            ' The point of type 1 is copied the same way as the centroid: theoretical to
            ' theoretical and target, measured to measured.
            Cmd1.FeatureCommand.GetPoint(CType(1, PCDLRN.FPOINT_TYPES), FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
            Cmd2.FeatureCommand.PutPoint(CType(1, PCDLRN.FPOINT_TYPES), FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
            Cmd2.FeatureCommand.PutPoint(CType(1, PCDLRN.FPOINT_TYPES), FDATA_DATASET.FDATA_TARG, X1, Y1, Z1)
            Cmd1.FeatureCommand.GetPoint(CType(1, PCDLRN.FPOINT_TYPES), FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)

            Cmd2.FeatureCommand.PutPoint(CType(1, PCDLRN.FPOINT_TYPES), FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
            ' The RMEASFEATID fields for X, Y and Z are copied as text at index 0.
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.RMEASFEATIDX, 0)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.RMEASFEATIDX, 0)

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.RMEASFEATIDY, 0)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.RMEASFEATIDY, 0)

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.RMEASFEATIDZ, 0)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.RMEASFEATIDZ, 0)



            System.Windows.Forms.Application.DoEvents()

            ' The snap keyword is also chosen by language, with the same two cases as the
            ' thickness type.
            If strPCDMISLanguage = "EN" Then
                RetVal = Cmd2.PutText("YES", ENUM_FIELD_TYPES.SNAP_TYPE, 0)


            End If

            If strPCDMISLanguage = "ES" Then
                RetVal = Cmd2.PutText("SI", ENUM_FIELD_TYPES.SNAP_TYPE, 0)


            End If


            ' Depth, overscan, scan mode, sensitivity and clip distances are fixed values, not
            ' read from the source command.
            RetVal = Cmd2.PutText("0", ENUM_FIELD_TYPES.THEO_DEPTH, 0)
            RetVal = Cmd2.PutText("2", ENUM_FIELD_TYPES.LASER_STRIPE_OVERSCAN, 0)
            System.Windows.Forms.Application.DoEvents()
            RetVal = Cmd2.PutText("3B", ENUM_FIELD_TYPES.SCAN_MODE, 0)

            RetVal = Cmd2.PutText("NORMAL", ENUM_FIELD_TYPES.SENSITIVITY_MODE, 0)
            RetVal = Cmd2.PutText("100", ENUM_FIELD_TYPES.LASER_CLIP_UP_DIST, 0)
            RetVal = Cmd2.PutText("0", ENUM_FIELD_TYPES.LASER_CLIP_LOW_DIST, 0)
            RetVal = Cmd2.PutText("0", ENUM_FIELD_TYPES.LASER_CLIP_LEFT_DIST, 0)
            RetVal = Cmd2.PutText("100", ENUM_FIELD_TYPES.LASER_CLIP_RIGHT_DIST, 0)
            ' Automatic clipping writes fixed values of 2 and 3. Otherwise the user's
            ' HCSurfacePoints and VCSurfacePoints values are used.
            If ClippingParametersAuto = True Then
                RetVal = Cmd2.PutText("2", ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING, 0)
                RetVal = Cmd2.PutText("3", ENUM_FIELD_TYPES.VERTICAL_CLIPPING, 0)
            Else
                RetVal = Cmd2.PutText(HCSurfacePoints, ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING, 0)
                RetVal = Cmd2.PutText(VCSurfacePoints, ENUM_FIELD_TYPES.VERTICAL_CLIPPING, 0)
            End If


            ' The point is tied to the new point cloud only when that cloud exists and
            ' GlobalConversionType is 1; otherwise REF_ID is left unset.
            If PointCloudCreated = True And GlobalConversionType = 1 Then
                RetVal = Cmd2.PutText(NewPointCloudName, ENUM_FIELD_TYPES.REF_ID, 0)
            End If
            ' Storing the point under the current count gives the next hit its insertion point.
            CmdMemory(HitCounter) = Cmd2
        End If

    End Sub

    '***********************************************************************************************************************************************************
    '* MAX ACCELERATIONS COMMANDS
    '***********************************************************************************************************************************************************

    Public Sub CasoAcceleration()

        CMDs2.Add(Cmd1.Type, True)
        Cmd2 = CMDs2.LastCommand

        'COMMON STARTER CODE FOR AXIS AND POINT DATA

        System.Windows.Forms.Application.DoEvents()
        ' The maximum acceleration for each axis is a single field at index 0.
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.F_MAXACCELX, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.F_MAXACCELX, 0)
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.F_MAXACCELY, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.F_MAXACCELY, 0)
        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.F_MAXACCELZ, 0)
        RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.F_MAXACCELZ, 0)


    End Sub


    ''' <summary>
    ''' Copies two work plane and distance pairs, at indices 1 and 2.
    ''' </summary>
    Public Sub CasoClearPlane()

        CMDs2.Add(Cmd1.Type, True)
        Cmd2 = CMDs2.LastCommand

        'COMMON STARTER CODE FOR AXIS AND POINT DATA


        For ct1 = 1 To 2
            System.Windows.Forms.Application.DoEvents()
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.WORK_PLANE, ct1)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.WORK_PLANE, ct1)
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.DISTANCE, ct1)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.DISTANCE, ct1)
        Next

    End Sub

    ''' <summary>
    ''' Appends the move at the end of the destination program and then copies its position.
    ''' </summary>
    Public Sub CasoMachineMoves()

        CMDs2.Add(Cmd1.Type, True)
        Cmd2 = CMDs2.LastCommand
        CopyMachineMove()

    End Sub

    ''' <summary>
    ''' Copies a move met inside a scan to where the scan's points are being placed and hands the
    ''' new command back, so the next scan's points go after it.
    ''' </summary>
    Public Sub CasoMachineMovesInsideAScan(ByRef InsertionPointAfterMove As Command)

        ' Add returns the new command directly. This is used instead of LastCommand because inside
        ' a scan the insertion point may not be at the end.
        Cmd2 = CMDs2.Add(Cmd1.Type, True)
        CopyMachineMove()
        ' The caller gets the new move back and can insert the next scan's points after it.
        InsertionPointAfterMove = Cmd2

    End Sub

    ''' <summary>
    ''' Copies the position of the move in Cmd1 onto the move in Cmd2.
    ''' </summary>
    Private Sub CopyMachineMove()

        'COMMON STARTER CODE FOR AXIS AND POINT DATA

        System.Windows.Forms.Application.DoEvents()

        ' Point and incremental moves copy their whole XYZ position in one assignment.
        If (Cmd1.Type = PCDLRN.OBTYPE.MOVE_POINT) Or (Cmd1.Type = PCDLRN.OBTYPE.MOVE_INCREMENT) Then
            Cmd2.MoveCommand.XYZ = Cmd1.MoveCommand.XYZ
        End If




        ' MOVE_ALL copies its theoretical X, Y and Z and its reference id at index 0.
        If Cmd1.Type = PCDLRN.OBTYPE.MOVE_ALL Then
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_X, 0)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_X, 0)
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_Y, 0)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_Y, 0)
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_Z, 0)
            RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.THEO_Z, 0)
            If CAxisPresent = False Then
                InVal = Cmd1.GetText(ENUM_FIELD_TYPES.REF_ID, 0)
                RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.REF_ID, 0)
            Else
                InVal = Cmd1.GetText(ENUM_FIELD_TYPES.REF_ID, 0)
                ' When a C axis is present, "C0" is appended to the reference id, so "T1" becomes
                ' "T1C0".
                InVal = InVal + "C0"
                RetVal = Cmd2.PutText(InVal, ENUM_FIELD_TYPES.REF_ID, 0)

            End If

        End If

        System.Windows.Forms.Application.DoEvents()

        ' A clear point move gets only a log warning; none of its parameters are copied. Move
        ' types not named in this routine get no field copying at all.
        If Cmd1.Type = PCDLRN.OBTYPE.MOVE_CLEARPOINT Then

            ' Uses the same append-write-close sequence on file number 100 as the thermal
            ' compensation warning.
            Microsoft.VisualBasic.FileOpen(100, ConversionLogFileName, Microsoft.VisualBasic.OpenMode.Append)
            PrintLine(100, "MOVE CLEARPOINT FOUND. " & "Please be sure that clearpoint parameters are correctly set in F10 - Clearpoint tab. Copy it manual from source partprogram")
            FileClose(100)
            WarningsFound = True

        End If

    End Sub

    '***********************************************************************************************************************************************************
    '* COMMANDS COPIED THROUGH THE CLIPBOARD
    '***********************************************************************************************************************************************************

    ''' <summary>
    ''' Copies Cmd1 after the last command of the laser program through the edit windows'
    ''' clipboard and leaves Cmd2 on the pasted command.
    ''' </summary>
    Public Sub CasoCopyPaste_1()

        ' The insertion point is moved to the end, so the paste lands after the last command.
        CMDs2.InsertionPointAfter(CMDs2.LastCommand)
        CopyThroughClipboard()
        Cmd2 = CMDs2.CurrentCommand

    End Sub

    ''' <summary>
    ''' The source must be the active program so SelectCommand picks Cmd1; the paste goes after the
    ''' laser program's insertion point, which then stands on the pasted command.
    ''' </summary>
    Private Sub CopyThroughClipboard()

        ' The source program must be active before its edit window can select and copy Cmd1.
        PCDApp.ActivePartProgram = PCDPP1
        ' The edit window is switched to command mode, to summary mode, and back to command mode
        ' before the selection.
        PCD_EW1.CommandMode()
        PCD_EW1.SummaryMode()
        PCD_EW1.CommandMode()
        ' SelectCommand selects the current command, so Cmd1 has to be made current first.
        CMDs1.SetCurrentCommand(Cmd1)
        PCD_EW1.SelectCommand()
        PCD_EW1.CopySelectedToClipboard()
        ' The destination program must be active before the paste, so the command goes into it and
        ' not back into the source.
        PCDApp.ActivePartProgram = PCDPP2
        PCD_EW2.PasteFromClipboard()

    End Sub

    Public Sub CasoRotAB()
        ' Rotary table moves are copied whole through the clipboard and placed at the end of the
        ' program.
        CasoCopyPaste_1()
    End Sub

    ''' <summary>
    ''' Copies a rotary table move met inside a scan like CasoMachineMovesInsideAScan.
    ''' </summary>
    Public Sub CasoRotABInsideAScan(ByRef InsertionPointAfterMove As Command)
        ' The insertion point is not moved here, so the paste lands wherever the caller placed it.
        CopyThroughClipboard()
        ' The pasted command becomes the caller's new insertion point.
        InsertionPointAfterMove = CMDs2.CurrentCommand
    End Sub

    Public Sub CasoMoveWristOffset()
        ' Wrist offset moves are copied through the clipboard onto the end of the program.
        CasoCopyPaste_1()
    End Sub

    Public Sub CasoMoveExclusive()
        ' Exclusive moves are also copied through the clipboard onto the end of the program.
        CasoCopyPaste_1()
    End Sub

End Module
