Option Strict On
Option Explicit On
Imports System.Threading
Imports Microsoft.VisualBasic.ApplicationServices
Imports PCDLRN
Imports System.IO.Directory
Imports LaserConverter.ViewModel


Partial Friend Class Form1
    Inherits Form

	Public WithEvents ExitCommand As Button
	Public WithEvents Label5 As Label
	Public WithEvents Label4 As Label

	'Manual clipping plane and edge points values
	Private Sub DefineManualClippingValues()
        'Surface and edge points for features
        HCSurfacePoints = CDbl(TextBox1.Text)
        VCSurfacePoints = CDbl(TextBox2.Text)
        HCEdgePoints = CDbl(TextBox4.Text)
        VCEdgePoints = CDbl(TextBox3.Text)

        'Spacer and Indent edge points for features
        IndentEdgePoints = CDbl(TextBox10.Text)
        SpacerEdgePoints = CDbl(TextBox9.Text)

        'Points for 2D features (square, rectangle, slot, round slot, arc, polyhon, boundary)
        HC2DFeatures = CDbl(TextBox6.Text)
        VC2DFeatures = CDbl(TextBox5.Text)

        CPInternal2DFeatures = CDbl(TextBox12.Text)
        CPExternal2DFeatures = CDbl(TextBox11.Text)

        'Points for 3D features (cylinder, cone, sphere, punch, torus, slotcyl, cylring)
        HCCylinder = CDbl(TextBox8.Text)
        VCCylinder = CDbl(TextBox7.Text)

        CPInternalCylinder = CDbl(TextBox14.Text)
        CPExternalCylinder = CDbl(TextBox13.Text)

		' The external clip plane must stay above the internal one. When it does not, external
		' becomes internal + 0.5, for example internal 8 and external 8 give 8.5.
		If CPInternalCylinder >= CPExternalCylinder Then
			CPExternalCylinder = CPInternalCylinder + 0.5
			MsgBox("External 3D features clip plane value should be greather than internal value. Changed to " & CStr(CPExternalCylinder) & " ", MsgBoxStyle.Information)
		End If
		If CPInternal2DFeatures >= CPExternal2DFeatures Then
			CPExternal2DFeatures = CPInternal2DFeatures + 0.5
			MsgBox("External 2D features clip plane value should be greather than internal value. Changed to " & CStr(CPExternal2DFeatures) & " ", MsgBoxStyle.Information)
		End If

        ' Writing the values back shows any corrected clip plane and each number as it was parsed.
        TextBox1.Text = CStr(HCSurfacePoints)
        TextBox2.Text = CStr(VCSurfacePoints)
        TextBox4.Text = CStr(HCEdgePoints)
        TextBox3.Text = CStr(VCEdgePoints)
        TextBox10.Text = CStr(IndentEdgePoints)
        TextBox9.Text = CStr(SpacerEdgePoints)
        TextBox6.Text = CStr(HC2DFeatures)
        TextBox5.Text = CStr(VC2DFeatures)
        TextBox12.Text = CStr(CPInternal2DFeatures)
        TextBox11.Text = CStr(CPExternal2DFeatures)
        TextBox8.Text = CStr(HCCylinder)
        TextBox7.Text = CStr(VCCylinder)
        TextBox14.Text = CStr(CPInternalCylinder)
        TextBox13.Text = CStr(CPExternalCylinder)
	End Sub

    Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        Dim SegmentTime As Double = 0
        Dim TotalTime As Double = 0

        'Read  Last Time Estimated

        LastEstimatedTime = EstimatedTime

        ' Get time
        CurrentTime = Now

        ' Subtracting OADate values gives elapsed days. Formatting them as a time of day wraps
        ' after 24 hours.
        Label4.Text = "Elapsed time: " & Format(DateTime.FromOADate(CurrentTime.ToOADate - StartTime.ToOADate), "HH:mm:ss")
        Label4.Refresh()

        LastEstimatedTime = DateAdd(DateInterval.Second, 1, LastEstimatedTime)

        ' Average time per converted command, in days as OADate values. Counter must be above zero
        ' before the timer ticks. Example: 60 s elapsed after 20 of 120 commands gives 3 s each,
        ' so the 100 commands left give 300 s, shown as 0:05:00.
        SegmentTime = (CurrentTime.ToOADate - StartTime.ToOADate) / Counter

        TotalTime = SegmentTime * (TotalCommands - Counter)

        EstimatedTime = DateTime.FromOADate(TotalTime)

        Label5.Text = "Estimated remaining time: " & Format(EstimatedTime, "H:mm:ss")
        Label5.Refresh()
    End Sub

    Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ExitCommand.Click
        ' End stops the process at once without raising form closing events, so the measuring
        ' application is made visible again first.
        If PCDApp IsNot Nothing Then
            PCDApp.Visible = True
            PCDApp.VerboseDialogs = -1
        End If

        End
    End Sub

	Private Sub Form1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Try

			ComboBox1.Enabled = False
			ComboBox2.Enabled = False

			'Change regional settings to English format (use . insteasd of ,)
			DateFormat.ChangeRegionalSettings()

			DefineKeys()

            Text = "PC●DMIS Tactile >>> Laser (CMS) converter   - Example Corp,  Version " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build

            'Search for installed PCD versions

            For Each installedVersion In AppWindowView.InstalledPCDVersionList

                Dim installedPCDIndex As Integer

                ' PCDMIS_Version is filled from index 1, so it needs at least Count + 1 slots and
                ' slot 0 stays unused. IndexOf returns the first match, so duplicate entries land
                ' in the same slot.
                installedPCDIndex = AppWindowView.InstalledPCDVersionList.IndexOf(installedVersion) + 1

                Dim InstallationFolder As String

                ' The executable name is trimmed in any letter case, as the registry scan accepts it.
                InstallationFolder = Replace(installedVersion.VersionFullPath, "\PCDLRN.exe", "", Compare:=CompareMethod.Text)
                Dim tokens As String() = InstallationFolder.Split("\"c)
                Dim VersionName As String
                ' The last folder name becomes the version name, for example ...\Apps\V5 gives V5.
                VersionName = tokens(tokens.Length - 1)

                PCDMIS_Version(installedPCDIndex).strInstPath = InstallationFolder
                PCDMIS_Version(installedPCDIndex).strVersionName = VersionName
                PCDMIS_Version(installedPCDIndex).strVersionNumber = installedVersion.VersionNumber
            Next

            ' The version list stays hidden when no installation is found.
            If AppWindowView.InstalledPCDVersionList.Count > 0 Then
                PCDVersionsCombobox.Visible = True
            Else
                PCDVersionsCombobox.Visible = False
            End If


            'select Delete LaserPP at exit
            'Setting it intially to Checked to call the even handler

            Check6.CheckState = CheckState.Checked
            ' The event fires only on a real change, so toggling makes the handler run whatever
            ' the designer state is. Check6 ends unchecked.
            Check6.CheckState = CheckState.Unchecked
            Check7.CheckState = CheckState.Unchecked
            ' Same toggle in reverse; Check7 ends checked.
            Check7.CheckState = CheckState.Checked

            System.Windows.Forms.Application.DoEvents()


            'Conversion mode to new point cloud
            RadioButton1.Checked = True

            ' load  Default Clipping Values
            LoadDefaultClippingValues()

            ' Must run after ChangeRegionalSettings, because CDbl reads the text with the current
            ' culture and defaults such as "3.5" need the dot separator. It also replaces the
            ' fields just set with the text box values, so the text boxes decide the starting
            ' values, for example HCEdgePoints becomes 1 from TextBox4.
            DefineManualClippingValues()

            '[begin] #312275 default set to scan qualification
            Check1.Enabled = False
            ConvertFeaturesToEdgePoints = False
            '[end] #312275

            ComboBox3.Items.Add("Scans as Generic features")
            ' Item order defines ScanConversionType through SelectedIndex: 0 generic features, 1
            ' surface points, 2 scans plus surface points. Keep this order when items are added.
            ComboBox3.Items.Add("Scans as Surface Points")
            ComboBox3.Items.Add("Scans as Scans + Surface Points")

            'Added to re-arrange starting position of the dialog
            Location = New Point(Screen.PrimaryScreen.Bounds.Width - Width - 100, 100)
            ' The width is kept and the height is fixed, so the progress bar placed at y 362 falls
            ' inside the window.
            Size = New Size(Me.Size.Width, 434)
            ProgressBar1.Location = New Point(128, 362)

            Visible = True
            Refresh()

        Catch ex As Exception
            ' Any load error is reported, but the form still opens with whatever was set up before
            ' the failure.
            MessageBox.Show(ex.Message, "Form1_Load()", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

    Private Sub LoadDefaultClippingValues()

        'Surface and edge points for features
        TextBox1.Text = "2"
        TextBox2.Text = "3"
        TextBox3.Text = "3"
        TextBox4.Text = "1"

        'Spacer and Indent edge points for features
        TextBox10.Text = "3.5"
        TextBox9.Text = "2"

        'Points for 2D features (square, rectangle, slot, round slot, arc, polyhon, boundary)
        TextBox6.Text = "2.5"
        TextBox5.Text = "3"

        'Disable checkbox for 2D external / internal clip planes selection
        CheckBox1.CheckState = CheckState.Unchecked

        'External / Internal clip planes for 2D features (square, rectangle, slot, round slot, arc, polyhon, boundary)
        TextBox12.Text = "1.8"
        TextBox11.Text = "2.3"

        'Points for 3D features (cylinder, cone, sphere, punch, torus, slotcyl, cylring)
        TextBox8.Text = "10"
        TextBox7.Text = "10"

        'Disable checkbox for 3D external / internal clip planes selection
        CheckBox2.CheckState = CheckState.Unchecked

        'External / Internal clip planes for 3D features (cylinder, cone, sphere, punch, torus, slotcyl, cylring)
        TextBox14.Text = "8"
        TextBox13.Text = "9"

        HCSurfacePoints = 2
        VCSurfacePoints = 3
        HCEdgePoints = 1.5
        VCEdgePoints = 2.5

        IndentEdgePoints = 3.5
        SpacerEdgePoints = 2

        HC2DFeatures = 2.5
        VC2DFeatures = 3

        CPInternal2DFeatures = 1.8
        CPExternal2DFeatures = 2.3

        'Points for 3D features (cylinder, cone, sphere, punch, torus, slotcyl, cylring)
        HCCylinder = 10
        VCCylinder = 10

        CPInternalCylinder = 8
        CPExternalCylinder = 9

    End Sub

	Private Sub TextBox1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.Leave
		' Val reads only the leading number, always with a dot as decimal separator, and returns 0
		' for empty or non-numeric text. So "2,5" becomes 2 and "abc" becomes 0. CSng then rounds
		' to single precision.
		TextBox1.Text = CStr(CSng(Val(TextBox1.Text)))

		' Zero, empty or non-numeric input falls back to this box's default, while negative values
		' pass through. The other Leave handlers follow the same pattern with their own fallback.
		If Val(TextBox1.Text) = 0 Then
			TextBox1.Text = "2"
		End If

		'Manual Clipping Plane and edge points values
		DefineManualClippingValues()
	End Sub

	Private Sub TextBox2_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.Leave
		TextBox2.Text = CStr(CSng(Val(TextBox2.Text)))

		If Val(TextBox2.Text) = 0 Then
			TextBox2.Text = "3"
		End If

		'Manual Clipping Plane and edge points values
		DefineManualClippingValues()
	End Sub

	Private Sub textbox3_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.Leave
		TextBox3.Text = CStr(CSng(Val(TextBox3.Text)))

		If Val(TextBox3.Text) = 0 Then
			TextBox3.Text = "2.5"
		End If

		'Manual Clipping Plane and edge points values
		DefineManualClippingValues()

	End Sub

	Private Sub textbox4_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.Leave
		TextBox4.Text = CStr(CSng(Val(TextBox4.Text)))

		If Val(TextBox4.Text) = 0 Then
			TextBox4.Text = "1.5"
		End If

		'Manual Clipping Plane and edge points values
		DefineManualClippingValues()
	End Sub

	Private Sub textbox10_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox10.Leave
		TextBox10.Text = CStr(CSng(Val(TextBox10.Text)))

		If Val(TextBox10.Text) = 0 Then
			TextBox10.Text = "3.5"
		End If

		'Manual Clipping Plane and edge points values
		DefineManualClippingValues()
	End Sub

	Private Sub textbox9_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox9.Leave
		TextBox9.Text = CStr(CSng(Val(TextBox9.Text)))

		If Val(TextBox9.Text) = 0 Then
			TextBox9.Text = "2"
		End If

		'Manual Clipping Plane and edge points values
		DefineManualClippingValues()

	End Sub

	Private Sub textbox6_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox6.Leave
		TextBox6.Text = CStr(CSng(Val(TextBox6.Text)))

		If Val(TextBox6.Text) = 0 Then
			TextBox6.Text = "2.5"
		End If

		'Manual Clipping Plane and edge points values
		DefineManualClippingValues()

	End Sub

	Private Sub textbox5_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.Leave
		TextBox5.Text = CStr(CSng(Val(TextBox5.Text)))

		If Val(TextBox5.Text) = 0 Then
			TextBox5.Text = "3"
		End If

		'Manual Clipping Plane and edge points values
		DefineManualClippingValues()

	End Sub

	Private Sub textbox12_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
		TextBox12.Text = CStr(CSng(Val(TextBox12.Text)))

		If Val(TextBox12.Text) = 0 Then
			TextBox12.Text = "1.8"
		End If

		'Manual Clipping Plane and edge points values
		DefineManualClippingValues()
	End Sub

	Private Sub textbox11_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.Leave
		TextBox11.Text = CStr(CSng(Val(TextBox11.Text)))

		If Val(TextBox11.Text) = 0 Then
			TextBox11.Text = "2.3"
		End If

		'Manual Clipping Plane and edge points values
		DefineManualClippingValues()
	End Sub

	Private Sub textbox8_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox8.Leave
		TextBox8.Text = CStr(CSng(Val(TextBox8.Text)))

		If Val(TextBox8.Text) = 0 Then
			TextBox8.Text = "10"
		End If

		'Manual Clipping Plane and edge points values
		DefineManualClippingValues()

	End Sub

	Private Sub textbox7_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox7.Leave
		TextBox7.Text = CStr(CSng(Val(TextBox7.Text)))

		If Val(TextBox7.Text) = 0 Then
			TextBox7.Text = "10"
		End If

		'Manual Clipping Plane and edge points values
		DefineManualClippingValues()

	End Sub

	Private Sub textbox14_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.Leave
		TextBox14.Text = CStr(CSng(Val(TextBox14.Text)))

		' Leaving either 3D clip plane box reruns the internal/external check, so an external
		' value not above the internal one is raised to internal + 0.5.
		If Val(TextBox14.Text) = 0 Then
			TextBox14.Text = "8"
		End If

		'Manual Clipping Plane and edge points values
		DefineManualClippingValues()

	End Sub

	Private Sub textbox13_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox13.Leave
		TextBox13.Text = CStr(CSng(Val(TextBox13.Text)))

		If Val(TextBox13.Text) = 0 Then
			TextBox13.Text = "9"
		End If

		'Manual Clipping Plane and edge points values
		DefineManualClippingValues()

	End Sub

	Private Sub ComboBox1_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.DropDown
		ComboBox1.BackColor = Color.DarkGray
		ComboBox1.Refresh()
		' Blinking stops while the list is open so the color stays gray.
		Timer2.Enabled = False
	End Sub

	Private Sub ComboBox1_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.DropDownClosed
		' After the list closes, blinking resumes only if no probe file is chosen yet.
		If ProbeFileArm1_OK Then
			Timer2.Enabled = False
			ComboBox1.BackColor = Color.DarkGray
		Else
			Timer2.Enabled = True
		End If
	End Sub

	Private Sub ComboBox2_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.DropDown
		ComboBox2.BackColor = Color.DarkGray
		ComboBox2.Refresh()
		Timer3.Enabled = False
	End Sub

	Private Sub ComboBox2_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.DropDownClosed
		If ProbeFileArm2_OK Then
			Timer3.Enabled = False
			ComboBox2.BackColor = Color.DarkGray
		Else
			Timer3.Enabled = True
		End If
	End Sub

	'=============================================================================================
	' ComboBox_0 Value Changed Event
	'=============================================================================================
	Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
		' Single-arm mode needs only ComboBox1; dual-arm mode needs both probe files.
		If DualArmMode = False Then
			If ComboBox1.Text <> "" Then
				ProbeFilesOK = True
			Else
				ProbeFilesOK = False
			End If
		Else
            If (ComboBox1.Text <> "" And ComboBox2.Text <> "") Then
				ProbeFilesOK = True
			Else
				ProbeFilesOK = False
			End If
		End If

		'Disable timer2 (Boders to be reset only by call from timer2 / start of probefile selection)
		If ComboBox1.Text <> "" Then
			ProbeFileArm1_OK = True
			Timer2.Enabled = False
		Else
			ProbeFileArm1_OK = False
			Timer2.Enabled = True
		End If

		' When the check fails, the two program buttons keep their current state.
		If ProbeFilesOK = True Then
			OpenPPLaserCommand.Enabled = True
			OpenPPTactileCommand.Enabled = False

			'If ProbeFilesOK then set parameters here
			ProbeFileNameArm1 = ComboBox1.Text
            ProbeFileNameArm2 = ComboBox2.Text

		End If

	End Sub

	Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' This handler requires both probe files regardless of DualArmMode.
        If (ComboBox1.Text <> "" And ComboBox2.Text <> "") Then
            ProbeFilesOK = True
        Else
            ProbeFilesOK = False
        End If

        If ComboBox2.Text <> "" Then
            ProbeFileArm2_OK = True
            Timer3.Enabled = False
        Else
            ProbeFileArm2_OK = False
            Timer3.Enabled = True
        End If

		If ProbeFilesOK = True Then
			OpenPPLaserCommand.Enabled = True
			OpenPPTactileCommand.Enabled = False

			'If ProbeFilesOK then set parameters here
			ProbeFileNameArm1 = ComboBox1.Text
			ProbeFileNameArm2 = ComboBox2.Text

		End If

	End Sub


	Private Sub Timer2_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer2.Tick

		' The flag flips on every tick, so one red and gray cycle spans two timer intervals.
		If Timer2Interval = False Then
			Timer2Interval = True
		Else
			Timer2Interval = False
		End If


		'On open with no selection blink
		If Timer2Interval = True Then
			ComboBox1.BackColor = Color.Red

		Else
			ComboBox1.BackColor = Color.DarkGray

		End If

	End Sub


	Private Sub Timer3_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer3.Tick
		If Timer3Interval = False Then
			Timer3Interval = True
		Else
			Timer3Interval = False
		End If


		'On open with no selection blink
		If Timer3Interval = True Then
			' Same blink for the arm 2 list, in green-yellow.
			ComboBox2.BackColor = Color.GreenYellow

		Else
			ComboBox2.BackColor = Color.DarkGray

		End If

	End Sub

    Private Sub ComboBox3_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox3.DropDown
        'Disable timer4 (NC Default setting Boders to be reset only by call from timer4 / start of scan conversion type's selection)
        Timer4.Enabled = False
        ComboBox3.BackColor = Color.DarkGray
        Thread.Sleep(20)
        ComboBox3.Refresh()
    End Sub

    Private Sub ComboBox3_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox3.DropDownClosed
        ' SelectedIndex is -1 when the list was closed without a choice.
        ScanConversionType = ComboBox3.SelectedIndex

        If ScanConversionType = -1 Then
            'Enable timer4 (NC Default setting - Boder to blink / start of scan conversion type's selection)
            If PCDPP2 IsNot Nothing Then
                Timer4.Enabled = True
            End If
        Else
            'If ScanConversionType is set disable timer4
            'And Enable Start commnad button in Scan Boundary Mode Section (NC Default setting - Boder in default color)
            Timer4.Enabled = False
        End If

        'if both Laser and Tactile PPs loaded
        If PCDPP2 IsNot Nothing And ScanConversionType <> -1 Then
            ' Enabling Start raises StartConversionCommand_EnabledChanged, which disables every
            ' other top-level control except Exit and the menu strip.
            StartConversionCommand.Enabled = True
        End If
    End Sub


    Private Sub Timer4_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer4.Tick
        If Timer4Interval = False Then
            Timer4Interval = True
        Else
            Timer4Interval = False
        End If

        'On open with no selection blink
        If Timer4Interval = True Then
            ComboBox3.BackColor = Color.Blue
        Else
            ComboBox3.BackColor = Color.DarkGray
        End If

        'If ScanConversionType is set by selection disable timer4
        'And Enable Start commnad button in Scan Boundary Mode Section (NC Default setting - Boder in default color)
        If ScanConversionType <> -1 Then
            ' The timer stops itself once a scan conversion type is chosen.
            Timer4.Enabled = False
        End If
    End Sub


	'One button based Scan Boundary Mode start [begin]
	Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
		If RadioButton1.Checked Then
			ConvertMachineMotion = False
			ConvertTools = False

			'Convert to new point cloud
			CreateNewPointCloud = True
			' Both modes use the same point cloud name; only CreateNewPointCloud decides whether
			' it is created.
			NewPointCloudName = "POINTCLOUD_1"

			GlobalConversionType = 1

			Text2.Text = LaserPPNameMode1

		End If

	End Sub

	Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
		If RadioButton2.Checked Then
			' Mode 2 also converts machine motion and tools.
			ConvertMachineMotion = True
			ConvertTools = True

			'Convert to exisitng point cloud (from Tactile PP)
			CreateNewPointCloud = False
			NewPointCloudName = "POINTCLOUD_1"

			GlobalConversionType = 2

			Text2.Text = LaserPPNameMode2
		End If

	End Sub
	'One button based Scan Boundary Mode start [end]

    ' Partial conversion [begin]

    Private Sub CheckBox3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        If CheckBox3.Checked = True Then
            ' Partial conversion needs a CONV_START label in the source program. When the lookup
            ' yields Nothing, the box is unchecked again.
            LabelPartialCmd = CMDs1.Item("CONV_START")
            If LabelPartialCmd Is Nothing Then
                MsgBox("Partial conversion not possible. Please add the ""CONV_START"" label in the source partprogram.", MsgBoxStyle.Critical)
                PartialConversion = False
                ' Unchecking re-enters this handler, which sets PartialConversion to False again.
                CheckBox3.Checked = False
            Else
                PartialConversion = True
            End If
        Else
            PartialConversion = False
        End If
    End Sub

    ' Partial conversion [end]

    ' #1305801 [BEGIN]

    Private Sub CheckBox4_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox4.CheckedChanged
        If CheckBox4.Checked = True Then
            MeasCylAdapt = True
        Else
            MeasCylAdapt = False
        End If
    End Sub

    ' #1305801 [END]

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.CheckState = CheckState.Checked Then
            CP2DFeatures = True
        Else
            CP2DFeatures = False
        End If

    End Sub

    ' #350121 [BEGIN]
    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.CheckState = CheckState.Checked Then
			StudsPP = True 'new studied partprogram
			CheckBox4.Enabled = True

		Else
			StudsPP = False 'new studied partprogram
			' Unchecking CheckBox4 runs its handler, which clears MeasCylAdapt before the box is
			' disabled.
			CheckBox4.Checked = False '#350090
			CheckBox4.Enabled = False
		End If
    End Sub
    ' #350121 [END]

    Private Const ConstClassName As String = "Form1"

    Private Sub StartConversionCommand_EnabledChanged(sender As Object, e As EventArgs) Handles StartConversionCommand.EnabledChanged
        Dim currentMethod As String = String.Format("{0} - {1}", ConstClassName, NameOf(StartConversionCommand_EnabledChanged))

        Try

            If StartConversionCommand.Enabled Then
                ' Me.Controls holds only top-level controls. Controls inside a container are
                ' disabled through their container.
                For Each item As Control In Me.Controls
                    Dim controlType As Type = item.GetType()
                    If String.Equals(controlType.Name, NameOf(MenuStrip)) AndAlso Diagnostics.Debugger.IsAttached Then
                        Diagnostics.Debugger.Break()
                    End If

#Disable Warning BC42016
                    Select Case (controlType.Name)
#Enable Warning BC42016
                        Case NameOf(MenuStrip)
                            If Diagnostics.Debugger.IsAttached Then Diagnostics.Debugger.Break()
                            Continue For
                    End Select

                    If item Is MenuStrip Then
                        Continue For
                    End If

                    ' Start and Exit stay enabled. Nothing here re-enables the other controls when
                    ' Start is disabled again.
                    If Not item Is StartConversionCommand And Not item Is ExitCommand Then
                        item.Enabled = False
                    End If

                Next
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, currentMethod, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub SelectedPCDMISVersionValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PCDVersionsCombobox.SelectedValueChanged
        Try
            Dim list = TryCast(sender, ComboBox)
            If list IsNot Nothing Then
                ' Every change in the version list is written to the settings at once.
                AppWindowView.SettingsView.SelectedPCDVersion = list.Text
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, $"{ConstClassName} - {NameOf(SelectedPCDMISVersionValueChanged)}")
        End Try
    End Sub
End Class
