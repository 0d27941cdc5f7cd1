' Connects the form to PC-DMIS through its automation objects and loads the part program the
' conversion works on. The Open button runs a fixed sequence: check for a running PCDLRN process,
' create the application object, then read the version and language, then list the .PRB files in
' the probe search directory. OpenPartProgram1 opens a part program, takes its windows, starts the
' timers and records the load-probe file names for each arm, plus the "CONV_START" label command.
' ExpandAllCollapsedGroups later walks the command list up to that label. State passes between
' steps through form-level fields such as PCDApp, CMDs1, strProbefilesPath and strPCDMISLanguage.
Imports PCDLRN

Partial Friend Class Form1
	Inherits System.Windows.Forms.Form

	Public WithEvents PCDVersionsCombobox As System.Windows.Forms.ComboBox
	Public WithEvents Check7 As System.Windows.Forms.CheckBox
	Public WithEvents Check6 As System.Windows.Forms.CheckBox
	Public WithEvents Check1 As System.Windows.Forms.CheckBox
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents OpenPPTactileCommand As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button

	Private Sub Check1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.CheckStateChanged
		If PCDApp Is Nothing Then
			' With no application object yet, the box is forced back to unchecked, which raises
			' this event again and lands in this same branch.
			Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
		Else
			If Check1.CheckState = CheckState.Checked Then
				PCDApp.Visible = True
			Else
				PCDApp.Visible = False
			End If
		End If
	End Sub

	Private Sub Check6_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check6.CheckStateChanged
		If Check6.CheckState = CheckState.Checked Then
			ConvertFeaturesToEdgePoints = True
		Else
			ConvertFeaturesToEdgePoints = False
		End If
	End Sub

	Private Sub Check7_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check7.CheckStateChanged
		If Check7.CheckState = CheckState.Checked Then
			ClippingParametersAuto = True
			' Defaults are loaded on switching to automatic mode, because the manual clipping
			' fields are hidden from then on.
			LoadDefaultClippingValues()
			GroupBox1.Visible = False
			' Automatic mode shrinks the form to 434 pixels high and lifts the progress bar to y
			' 362. Manual mode restores 608 and stacks the controls: if Frame1 has top 200 and
			' height 100, GroupBox1 goes to y 310 and the progress bar sits 4 pixels below
			' GroupBox1.
			Me.Size = New Drawing.Size(Me.Size.Width, 434)
			ProgressBar1.Location = New Point(128, 362)
		Else
			ClippingParametersAuto = False
			GroupBox1.Visible = True
			Me.Size = New Drawing.Size(Me.Size.Width, 608)
			GroupBox1.Location = New Point(128, Frame1.Top + Frame1.Height + 10)
			ProgressBar1.Location = New Point(128, GroupBox1.Top + GroupBox1.Height + 4)
		End If
	End Sub

	''' <summary>
	''' Reads the probe search directory from the PC-DMIS settings for strPCDMISVersion and stores
	''' it in strProbefilesPath, which GetPCDMISProbeFilesNames reads. Any failure shows a message
	''' and returns Nothing, and the Open handler treats that as an empty path.
	''' </summary>
	Private Function GetPCDMISProbefilesPath() As String
		GetPCDMISProbefilesPath = Nothing
		Try
			Trace.WriteLine("GetPCDMISProbefilesPath - Entry")

			Dim success As Boolean = False
			Dim searchOrder As String = ""

			' Declared as Object, so GetValue is late-bound and its last argument receives the
			' value that was read.
			Dim sh As Object = New PcdmisSettings.SettingsHandler(strPCDMISVersion)
			Dim ActualSetting As Object = "Option"
			Dim probesPath As String = String.Empty

			success = sh.GetValue(1, ActualSetting, "LoadProbeUserSearchDirectory", probesPath)

			If Not success Then
				Throw New Exception(String.Format("{0} - {1}", "LoadProbeUserSearchDirectory", "Error"))
			End If

			success = sh.GetValue(1, ActualSetting, "SearchOrder", searchOrder)

			If Not success Then
				Throw New Exception(String.Format("{0} - {1}", "SearchOrder", "Error"))
			End If

			strProbefilesPath = probesPath

			Trace.WriteLine("GetPCDMISProbefilesPath" & " - " & "strProbefilesPath : " & strProbefilesPath)

			Trace.WriteLine("GetPCDMISProbefilesPath - Entry")

			GetPCDMISProbefilesPath = strProbefilesPath

		Catch ex As Exception
			MessageBox.Show(ex.Message, "GetPCDMISProbefilesPath", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
		End Try
	End Function

	''' <summary>
	''' Adds each top-level *.PRB name to strProbeFileName starting at index 1, and to both probe
	''' combo boxes. Existing items are not cleared, so each call appends.
	''' </summary>
	Private Sub GetPCDMISProbeFilesNames()
		Try
			Trace.WriteLine("GetPCDMISProbeFilesNames - Entry")

			Dim inums As Integer = 0
			Dim lastBackslash As Integer = 0
			Dim FileName As String = ""
			Dim Files As Object

			Files = My.Computer.FileSystem.GetFiles(strProbefilesPath, FileIO.SearchOption.SearchTopLevelOnly, "*.PRB")

			For Each fileFound As String In Files
				inums = inums + 1
				' InStrRev gives the 1-based position of the last backslash, and Right keeps what
				' follows it. For "C:\Probes\T1.PRB" (16 characters, backslash at 10) it keeps 6
				' characters, "T1.PRB".
				lastBackslash = InStrRev(fileFound, "\", Len(fileFound))
				FileName = Microsoft.VisualBasic.Right(fileFound, Len(fileFound) - lastBackslash)
				strProbeFileName(inums) = FileName
				ComboBox1.Items.Add(strProbeFileName(inums))
				ComboBox2.Items.Add(strProbeFileName(inums))

				Trace.WriteLine(String.Format("{0} - {1}", "GetPCDMISProbeFilesNames", strProbeFileName(inums)))
			Next fileFound

			Trace.WriteLine("GetPCDMISProbeFilesNames - Done")

		Catch ex As Exception
			MessageBox.Show(ex.Message, "GetPCDMISProbeFilesNames", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
		End Try
	End Sub

	''' <summary>
	''' The steps depend on each other's results: the application object must exist before the
	''' version, language and probe lookups. An empty probe path throws, and the catch below then
	''' ends the application.
	''' </summary>
	Private Sub Command_OpenPCDMIS(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Try
			Trace.WriteLine("Command_OpenPCDMIS - Entry")

			Dim ErrorOpening As Boolean = False
			Dim PCDMISRunning As Boolean = False
			Dim PCDProcess As Process = Nothing

			CheckPCDMISRunning(PCDMISRunning, PCDProcess)

			' A PCDLRN process with no main window title is killed and treated as not running;
			' only one that has a window blocks opening.
			If Not PCDProcess Is Nothing Then
				If PCDProcess.MainWindowTitle = "" Then
					PCDProcess.Kill()
					PCDProcess = Nothing
					PCDMISRunning = False
				End If
			End If

			If PCDMISRunning Then
				MsgBox("There is an instance of PC●DMIS running. Please EXIT PC●DMIS Before click on OPEN PC●DMIS button. ", vbOKOnly + vbCritical + vbDefaultButton1)
				Exit Sub
			End If

			Trace.WriteLine("Command_OpenPCDMIS - PCDMISRunning : " & CStr(PCDMISRunning))

			PCDProcess = Nothing

			Me.Cursor = Cursors.AppStarting
			Create_Object(ErrorOpening)
			Me.Cursor = Cursors.Arrow
			If ErrorOpening Then Exit Sub
			CheckBox3.Checked = False
			OpenPPTactileCommand.Enabled = True
			Command1.Enabled = False
			Check1.Enabled = True
			Check1.CheckState = CheckState.Checked

			DeterminePCDMISVersion()

			DeterminePCDMISLanguage()

			If String.IsNullOrEmpty(GetPCDMISProbefilesPath()) Then
				Throw New Exception("The specific probe directory may not be empty. Please assign a specific probe directory in the Search Path dialog in PC-DMIS." & vbNewLine & vbNewLine & "The application will close.")
			Else
				GetPCDMISProbeFilesNames()
			End If

			' Only English, Spanish or an undetected language may continue; any other language
			' releases the PC-DMIS objects and ends the program.
			If strPCDMISLanguage <> "ES" And strPCDMISLanguage <> "EN" And strPCDMISLanguage <> "" Then
				MsgBox("This software would run correctly only if PC●DMIS is configured in English. Please change PC●DMIS language and run again LaserConverter. ", vbOKOnly + vbCritical + vbDefaultButton1)
				DestroyPCDMISObjects()
				End
			End If

			If strPCDMISLanguage = "" Then
				MsgBox("Unable to determine PC●DMIS language. Please be sure that is correctly configured in English or Spanish. Otherwise the conversion will fail. ", vbOKOnly + vbExclamation + vbDefaultButton1)
			End If

		Catch ex As Exception
			MessageBox.Show(ex.Message, "Command_OpenPCDMIS", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			End
		End Try
	End Sub

	''' <summary>
	''' Stops at the first process named PCDLRN. When none is found the ByRef outputs are left as
	''' passed, so the caller initializes them.
	''' </summary>
	Private Sub CheckPCDMISRunning(ByRef PCDMISRunning As Boolean, ByRef PCDProcess As Process)
		Try
			Dim procinfo As Process
			Dim procs As Process() = Process.GetProcesses()

			For Each procinfo In procs
				If procinfo.ProcessName = "PCDLRN" Then
					PCDMISRunning = True
					PCDProcess = procinfo
					Exit For
				End If
			Next

		Catch ex As Exception
			MessageBox.Show(ex.Message, "CheckPCDMISRunning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
		End Try
	End Sub

	''' <summary>
	''' Chooses the version whose name matches the combo text among entries 1 to 100, or entry 1
	''' when the combo is hidden. It then creates the application and insists that no part program
	''' is open. Cancel or an error sets ErrorOpening and re-enables the version combo.
	''' </summary>
	Private Sub Create_Object(ByRef ErrorOpening As Boolean)
		Try
			Trace.WriteLine("Create_Object - Entry")

			Dim Found As Boolean = False
			Dim PCDVersion As String = ""
			Dim answer As Integer = 0

			ErrorOpening = False
			Dim VersionNum As Double = 0
			PCDVersionsCombobox.Enabled = False

			If PCDVersionsCombobox.Visible = True Then
				'Search for the proper version
				For ct1 = 1 To 100
					If PCDVersionsCombobox.Text = PCDMIS_Version(ct1).strVersionName Then
						PCDVersion = PCDMIS_Version(ct1).strVersionNumber
						Exit For
					End If
				Next
			Else
				PCDVersion = PCDMIS_Version(1).strVersionNumber
			End If

			' The string is converted implicitly to Double; for example "8.0" is below 8.1 and is
			' rejected before any object is created.
			VersionNum = PCDVersion
			If VersionNum < 8.1 Then
				MsgBox("The minimum PC-DMIS version needed for the converter is 2013 MR1. Please use this version or newer!!", vbOKCancel + vbCritical + vbQuestion)
				PCDVersionsCombobox.Enabled = True
				ErrorOpening = True
				Exit Sub
			End If

			If PCDVersion <> "" Then
				' The version is appended to the ProgID, so version "9.1" requests
				' "pcdlrn.application.9.1".
				PCDApp = CreateObject("pcdlrn.application." & PCDVersion, "")
			Else
				PCDApp = CreateObject("pcdlrn.application", "")
			End If

			PCDMIS_Version(0).dblVersionNumber = PCDVersion

			PCDApp.Visible = True
			PCDApp.VerboseDialogs = 0

			VerifyOpenedPartProgram(Found)

			' Repeats until no part program is active or the user cancels. Found is reset first
			' because VerifyOpenedPartProgram only ever sets it to True.
			Do While Found
				answer = MsgBox("There can't be a program opened in PC●DMIS to start conversion." & vbCrLf & "Please close all open programs NOW, before clicking OK in this dialog.     ", vbOKCancel + vbCritical)
				If answer = vbCancel Then
					PCDApp = Nothing
					ErrorOpening = True
					Exit Sub
				Else
					Found = False
					VerifyOpenedPartProgram(Found)
				End If
			Loop

			Trace.WriteLine("Create_Object - Done")

		Catch ex As Exception
			MessageBox.Show(ex.Message, "Create_Object", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			PCDVersionsCombobox.Enabled = True
			ErrorOpening = True
		End Try
	End Sub

	''' <summary>
	''' Only sets AlreadyOpen to True when a part program is active and never clears it, so callers
	''' reset it before each call.
	''' </summary>
	Private Sub VerifyOpenedPartProgram(ByRef AlreadyOpen As Boolean)
		If Not PCDApp.ActivePartProgram Is Nothing Then
			PCDPPDummy = PCDApp.ActivePartProgram
		Else
			PCDPPDummy = Nothing
		End If
		PCDPPDummy = PCDApp.ActivePartProgram
		'When there is No part programs opened in PC-DMIS, no matter if is maximized or not, I obtain a NULL object.
		If Not PCDPPDummy Is Nothing Then
			AlreadyOpen = True
			PCDPPDummy = Nothing
		End If
	End Sub

	''' <summary>
	''' Sets ErrorOpening only when no program becomes active after Open; otherwise the caller's
	''' value stands. CMDs1 and LabelPartialCmd, which ExpandAllCollapsedGroups needs, are set here.
	''' </summary>
	Private Sub OpenPartProgram1(ByRef PPName As String, ByRef MachineName As String, ByRef ErrorOpening As Boolean)
		Dim Found As Boolean = False
		Dim answer As Integer = 0
		VerifyOpenedPartProgram(Found)
		Do While Found
			answer = MsgBox("There can't be part programs opened in PC●DMIS to start conversion process. Please close all open programs NOW, before clicking OK in this dialog.", vbOKCancel + vbCritical + vbQuestion)
			Found = False
			VerifyOpenedPartProgram(Found)
		Loop

		PCDPPs = PCDApp.PartPrograms
		' The parentheses pass copies, so Open cannot change PPName or MachineName.
		PCDPPs.Open((PPName), (MachineName))
		PCDPP1 = PCDApp.ActivePartProgram

		If PCDPP1 Is Nothing Then
			ErrorOpening = True
			Exit Sub
		End If

		PartProgram1Units = PCDPP1.Units
		PCD_EW1 = PCDApp.ActivePartProgram.EditWindow
		PCD_CW1 = PCDPP1.CadWindows.Item(1)
		PCD_RW1 = PCDPP1.ReportWindow
		PCD_EW1.Visible = True
		PCD_CW1.Visible = True
		PCD_RW1.Visible = False
		Check1.CheckState = CheckState.Checked

		' Dual-arm mode additionally enables ComboBox2 and Timer3.
		DualArmMode = PCDPP1.ConnectedToSlave
		ComboBox1.Enabled = True
		If DualArmMode Then ComboBox2.Enabled = True

		Timer2.Enabled = True
		If DualArmMode Then Timer3.Enabled = True
		Timer4.Enabled = True

		'Find the tactile probe the user has suggested to use
		CMDs1 = PCDPP1.Commands
		Dim ncmds1 As Long = CMDs1.Count
		' Single-arm mode stops at the first master-arm load probe. In dual-arm mode the scan
		' continues until both names are set, so a later master-arm load probe can replace arm 1's
		' name until the slave's name is found.
		For ct1 = 1 To ncmds1
			Cmd1 = CMDs1.Item(ct1)
			If Cmd1.IsLoadProbe And Cmd1.MasterArm Then
				ProbeFileNameArm1_Tactile = Cmd1.LoadProbeCommand.FileName
				If DualArmMode = False Then
					Exit For
				End If
			End If
			If Cmd1.IsLoadProbe And Cmd1.SlaveArm Then
				ProbeFileNameArm2_Tactile = Cmd1.LoadProbeCommand.FileName
			End If
			If ProbeFileNameArm1_Tactile <> "" And DualArmMode = False Then
				Exit For
			ElseIf ProbeFileNameArm1_Tactile <> "" And ProbeFileNameArm2_Tactile <> "" And DualArmMode = True Then
				Exit For
			End If
		Next

		Cmd1 = CMDs1.Item(3)
		' The command is looked up by its ID, and its flow-control label becomes the stop point
		' for ExpandAllCollapsedGroups.
		LabelPartialCmd = CMDs1.Item("CONV_START")

		' The application was forced visible while the windows were set up; the user's chosen
		' visibility and the checkbox are restored together.
		PCDApp.Visible = IWantPCDMISVisible
		Check1.Checked = IWantPCDMISVisible

	End Sub

	''' <summary>
	''' Starting at the third command, sets SHOW_DETAILS on each group start to the yes word for
	''' English or Spanish; other languages leave groups as they are. With ToLabel True it stops at
	''' the flow-control command whose label matches CONV_START's.
	''' </summary>
	Private Sub ExpandAllCollapsedGroups(ByRef ToLabel As Boolean)
		Dim Cmd1 As Command
		Dim ncmds1 As Long = CMDs1.Count
		For ct1 = 3 To ncmds1
			Cmd1 = CMDs1.Item(ct1)
			If Cmd1.Type = OBTYPE.EW_GROUP_START Then
				If strPCDMISLanguage = "EN" Then
					RetVal = Cmd1.PutText("YES", ENUM_FIELD_TYPES.SHOW_DETAILS, 0)
				End If
				If strPCDMISLanguage = "ES" Then
					RetVal = Cmd1.PutText("SI", ENUM_FIELD_TYPES.SHOW_DETAILS, 0)
				End If
			End If
			If Cmd1.IsFlowControl And ToLabel Then
				If Cmd1.FlowControlCommand.Label = LabelPartialCmd.FlowControlCommand.Label Then
					Exit Sub
				End If
			End If
		Next
	End Sub

End Class
