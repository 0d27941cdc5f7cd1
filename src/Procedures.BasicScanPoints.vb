Imports PCDLRN

Partial Module Procedures

    '0 No convertir
    '1 Convertir con información existente
    '2 Poner seteo común a todas las líneas
    '1 Crear una nueva nube
    '2 Convertir las existentes.

#Region "Convert One BasicScan Object Alone"
    '10/01/2024

    Public Sub CreateAllThePointsOfBasicScans()

        Dim N_Points As Long
        Dim j As Long
        Dim k As Long
        Dim l As Long
        Dim InsertionPointAfterMove As Command
        Dim Repeated As Boolean

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.N_HITS, 0)
        ' Parsed through CDbl so decimal text is accepted, and CLng then rounds it to a whole
        ' count.
        N_Points = CLng(CDbl(InVal))

        j = 1
        CMDs2.InsertionPointAfter(CMD_Start_GRP)

        System.Windows.Forms.Application.DoEvents()


NewBasicScan:

        InVal = Cmd1.GetText(ENUM_FIELD_TYPES.N_HITS, 0)
        N_Points = CLng(CDbl(InVal))


        l = 1

        ' ct1 numbers points across every scan in this group, while l restarts at 1 for each scan
        ' and selects its hit. Example: a first scan of 10 hits gives ct1 1 to 10, and a following
        ' scan of 5 hits gives ct1 11 to 15, each reading its own hits 1 to 5.
        For ct1 = j To N_Points + j - 1

            CmdMemory(ct1) = CMDs2.Add(OBTYPE.LASER_SURFACE_POINT_FEATURE, False)  ' Creates a new Laser Surface Point Feature command
            ' IDs look like PNT_12_<scan name>, and the number is unique across all scans of the
            ' group.
            CmdMemory(ct1).ID = "PNT_" + CStr(ct1) + "_" + ScanName

            ' A thickness of zero gives the no-thickness type with 0, and any other value, 0.3
            ' included, is written as theoretical thickness. CDbl throws on text that is not a
            ' number.
            If CDbl(ScanThiknessValue) = 0 Then
                ' Keyword text depends on the interface language, and with a language other than
                ' ES or EN no thickness type or snap is written.
                If strPCDMISLanguage = "ES" Then RetVal = CmdMemory(ct1).PutText("ESPESOR_NING", ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
                If strPCDMISLanguage = "EN" Then RetVal = CmdMemory(ct1).PutText("THIKNESS_NONE", ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
                RetVal = CmdMemory(ct1).PutText("0", ENUM_FIELD_TYPES.F_THICKNESS, 1)
            Else
                If strPCDMISLanguage = "ES" Then RetVal = CmdMemory(ct1).PutText("ESPESOR_TEÓRICO", ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
                If strPCDMISLanguage = "EN" Then RetVal = CmdMemory(ct1).PutText("THIKNESS_THEO", ENUM_FIELD_TYPES.THICKNESS_TYPE, 0)
                RetVal = CmdMemory(ct1).PutText(ScanThiknessValue, ENUM_FIELD_TYPES.F_THICKNESS, 1)
            End If
            If strPCDMISLanguage = "EN" Then RetVal = CmdMemory(ct1).PutText("YES", ENUM_FIELD_TYPES.SNAP_TYPE, 0)
            If strPCDMISLanguage = "ES" Then RetVal = CmdMemory(ct1).PutText("SI", ENUM_FIELD_TYPES.SNAP_TYPE, 0)

            System.Windows.Forms.Application.DoEvents()

            'Theo X y Measured X
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_X, l)      'Get the Theo X point of the scan 
            RetVal = CmdMemory(ct1).PutText(InVal, ENUM_FIELD_TYPES.THEO_X, 0)    'Put the X point of the scan to this command's THEO_X field
            ' Target coordinates copy the nominal ones.
            RetVal = CmdMemory(ct1).PutText(InVal, ENUM_FIELD_TYPES.TARG_X, 0)
            'Measured X
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.MEAS_X, l)
            RetVal = CmdMemory(ct1).PutText(InVal, ENUM_FIELD_TYPES.MEAS_X, 0)
            System.Windows.Forms.Application.DoEvents()

            'Theo Y y Measured Y
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_Y, l)
            RetVal = CmdMemory(ct1).PutText(InVal, ENUM_FIELD_TYPES.THEO_Y, 0)
            RetVal = CmdMemory(ct1).PutText(InVal, ENUM_FIELD_TYPES.TARG_Y, 0)
            'Measured Y
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.MEAS_Y, l)
            RetVal = CmdMemory(ct1).PutText(InVal, ENUM_FIELD_TYPES.MEAS_Y, 0)

            'Theo Z y Measured Z

            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_Z, l)
            RetVal = CmdMemory(ct1).PutText(InVal, ENUM_FIELD_TYPES.THEO_Z, 0)
            RetVal = CmdMemory(ct1).PutText(InVal, ENUM_FIELD_TYPES.TARG_Z, 0)
            'Measured Z
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.MEAS_Z, l)
            RetVal = CmdMemory(ct1).PutText(InVal, ENUM_FIELD_TYPES.MEAS_Z, 0)
            System.Windows.Forms.Application.DoEvents()

            'Theo I y Measured I
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_I, l)
            RetVal = CmdMemory(ct1).PutText(InVal, ENUM_FIELD_TYPES.THEO_I, 0)
            ' The measured vector is filled from the nominal vector, not from the scan's measured
            ' values.
            RetVal = CmdMemory(ct1).PutText(InVal, ENUM_FIELD_TYPES.MEAS_I, 0)
            RetVal = CmdMemory(ct1).PutText(InVal, ENUM_FIELD_TYPES.TARG_I, 0)

            'Theo J y Measured J
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_J, l)
            RetVal = CmdMemory(ct1).PutText(InVal, ENUM_FIELD_TYPES.THEO_J, 0)
            RetVal = CmdMemory(ct1).PutText(InVal, ENUM_FIELD_TYPES.MEAS_J, 0)
            RetVal = CmdMemory(ct1).PutText(InVal, ENUM_FIELD_TYPES.TARG_J, 0)

            'Theo K y Measured K
            InVal = Cmd1.GetText(ENUM_FIELD_TYPES.THEO_K, l)
            RetVal = CmdMemory(ct1).PutText(InVal, ENUM_FIELD_TYPES.THEO_K, 0)
            RetVal = CmdMemory(ct1).PutText(InVal, ENUM_FIELD_TYPES.MEAS_K, 0)
            RetVal = CmdMemory(ct1).PutText(InVal, ENUM_FIELD_TYPES.TARG_K, 0)

            System.Windows.Forms.Application.DoEvents()

            If strPCDMISLanguage = "EN" Then RetVal = CmdMemory(ct1).PutText("YES", ENUM_FIELD_TYPES.SNAP_TYPE, 0)
            If strPCDMISLanguage = "ES" Then RetVal = CmdMemory(ct1).PutText("SI", ENUM_FIELD_TYPES.SNAP_TYPE, 0)

            ' These laser settings are fixed values written the same way to every point, and
            ' nothing here comes from the scan.
            RetVal = CmdMemory(ct1).PutText("0", ENUM_FIELD_TYPES.THEO_DEPTH, 0)          'Put at 0 the THEO_DEPTH of the point of the scan
            RetVal = CmdMemory(ct1).PutText("2", ENUM_FIELD_TYPES.LASER_STRIPE_OVERSCAN, 0)   'Put the Laser Stripe over scan = "2" to the laser surface point feature command.
            RetVal = CmdMemory(ct1).PutText("3B", ENUM_FIELD_TYPES.SCAN_MODE, 0)          'Put the Scan mode to the laser surface point feature command
            RetVal = CmdMemory(ct1).PutText("NORMAL", ENUM_FIELD_TYPES.SENSITIVITY_MODE, 0)    'Put the sensitivity mode of Normal mode to the laser surface point feature command
            RetVal = CmdMemory(ct1).PutText("2", ENUM_FIELD_TYPES.HORIZONTAL_CLIPPING, 0)  'Put the horizontal clip to the point feature command.
            RetVal = CmdMemory(ct1).PutText("3", ENUM_FIELD_TYPES.VERTICAL_CLIPPING, 0)    'Put the vertical clip to the point feature command.

            System.Windows.Forms.Application.DoEvents()


            RetVal = CmdMemory(ct1).PutText("100", ENUM_FIELD_TYPES.LASER_CLIP_UP_DIST, 0)  'Puts at 100 the upper distance clipped to the current command
            RetVal = CmdMemory(ct1).PutText("0", ENUM_FIELD_TYPES.LASER_CLIP_LOW_DIST, 0)  'Puts at 0 the lower distance clipped to the current command
            RetVal = CmdMemory(ct1).PutText("0", ENUM_FIELD_TYPES.LASER_CLIP_LEFT_DIST, 0)  'Puts at 0 the left distance clipped to the current command
            RetVal = CmdMemory(ct1).PutText("100", ENUM_FIELD_TYPES.LASER_CLIP_RIGHT_DIST, 0) 'Puts at 100 the right distance clipped to the current command

            RetVal = CmdMemory(ct1).PutText("2", ENUM_FIELD_TYPES.F_SPACER, 0)  'Puts at 2 the spacer
            RetVal = CmdMemory(ct1).PutText("1.5", ENUM_FIELD_TYPES.F_INDENT, 1) 'Puts at 1.5 the indent
            System.Windows.Forms.Application.DoEvents()


            RetVal = CmdMemory(ct1).PutText("", ENUM_FIELD_TYPES.RMEASFEATIDX, 0)
            RetVal = CmdMemory(ct1).PutText("", ENUM_FIELD_TYPES.RMEASFEATIDY, 0)

            RetVal = CmdMemory(ct1).PutText("", ENUM_FIELD_TYPES.RMEASFEATIDZ, 0)
            System.Windows.Forms.Application.DoEvents()


            'Si convertimos en nube, vamos asignando los puntos al objeto de nube creado antes:
            If (PointCloudCreated And ScanConversionType = 2) Or (PointCloudCreated And GlobalConversionType = 1) Then
                RetVal = CmdMemory(ct1).PutText(NewPointCloudName, ENUM_FIELD_TYPES.REF_ID, 0)
            End If


            ' k counts points over all scans and is never reset here, so the set below lists every
            ' point of the group.
            k = k + 1
            l = l + 1

            If Cmd1 IsNot Nothing And CmdMemory(ct1) IsNot Nothing Then
                Form1.Label2.Text = "Converted command    " & Cmd1.ID & " Type: " & Cmd1.TypeDescription & "  >>>>  " & CmdMemory(ct1).ID & " Type: " & CmdMemory(ct1).TypeDescription
                Form1.Label2.Refresh()
            End If

            System.Windows.Forms.Application.DoEvents()

        Next ct1

