' Builds laser point features from existing feature commands in the part program. CasoPoints and
' CasoEdgePoints work the same way: each reads the source command from the shared Cmd1, appends a
' new laser command to CMDs2, and fills that command field by field through PutText and PutPoint.
' Both routines take no parameters and return nothing; they work only on module state. The new
' command is left in Cmd2, and InVal, RetVal and X1/Y1/Z1 are scratch values reused by every copy,
' so each GetPoint must be followed by its PutPoint before the next read. Flags such as
' ConvertFeaturesToEdgePoints and ClippingParametersAuto, the HC/VC/Spacer/Indent settings and the
' point cloud state decide which values are written. UpdateReportVector works separately on a
' command pair passed to it and copies one measured vector across.
Imports System
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports PcdLrn
Imports System.Drawing
Imports System.Math
Imports System.Security.Cryptography
Imports System.Linq
Imports System.Reflection

Partial Module Procedures


    ''' <summary>
    ''' The caller must set Cmd1 to the feature to convert before calling. Afterwards Cmd2 holds the
    ''' new command, and ConvertedFeature says whether it was made as an edge point; that choice
    ''' drives the clipping values and the log warning further down.
    ''' </summary>
    Public Sub CasoPoints() 'IN: CMD TO BE CONVERTED
        'This subroutine converts Point features from Tactile probe to Laser probe by adding a new laser feature in the part program.
        'It also changes the NOM, DEV and LOC vectors to the original ones
        'It will also convert the feature to laser point feature

        System.Windows.Forms.Application.DoEvents()

        'Copy features to Laser features
        If ConvertFeaturesToEdgePoints = True Then
            ' An edge point is created only when ConvertFeaturesToEdgePoints and the source's
            ' ShowIDOnCad are both True. Every other combination gives a surface point with
            ' ConvertedFeature set to False.
            If Cmd1.ShowIDOnCad = True Then
                CMDs2.Add(OBTYPE.LASER_EDGE_POINT_FEATURE, True)
                ConvertedFeature = True
            Else
                CMDs2.Add(OBTYPE.LASER_SURFACE_POINT_FEATURE, True)
                ConvertedFeature = False
            End If
        Else
            CMDs2.Add(OBTYPE.LASER_SURFACE_POINT_FEATURE, True)
            ConvertedFeature = False
        End If
        ' Add appends the new command to the end, so LastCommand returns it; the new command then
        ' takes the source's ID.
        Cmd2 = CMDs2.LastCommand  'O2
        Cmd2.ID = Cmd1.ID

        'Avoid Auto Dimention
        Cmd2.FeatureCommand.AutoPH9 = False
        System.Windows.Forms.Application.DoEvents()

        'Calculem el valor de "thickness"
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
        ' This is a plain string compare, so only the exact text "0" counts as no thickness; a
        ' source value such as "0.000" goes to the Else branch and is copied with its type. If the
        ' language is neither ES nor EN, only the value 0 is written and no thickness type.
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

        ' For edge output the edge thickness is always forced to none and 0, whatever the source
        ' holds. CasoEdgePoints copies the source edge thickness instead.
        If ConvertFeaturesToEdgePoints = True Then
            If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("ESPESOR_NING", PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE_EDGE, 0)
            If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("THICKNESS_NONE", PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE_EDGE, 0)
            Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS_EDGE, 0)
        End If

        System.Windows.Forms.Application.DoEvents()
        ' The theoretical centroid is written to both THEO and TARG, so the target starts equal to
        ' the source nominal, while the measured centroid is read and written on its own. X1, Y1
        ' and Z1 are shared buffers, so each read must come directly before its write.
        Cmd1.FeatureCommand.GetPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_TARG, X1, Y1, Z1)
        Cmd1.FeatureCommand.GetPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        System.Windows.Forms.Application.DoEvents()

        ' The same THEO/TARG/MEAS copy is repeated for point type 1, passed by its numeric value.
        Cmd1.FeatureCommand.GetPoint(CType(1, FPOINT_TYPES), FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(CType(1, FPOINT_TYPES), FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(CType(1, FPOINT_TYPES), FDATA_DATASET.FDATA_TARG, X1, Y1, Z1)
        Cmd1.FeatureCommand.GetPoint(CType(1, FPOINT_TYPES), FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(CType(1, FPOINT_TYPES), FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)

        System.Windows.Forms.Application.DoEvents()

        '3, add snap, ref ids
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.SNAP_TYPE, 0)
        ' An empty snap setting on the source becomes YES (EN) or SI (ES) on the new command; any
        ' other text is copied unchanged.
        If InVal = "" Then
            If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("YES", PCDLRN.ENUM_FIELD_TYPES.SNAP_TYPE, 0)
            If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("SI", PCDLRN.ENUM_FIELD_TYPES.SNAP_TYPE, 0)
        Else
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.SNAP_TYPE, 0)
        End If

        ' The reference feature IDs for X, Y and Z are copied as text, one axis at a time.
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDX, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDX, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDY, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDY, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDZ, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDZ, 0)

        System.Windows.Forms.Application.DoEvents()

        '4, add depth, strip overscan, clipping data and scan mode:
        RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.THEO_DEPTH, 0)
        ' These laser settings and clip distances are fixed for every surface point, whatever the
        ' source holds. CasoEdgePoints instead takes depth from the source F_DEPTH and writes no
        ' clip distances.
        RetVal = Cmd2.PutText("2", PCDLRN.ENUM_FIELD_TYPES.LASER_STRIPE_OVERSCAN, 0)
        RetVal = Cmd2.PutText("3B", PCDLRN.ENUM_FIELD_TYPES.SCAN_MODE, 0)
        RetVal = Cmd2.PutText("NORMAL", PCDLRN.ENUM_FIELD_TYPES.SENSITIVITY_MODE, 0)
        RetVal = Cmd2.PutText("100", PCDLRN.ENUM_FIELD_TYPES.LASER_CLIP_UP_DIST, 0)
        RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.LASER_CLIP_LOW_DIST, 0)
        RetVal = Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.LASER_CLIP_LEFT_DIST, 0)
        RetVal = Cmd2.PutText("100", PCDLRN.ENUM_FIELD_TYPES.LASER_CLIP_RIGHT_DIST, 0)

        'complete pointcloud reference
        System.Windows.Forms.Application.DoEvents()
        ' REF_ID points at the new point cloud only when one was created and GlobalConversionType
        ' is 1; otherwise the field is left as Add created it.
        If PointCloudCreated = True And GlobalConversionType = 1 Then
            RetVal = Cmd2.PutText(NewPointCloudName, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 0)
        End If

        ' With automatic clipping a surface point gets horizontal 2 and vertical 3. An edge point
        ' then has its horizontal value overwritten to 1 and gets spacer 2 and length 3.5, the
        ' same values CasoEdgePoints writes in its automatic branch.
        If ClippingParametersAuto = True Then
            RetVal = Cmd2.PutText("2", PCDLRN.ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING, 0)
            RetVal = Cmd2.PutText("3", PCDLRN.ENUM_FIELD_TYPES.VERTICAL_CLIPPING, 0)

            If ConvertedFeature = True Then
                RetVal = Cmd2.PutText("2", PCDLRN.ENUM_FIELD_TYPES.F_SPACER, 0)
                RetVal = Cmd2.PutText("3.5", PCDLRN.ENUM_FIELD_TYPES.THEO_LENGTH, 0)
                RetVal = Cmd2.PutText("1", PCDLRN.ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING, 0)
            End If
        Else
            ' Manual values come from module settings. For an edge point the horizontal clipping
            ' is written a second time, so HCEdgePoints replaces HCSurfacePoints, while vertical
            ' clipping stays VCSurfacePoints.
            RetVal = Cmd2.PutText(HCSurfacePoints, PCDLRN.ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING, 0)
            RetVal = Cmd2.PutText(VCSurfacePoints, PCDLRN.ENUM_FIELD_TYPES.VERTICAL_CLIPPING, 0)
            If ConvertedFeature = True Then  'In case it has been converted to an EpdgePt 
                RetVal = Cmd2.PutText(SpacerEdgePoints, PCDLRN.ENUM_FIELD_TYPES.F_SPACER, 0)
                RetVal = Cmd2.PutText(IndentEdgePoints, PCDLRN.ENUM_FIELD_TYPES.THEO_LENGTH, 0)
                RetVal = Cmd2.PutText(HCEdgePoints, PCDLRN.ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING, 0)
            End If
        End If

        If ConvertedFeature = True Then 'In case it has been converted to an EpdgePt 
            ' Append mode adds to the existing log file. WarningsFound is only ever set to True
            ' here, never reset.
            FileOpen(100, ConversionLogFileName, OpenMode.Append)
            PrintLine(100, "WARNING: Feature " & Cmd1.ID & " converted to EDGE POINT. Please edit with F9 and set vectors correctly. ")
            FileClose(100)
            WarningsFound = True
        End If
    End Sub

    ''' <summary>
    ''' Returns False when CmdLaser is Nothing. Otherwise it returns True, even when either
    ''' FeatureCommand is Nothing and nothing is copied. If an exception occurs, a warning box is
    ''' shown and the function ends with the default value False.
    ''' </summary>
    Public Function UpdateReportVector(CmdTactile As Command, CmdLaser As Command) As Boolean
        Try
            If CmdLaser Is Nothing Then
                Return False
            End If

            Dim FeatCmd_Tactile As FeatCmd
            Dim FeatCmd_Laser As FeatCmd
            FeatCmd_Tactile = CmdTactile.FeatureCommand
            FeatCmd_Laser = CmdLaser.FeatureCommand

            If Not FeatCmd_Tactile Is Nothing AndAlso Not FeatCmd_Laser Is Nothing Then
                ' Point type 36 is copied only for the measured data set, not THEO or TARG,
                ' through the shared X1/Y1/Z1 buffers.
                FeatCmd_Tactile.GetPoint(CType(36, FPOINT_TYPES), FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
                FeatCmd_Laser.PutPoint(CType(36, FPOINT_TYPES), FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Procedures - UpdateReportVector() ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Function

    ''' <summary>
    ''' Same contract as CasoPoints: it reads Cmd1 and leaves the new command in Cmd2. It always
    ''' creates an edge point, never changes ConvertedFeature and writes no log warning.
    ''' </summary>
    Public Sub CasoEdgePoints() 'IN: CMD TO BE CONVERTED
        'This subroutine converts Edge feature into Laser Edge Point feature
        System.Windows.Forms.Application.DoEvents()
        CMDs2.Add(OBTYPE.LASER_EDGE_POINT_FEATURE, True)
        Cmd2 = CMDs2.LastCommand
        Cmd2.ID = Cmd1.ID
        'Avoid Auto Dimention
        Cmd2.FeatureCommand.AutoPH9 = False
        System.Windows.Forms.Application.DoEvents()

        'Calculem el valor de "thickness"
        If Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS, 0) = "0" Then
            If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("ESPESOR_NING", PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
            If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("THICKNESS_NONE", PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
            Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS, 0)
        Else
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS, 0)
        End If
        ' Edge thickness follows the same rule as surface thickness but is checked on its own. The
        ' exact text "0" becomes none with value 0; anything else copies both type and value from
        ' the source.
        If Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS_EDGE, 0) = "0" Then
            If strPCDMISLanguage = "ES" Then RetVal = Cmd2.PutText("ESPESOR_NING", PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE_EDGE, 0)
            If strPCDMISLanguage = "EN" Then RetVal = Cmd2.PutText("THICKNESS_NONE", PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE_EDGE, 0)
            Cmd2.PutText("0", PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS_EDGE, 0)
        Else
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE_EDGE, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THICKNESS_TYPE_EDGE, 0)
            InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS_EDGE, 0)
            RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.F_THICKNESS_EDGE, 0)
        End If

        System.Windows.Forms.Application.DoEvents()
        Cmd1.FeatureCommand.GetPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_TARG, X1, Y1, Z1)
        Cmd1.FeatureCommand.GetPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(FPOINT_TYPES.FPOINT_CENTROID, FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        System.Windows.Forms.Application.DoEvents()

        Cmd1.FeatureCommand.GetPoint(CType(1, FPOINT_TYPES), FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(CType(1, FPOINT_TYPES), FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(CType(1, FPOINT_TYPES), FDATA_DATASET.FDATA_TARG, X1, Y1, Z1)
        Cmd1.FeatureCommand.GetPoint(CType(1, FPOINT_TYPES), FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(CType(1, FPOINT_TYPES), FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        ' Point type 19 is copied here as well, which CasoPoints does not do.
        Cmd1.FeatureCommand.GetPoint(CType(19, FPOINT_TYPES), FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(CType(19, FPOINT_TYPES), FDATA_DATASET.FDATA_THEO, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(CType(19, FPOINT_TYPES), FDATA_DATASET.FDATA_TARG, X1, Y1, Z1)
        Cmd1.FeatureCommand.GetPoint(CType(19, FPOINT_TYPES), FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)
        Cmd2.FeatureCommand.PutPoint(CType(19, FPOINT_TYPES), FDATA_DATASET.FDATA_MEAS, X1, Y1, Z1)

        '3, add ref ids
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDX, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDX, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDY, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDY, 0)
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDZ, 0)
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.RMEASFEATIDZ, 0)
        System.Windows.Forms.Application.DoEvents()

        '4, add depth, strip overscan, clipping data and scan mode:
        InVal = Cmd1.GetText(PCDLRN.ENUM_FIELD_TYPES.F_DEPTH, 0)
        ' The source F_DEPTH value goes into THEO_DEPTH, whereas CasoPoints always writes 0.
        RetVal = Cmd2.PutText(InVal, PCDLRN.ENUM_FIELD_TYPES.THEO_DEPTH, 0)
        RetVal = Cmd2.PutText("2", PCDLRN.ENUM_FIELD_TYPES.LASER_STRIPE_OVERSCAN, 0)
        RetVal = Cmd2.PutText("3B", PCDLRN.ENUM_FIELD_TYPES.SCAN_MODE, 0)
        RetVal = Cmd2.PutText("NORMAL", PCDLRN.ENUM_FIELD_TYPES.SENSITIVITY_MODE, 0)
        System.Windows.Forms.Application.DoEvents()

        ' Automatic clipping gives horizontal 1, vertical 3, spacer 2 and length 3.5. Manual mode
        ' uses the edge settings throughout, including VCEdgePoints, unlike the edge case in
        ' CasoPoints, which keeps VCSurfacePoints.
        If ClippingParametersAuto = True Then
            RetVal = Cmd2.PutText("1", PCDLRN.ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING, 0)
            RetVal = Cmd2.PutText("3", PCDLRN.ENUM_FIELD_TYPES.VERTICAL_CLIPPING, 0)
            System.Windows.Forms.Application.DoEvents()
            RetVal = Cmd2.PutText("2", PCDLRN.ENUM_FIELD_TYPES.F_SPACER, 0)
            RetVal = Cmd2.PutText("3.5", PCDLRN.ENUM_FIELD_TYPES.THEO_LENGTH, 0)
        Else
            RetVal = Cmd2.PutText(HCEdgePoints, PCDLRN.ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING, 0)
            RetVal = Cmd2.PutText(VCEdgePoints, PCDLRN.ENUM_FIELD_TYPES.VERTICAL_CLIPPING, 0)
            System.Windows.Forms.Application.DoEvents()
            RetVal = Cmd2.PutText(SpacerEdgePoints, PCDLRN.ENUM_FIELD_TYPES.F_SPACER, 0)
            RetVal = Cmd2.PutText(IndentEdgePoints, PCDLRN.ENUM_FIELD_TYPES.THEO_LENGTH, 0)
        End If
        'complete pointcloud reference
        If PointCloudCreated = True And GlobalConversionType = 1 Then
            ' This uses the same point cloud condition as CasoPoints but is written last, after
            ' the clipping fields.
            RetVal = Cmd2.PutText(NewPointCloudName, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 0)
        End If
    End Sub

End Module
