' Converts contact-probe features held in the shared command Cmd1 into laser features added to the
' PC-DMIS command list CMDs2, working through module-level state (Cmd2, CmdMemory, InVal, RetVal,
' ct1 and several flags). CasoPointCloud adds one POINTCLOUD named NewPointCloudName, framed by
' comment lines, and sets PointCloudCreated. CasoPlaneLine expands a contact plane or line into
' one laser surface point per hit and then adds a best-fit plane or line that references those
' points. CasoSlots builds a single laser slot from a contact slot. The cloud must exist before
' the other two run if the new features are to get it as REF_ID, which they set only when
' GlobalConversionType is 1.
Option Strict Off
Option Explicit On

Partial Module Procedures



    ''' <summary>
    ''' Does anything only while a cloud is requested and none has been made yet. Setting
    ''' PointCloudCreated inside makes every later call a no-op, so at most one cloud block is
    ''' added. The block is two "**" comments, the banner, two "**" comments, the cloud, then three
    ''' "**" comments.
    ''' </summary>
    Public Sub CasoPointCloud()
        Try
            If CreateNewPointCloud = True And PointCloudCreated = False Then
                ' Starts from the current last command, so the whole block lands at the end of the
                ' target program.
                Cmd2 = CMDs2.LastCommand
                For ct1 = 1 To 2
                    ' Before each add, the insertion point is moved after the command just
                    ' created, which keeps the block in order.
                    CMDs2.InsertionPointAfter(Cmd2)
                    Cmd2 = CMDs2.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                    With Cmd2.CommentCommand
                        .CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                        'Estimulo para que se lea este comentario (Del NC al PCDLRN redunda pero es la manera de no cometer error)
                        .Comment = "**"
                    End With
                    Cmd2.SetMasterArm()
                    Cmd2.ReDraw()
                    ' DoEvents after every redraw lets the form repaint and process messages
                    ' between the automation calls.
                    System.Windows.Forms.Application.DoEvents()
                Next ct1
                Cmd2 = CMDs2.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                Cmd2.SetMasterArm()
                With Cmd2.CommentCommand
                    .CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                    'Estimulo para que se lea este comentario (Del NC al PCDLRN redunda pero es la manera de no cometer error)
                    .Comment = "**          N E W      P O I N T C L O U D"
                End With
                Cmd2.ReDraw()
                System.Windows.Forms.Application.DoEvents()
                For ct1 = 1 To 2
                    CMDs2.InsertionPointAfter(Cmd2)
                    Cmd2 = CMDs2.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                    With Cmd2.CommentCommand
                        .CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                        'Estimulo para que se lea este comentario (Del NC al PCDLRN redunda pero es la manera de no cometer error)
                        .Comment = "**"
                    End With
                    Cmd2.SetMasterArm()
                    Cmd2.ReDraw()
                    System.Windows.Forms.Application.DoEvents()
                Next ct1
                CMDs2.InsertionPointAfter(Cmd2)
                Cmd2 = CMDs2.Add(PCDLRN.OBTYPE.POINTCLOUD, True)
                ' The cloud's ID is the name that CasoPlaneLine and CasoSlots later write into
                ' REF_ID.
                Cmd2.ID = NewPointCloudName
                PointCloudCreated = True
                Cmd2.SetMasterArm()
                Cmd2.ReDraw()
                System.Windows.Forms.Application.DoEvents()
                For ct1 = 1 To 3
                    CMDs2.InsertionPointAfter(Cmd2)
                    Cmd2 = CMDs2.Add(PCDLRN.OBTYPE.SET_COMMENT, True)
                    With Cmd2.CommentCommand
                        .CommentType = PCDLRN.ENUM_PCD_COMMENT_TYPES.PCD_COMMENT_DOCUMENTATION
                        'Estimulo para que se lea este comentario (Del NC al PCDLRN redunda pero es la manera de no cometer error)
                        .Comment = "**"
                    End With
                    Cmd2.SetMasterArm()
                    Cmd2.ReDraw()
                    System.Windows.Forms.Application.DoEvents()
                Next ct1
            End If
        Catch EX As Exception
            ' Errors are shown in a dialog and swallowed. If the failure comes before
            ' PointCloudCreated is set, the flag stays False and a later call starts the block
            ' again.
            MessageBox.Show(EX.Message, "Procedures - CasoPointCloud()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub


    ''' <summary>
    ''' Needs CMD_Start_GRP set, and CmdMemory(0) holding the source feature, whose ID names the
    ''' results. CmdMemory must have room for TotalBruto + 1 entries.
    ''' </summary>
    Public Sub CasoPlaneLine()
        Dim Hits As Long = 0
        Dim Rows As Long = 0
        Dim TotalBruto As Long = 0
        Dim ThicknessNro As String = ""

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.N_HITS, 0)
        ' CShort throws if the hit count is not numeric or is above 32767.
        Hits = CShort(InVal)
        If Cmd1.Type = PCDLRN.OBTYPE.CONTACT_PLANE_FEATURE Then
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.N_ROWS, 0)
            Rows = CShort(InVal)
            ' A plane with 4 hits in each of 3 rows gives 12 points. For a line, only the hit
            ' count is used.
            TotalBruto = Hits * Rows
        Else
            TotalBruto = Hits
        End If

        ' New points go directly after the group start command.
        CMDs2.InsertionPointAfter(CMD_Start_GRP)
        System.Windows.Forms.Application.DoEvents()

        ' ct1 runs from 1 and doubles as the hit index into the source's per-hit fields. When
        ' TotalBruto is 0, no points are made and the construction gets no references.
        For ct1 = 1 To TotalBruto
            CMDs2.Add(PCDLRN.OBTYPE.LASER_SURFACE_POINT_FEATURE, True)
            Cmd2 = CMDs2.CurrentCommand
            ' For a source named PLN1 this gives PLN1_PT_1, PLN1_PT_2 and so on.
            Cmd2.ID = CmdMemory(0).ID & "_PT_" & ct1
            Cmd2.FeatureCommand.AutoPH9 = False
            System.Windows.Forms.Application.DoEvents()

            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
            ThicknessNro = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS, 0)

            ' A thickness of "0" is written as "none" using the keyword for the PC-DMIS language,
            ' ESPESOR_NING or THICKNESS_NONE. For any other language code only the value 0 is
            ' written. Otherwise both the value and the type are copied from the source.
            If ThicknessNro = "0" Then
                If strPCDMISLanguage = "ES" Then
                    RetVal = Cmd2.PutText("ESPESOR_NING", PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
                End If
                If strPCDMISLanguage = "EN" Then
                    RetVal = Cmd2.PutText("THICKNESS_NONE", PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
                End If
                RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS, 0)
            Else
                InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS, 0)
                RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS, 0)
                InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
                RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
            End If

            ' Theoretical coordinates go to both THEO and TARG; measured coordinates are read
            ' separately into MEAS.
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_X, ct1)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEO_X, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.TARG_X, 0)
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.MEAS_X, ct1)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.MEAS_X, 0)
            System.Windows.Forms.Application.DoEvents()

            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_Y, ct1)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEO_Y, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.TARG_Y, 0)
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.MEAS_Y, ct1)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.MEAS_Y, 0)

            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_Z, ct1)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEO_Z, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.TARG_Z, 0)
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.MEAS_Z, ct1)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.MEAS_Z, 0)
            System.Windows.Forms.Application.DoEvents()

            ' The vector differs from the coordinates: the source's theoretical IJK fills THEO,
            ' MEAS and TARG alike.
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_I, ct1)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEO_I, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.MEAS_I, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.TARG_I, 0)

            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_J, ct1)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEO_J, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.MEAS_J, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.TARG_J, 0)

            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.THEO_K, ct1)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEO_K, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.MEAS_K, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.TARG_K, 0)
            System.Windows.Forms.Application.DoEvents()


            ' These three fields are read at index 0, so every point gets the same values.
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDX, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDX, 0)
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDY, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDY, 0)
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDZ, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDZ, 0)
            System.Windows.Forms.Application.DoEvents()

            ' The snap keyword, YES or SI, depends on the PC-DMIS language. Any other code leaves
            ' snap unset.
            If strPCDMISLanguage = "EN" Then
                RetVal = Cmd2.PutText("YES", PCDLRN.ENUM_FIELD_TYPES.SNAP_TYPE, 0)
            End If
            If strPCDMISLanguage = "ES" Then
                RetVal = Cmd2.PutText("SI", PCDLRN.ENUM_FIELD_TYPES.SNAP_TYPE, 0)
            End If
            RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.THEO_DEPTH, 0)

            ' The rest are fixed laser settings: overscan 2, scan mode 3B, NORMAL sensitivity,
            ' clip distances 100/0/0/100.
            RetVal = Cmd2.PutText("2", PCDLRN.ENUM_FIELD_TYPES.LASER_STRIPE_OVERSCAN, 0)
            System.Windows.Forms.Application.DoEvents()

            RetVal = Cmd2.PutText("3B", PCDLRN.ENUM_FIELD_TYPES.SCAN_MODE, 0)
            RetVal = Cmd2.PutText("NORMAL", PCDLRN.ENUM_FIELD_TYPES.SENSITIVITY_MODE, 0)

            RetVal = Cmd2.PutText("100", PCDLRN.ENUM_FIELD_TYPES.LASER_CLIP_UP_DIST, 0)
            RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.LASER_CLIP_LOW_DIST, 0)
            RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.LASER_CLIP_LEFT_DIST, 0)
            RetVal = Cmd2.PutText("100", PCDLRN.ENUM_FIELD_TYPES.LASER_CLIP_RIGHT_DIST, 0)
            System.Windows.Forms.Application.DoEvents()

            ' Auto clipping uses 2 and 3. Otherwise the user's HCSurfacePoints and VCSurfacePoints
            ' values are written.
            If ClippingParametersAuto = True Then
                RetVal = Cmd2.PutText("2", PCDLRN.ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING, 0)
                RetVal = Cmd2.PutText("3", PCDLRN.ENUM_FIELD_TYPES.VERTICAL_CLIPPING, 0)
            Else
                RetVal = Cmd2.PutText(CStr(HCSurfacePoints), PCDLRN.ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING, 0)
                RetVal = Cmd2.PutText(CStr(VCSurfacePoints), PCDLRN.ENUM_FIELD_TYPES.VERTICAL_CLIPPING, 0)
            End If

            If PointCloudCreated = True And GlobalConversionType = 1 Then
                RetVal = Cmd2.PutText(NewPointCloudName, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 0)
            End If

            ' Kept so the constructed feature below can list each point by ID.
            CmdMemory(ct1) = Cmd2
        Next ct1

        ' The construction goes after the last command, after every point just added. Only plane
        ' and line sources add one.
        CMDs2.InsertionPointAfter(CMDs2.LastCommand)
        If Cmd1.Type = PCDLRN.OBTYPE.CONTACT_PLANE_FEATURE Then
            CMDs2.Add(PCDLRN.OBTYPE.CONST_BF_PLANE, True)
        End If
        If Cmd1.Type = PCDLRN.OBTYPE.CONTACT_LINE_FEATURE Then
            CMDs2.Add(PCDLRN.OBTYPE.CONST_BF_LINE, True)
        End If

        System.Windows.Forms.Application.DoEvents()
        Cmd2 = CMDs2.LastCommand
        ' The construction takes the source feature's ID, so later references to that name resolve
        ' to the best-fit result.
        Cmd2.ID = CmdMemory(0).ID

        ' If PutText reports failure for "3D", "D3" is tried as the alternative keyword.
        RetVal = Cmd2.PutText("3D", PCDLRN.ENUM_FIELD_TYPES.TWO_D_THREE_D_TYPE, 0)
        If RetVal = False Then
            RetVal = Cmd2.PutText("D3", PCDLRN.ENUM_FIELD_TYPES.TWO_D_THREE_D_TYPE, 0)
        End If
        System.Windows.Forms.Application.DoEvents()

        For ct1 = 1 To TotalBruto
            ' Point ct1 becomes reference number ct1 of the construction, and its slot is released
            ' once used.
            RetVal = Cmd2.PutText(CmdMemory(ct1).ID, PCDLRN.ENUM_FIELD_TYPES.REF_ID, ct1)
            CmdMemory(ct1) = Nothing
            System.Windows.Forms.Application.DoEvents()
        Next ct1

        CMD_End_GRP = Nothing

        ' The start group's details are hidden before the group references are cleared.
        RetVal = CMD_Start_GRP.PutText("NO", PCDLRN.ENUM_FIELD_TYPES.SHOW_DETAILS, 0)
        CMD_Start_GRP.ReDraw()
        CMD_Start_GRP = Nothing

        ' This clears CmdMemory(0) too, so the caller must set it again before the next call.
        For ct1 = 0 To TotalBruto
            CmdMemory(ct1) = Nothing
        Next ct1
    End Sub


    ''' <summary>
    ''' Makes one laser slot, round or square to match the source, with the source's ID. It copies
    ''' thickness, three points, size, in/out type and laser settings.
    ''' </summary>
    Public Sub CasoSlots()
        Dim ThicknessNro As String = ""

        If Cmd1.Type = PCDLRN.OBTYPE.CONTACT_SLOT_ROUND_FEATURE Then
            CMDs2.Add(PCDLRN.OBTYPE.LASER_SLOT_FEATURE, True)
        End If
        If Cmd1.Type = PCDLRN.OBTYPE.CONTACT_SLOT_SQUARE_FEATURE Then
            CMDs2.Add(PCDLRN.OBTYPE.LASER_SLOT_SQUARE_FEATURE, True)
        End If
        Cmd2 = CMDs2.LastCommand
        Cmd2.ID = Cmd1.ID
        Cmd2.FeatureCommand.AutoPH9 = False

        System.Windows.Forms.Application.DoEvents()
        'Control del Espesor da error de pcdlrn, para casos sin espesor, pero que estaba 
        'contemplado el caso en el conversor
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
        ' Thickness is handled as in CasoPlaneLine: a "0" becomes the language's "none" keyword.
        ThicknessNro = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS, 0)

        If ThicknessNro = "0" Then
            If strPCDMISLanguage = "ES" Then
                RetVal = Cmd2.PutText("ESPESOR_NING", PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
            End If
            If strPCDMISLanguage = "EN" Then
                RetVal = Cmd2.PutText("THICKNESS_NONE", PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
            End If
            RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS, 0)
        Else
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS, 0)
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
        End If


        'PUNTO CENTROID
        Cmd1.FeatureCommand.GetPoint(PCDLRN.FPOINT_TYPES.FPOINT_CENTROID, PCDLRN.FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        ' For each point, the theoretical value fills THEO and TARG, then the measured value is
        ' read again into MEAS. X1, Y1 and Z1 are shared module variables, overwritten on each
        ' read.
        Cmd2.FeatureCommand.PutPoint(PCDLRN.FPOINT_TYPES.FPOINT_CENTROID, PCDLRN.FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(PCDLRN.FPOINT_TYPES.FPOINT_CENTROID, PCDLRN.FDATA_DATASET.FDATA_TARG, X1, Y1, Z1)
        Cmd1.FeatureCommand.GetPoint(PCDLRN.FPOINT_TYPES.FPOINT_CENTROID, PCDLRN.FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(PCDLRN.FPOINT_TYPES.FPOINT_CENTROID, PCDLRN.FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        'PUNTO 1
        Cmd1.FeatureCommand.GetPoint(1, PCDLRN.FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(1, PCDLRN.FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(1, PCDLRN.FDATA_DATASET.FDATA_TARG, X1, Y1, Z1)
        Cmd1.FeatureCommand.GetPoint(1, PCDLRN.FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(1, PCDLRN.FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)

        System.Windows.Forms.Application.DoEvents()
        '2002
        Cmd1.FeatureCommand.GetPoint(2002, PCDLRN.FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        ' Point index 2002 is copied the same way as the centroid and point 1.
        Cmd2.FeatureCommand.PutPoint(2002, PCDLRN.FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(2002, PCDLRN.FDATA_DATASET.FDATA_TARG, X1, Y1, Z1)
        Cmd1.FeatureCommand.GetPoint(2002, PCDLRN.FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(2002, PCDLRN.FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)

        Cmd2.FeatureCommand.TheoDiam = Cmd1.FeatureCommand.TheoDiam
        ' The measured diameter and length are set from the source's theoretical values, not its
        ' measured ones.
        Cmd2.FeatureCommand.MeasDiam = Cmd1.FeatureCommand.TheoDiam
        Cmd2.FeatureCommand.TheoLength = Cmd1.FeatureCommand.TheoLength
        Cmd2.FeatureCommand.MeasLength = Cmd1.FeatureCommand.TheoLength
        System.Windows.Forms.Application.DoEvents()

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDX, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDX, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDY, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDY, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDZ, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDZ, 0)

        System.Windows.Forms.Application.DoEvents()
        RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.THEO_DEPTH, 0)

        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.INOUT_TYPE, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.INOUT_TYPE, 0)

        ' Slots use overscan 3, against 2 for surface points. Auto clipping uses 2.5 and 3;
        ' otherwise ClippingParametersNotAuto2DFeatures sets clipping.
        RetVal = Cmd2.PutText("3", PCDLRN.ENUM_FIELD_TYPES.LASER_STRIPE_OVERSCAN, 0)
        If ClippingParametersAuto = True Then
            RetVal = Cmd2.PutText("2.5", PCDLRN.ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING, 0)
            RetVal = Cmd2.PutText("3", PCDLRN.ENUM_FIELD_TYPES.VERTICAL_CLIPPING, 0)
        Else
            ClippingParametersNotAuto2DFeatures()
        End If

        System.Windows.Forms.Application.DoEvents()
        RetVal = Cmd2.PutText("100", PCDLRN.ENUM_FIELD_TYPES.LASER_CLIP_UP_DIST, 0)
        RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.LASER_CLIP_LOW_DIST, 0)
        RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.LASER_CLIP_LEFT_DIST, 0)
        RetVal = Cmd2.PutText("100", PCDLRN.ENUM_FIELD_TYPES.LASER_CLIP_RIGHT_DIST, 0)

        System.Windows.Forms.Application.DoEvents()
        ' The scan mode follows the larger of diameter and length: under 15 gives 3A, 15 to 45
        ' gives 2A, above 45 gives 1A. For example, diameter 10 and length 30 go by 30 and give
        ' 2A.
        If Cmd2.FeatureCommand.TheoDiam >= Cmd2.FeatureCommand.TheoLength Then

            If Cmd2.FeatureCommand.TheoDiam < 15 Then
                RetVal = Cmd2.PutText("3A", PCDLRN.ENUM_FIELD_TYPES.SCAN_MODE, 0)
            ElseIf Cmd2.FeatureCommand.TheoDiam >= 15 And Cmd2.FeatureCommand.TheoDiam <= 45 Then
                RetVal = Cmd2.PutText("2A", PCDLRN.ENUM_FIELD_TYPES.SCAN_MODE, 0)
            Else
                RetVal = Cmd2.PutText("1A", PCDLRN.ENUM_FIELD_TYPES.SCAN_MODE, 0)
            End If
        Else
            If Cmd2.FeatureCommand.TheoLength < 15 Then
                RetVal = Cmd2.PutText("3A", PCDLRN.ENUM_FIELD_TYPES.SCAN_MODE, 0)
            ElseIf Cmd2.FeatureCommand.TheoLength >= 15 And Cmd2.FeatureCommand.TheoLength <= 45 Then
                RetVal = Cmd2.PutText("2A", PCDLRN.ENUM_FIELD_TYPES.SCAN_MODE, 0)
            Else
                RetVal = Cmd2.PutText("1A", PCDLRN.ENUM_FIELD_TYPES.SCAN_MODE, 0)
            End If
        End If

        RetVal = Cmd2.PutText("NORMAL", PCDLRN.ENUM_FIELD_TYPES.SENSITIVITY_MODE, 0)

        ' The slot is tied to the new cloud under the same condition as the surface points.
        If PointCloudCreated = True And GlobalConversionType = 1 Then
            RetVal = Cmd2.PutText(NewPointCloudName, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 0)
        End If
    End Sub



End Module