DoAnotherScan:  '(13/01/2024)
        Cmd1.Next()
        int1 = int1 + 1

        ' Only the END_MEASURED_FEATURE command or a lone scan ends this loop, and commands of
        ' other types are stepped over.
        If Cmd1.Type = OBTYPE.BASIC_SCAN_OBJECT And ThisIsABasicScanAlone = False Then
            ' After the For loop ct1 is one past the last point created, so numbering continues
            ' from here and CmdMemory(ct1 - 1) is the last new point.
            j = ct1
            ' After a converted move, rotab or tip command, the next scan's points go after that
            ' command instead of after the last point.
            If Repeated = False Then
                CMDs2.InsertionPointAfter(CmdMemory(ct1 - 1)) '(13/01/2024)
            Else
                CMDs2.InsertionPointAfter(InsertionPointAfterMove)
                Repeated = False
            End If
            System.Windows.Forms.Application.DoEvents()
            GoTo NewBasicScan

        ElseIf Cmd1.Type = OBTYPE.END_MEASURED_FEATURE Or ThisIsABasicScanAlone = True Then
            ' Stepping back leaves the end command current for the caller, and int1 must move with
            ' Cmd1 to stay in step.
            Cmd1.Prev()
            int1 = int1 - 1
            ' Moves insertion past the end group so the set is created outside the group.
            CMDs2.InsertionPointAfter(CMD_End_GRP)
            RetVal = CMD_Start_GRP.PutText("NO", ENUM_FIELD_TYPES.SHOW_DETAILS, 0)  'Puts "NO"

            Cmd2 = CMDs2.Add(OBTYPE.CONST_SET, True)     'New Comand "const_set"
            Cmd2.ID = ScanName

            For ct1 = 1 To k
                System.Windows.Forms.Application.DoEvents()
                ' These names must match the IDs given to the points, or the set references
                ' features that do not exist.
                RetVal = Cmd2.PutText("PNT_" + CStr(ct1) + "_" + ScanName, ENUM_FIELD_TYPES.REF_ID, ct1)
            Next ct1

            ' Clearing the group and point references lets the next conversion start without stale
            ' commands.
            CMD_Start_GRP = Nothing
            CMD_End_GRP = Nothing

            For ct1 = 1 To k
                CmdMemory(ct1) = Nothing
            Next ct1
            ConvertingScan = False

            Exit Sub

        ElseIf Cmd1.Type = OBTYPE.MOVE_POINT Or Cmd1.Type = OBTYPE.MOVE_CLEARP Or Cmd1.Type = OBTYPE.MOVE_INCREMENT Or Cmd1.Type = OBTYPE.MOVE_ALL Then  'Mira si el objeto también tiene movimientos de máquina.
            If ConvertMachineMotion = True Then
                CasoMachineMovesInsideAScan(InsertionPointAfterMove)
                Repeated = True
            End If
            GoTo DoAnotherScan

        ElseIf Cmd1.Type = OBTYPE.MOVE_ROTAB Then                    'Mira si el objeto también tiene movimientos rotab.
            If ConvertMachineMotion = True Then
                CasoRotABInsideAScan(InsertionPointAfterMove)
                Repeated = True
            End If

        ElseIf Cmd1.Type = OBTYPE.SET_ACTIVE_TIP Then

            If ConvertTools = True Then
                CasoTipAngleInsideAScan(InsertionPointAfterMove)
                Repeated = True
            End If

        End If
        GoTo DoAnotherScan

    End Sub
    ''' <summary>
    ''' Copies a tip change found inside a scan and returns the new command through
    ''' InsertionPointAfterMove, so later scans are placed after it.
    ''' </summary>
    Public Sub CasoTipAngleInsideAScan(ByRef InsertionPointAfterMove As Command)

        Dim NewTipCmd As Command
        Dim IDofNewTip As String = ""

        ' With no tip ID nothing is added, and insertion stays at the current command.
        If Cmd1.ActiveTipCommand.TipID = "" Then
            InsertionPointAfterMove = CMDs2.CurrentCommand
        Else

            'Crea un comando nuevo del mismo tipo que el del objeto actual
            CMDs2.Add(Cmd1.Type, True)
            NewTipCmd = CMDs2.CurrentCommand
            System.Windows.Forms.Application.DoEvents()

            'Cambio del Tip
            IDofNewTip = Cmd1.ActiveTipCommand.TipID
            ' Every T1 to T5 text is removed and T1 is put in front. Example: T2A0B90 gives
            ' T1A0B90, or T1A0B90C0 with a C axis.
            IDofNewTip = Replace(IDofNewTip, "T1", "")
            IDofNewTip = Replace(IDofNewTip, "T2", "")
            IDofNewTip = Replace(IDofNewTip, "T3", "")
            IDofNewTip = Replace(IDofNewTip, "T4", "")
            IDofNewTip = Replace(IDofNewTip, "T5", "")

            If CAxisPresent = True Then
                NewTipCmd.ActiveTipCommand.TipID = "T1" & IDofNewTip & "C0"
            Else
                NewTipCmd.ActiveTipCommand.TipID = "T1" & IDofNewTip
            End If

            InsertionPointAfterMove = NewTipCmd
            NewTipCmd = Nothing
        End If

    End Sub
#End Region

End Module
