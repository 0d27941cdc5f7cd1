<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents Label1 As Label
    Public WithEvents Label2 As Label
    Public WithEvents Label3 As Label
    Public WithEvents Timer1 As Timer

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Command1 = New Button()
        Me.OpenPPTactileCommand = New Button()
        Me.OpenPPLaserCommand = New Button()
        Me.StartConversionCommand = New Button()
        Me.ExitCommand = New Button()
        Me.PCDVersionsCombobox = New ComboBox()
        Me.Check1 = New CheckBox()
        Me.CheckBox5 = New CheckBox()
        Me.Text1 = New TextBox()
        Me.Text2 = New TextBox()
        Me.Label2 = New Label()
        Me.Label1 = New Label()
        Me.Label3 = New Label()
        Me.Label4 = New Label()
        Me.Label5 = New Label()
        Me.Frame1 = New GroupBox()
        Me.Label6 = New Label()
        Me.ComboBox1 = New ComboBox()
        Me.Label7 = New Label()
        Me.ComboBox2 = New ComboBox()
        Me.Label26 = New Label()
        Me.ComboBox3 = New ComboBox()
        Me.RadioButton1 = New RadioButton()
        Me.RadioButton2 = New RadioButton()
        Me.Check7 = New CheckBox()
        Me.Check6 = New CheckBox()
        Me.CheckBox1 = New CheckBox()
        Me.CheckBox2 = New CheckBox()
        Me.CheckBox3 = New CheckBox()
        Me.CheckBox4 = New CheckBox()
        Me.GroupBox1 = New GroupBox()
        Me.Label10 = New Label()
        Me.Label11 = New Label()
        Me.Label12 = New Label()
        Me.Label8 = New Label()
        Me.TextBox1 = New TextBox()
        Me.Label9 = New Label()
        Me.TextBox2 = New TextBox()
        Me.Label15 = New Label()
        Me.TextBox4 = New TextBox()
        Me.Label14 = New Label()
        Me.TextBox3 = New TextBox()
        Me.Label21 = New Label()
        Me.TextBox10 = New TextBox()
        Me.Label20 = New Label()
        Me.TextBox9 = New TextBox()
        Me.Label17 = New Label()
        Me.TextBox6 = New TextBox()
        Me.Label16 = New Label()
        Me.TextBox5 = New TextBox()
        Me.Label23 = New Label()
        Me.TextBox12 = New TextBox()
        Me.Label22 = New Label()
        Me.TextBox11 = New TextBox()
        Me.Label19 = New Label()
        Me.TextBox8 = New TextBox()
        Me.Label18 = New Label()
        Me.TextBox7 = New TextBox()
        Me.Label25 = New Label()
        Me.TextBox14 = New TextBox()
        Me.Label24 = New Label()
        Me.TextBox13 = New TextBox()
        Me.Label13 = New Label()
        Me.ProgressBar1 = New ProgressBar()
        Me.Timer1 = New Timer(Me.components)
        Me.Timer2 = New Timer(Me.components)
        Me.Timer3 = New Timer(Me.components)
        Me.Timer4 = New Timer(Me.components)
        Me.ContextMenuStrip1 = New ContextMenuStrip(Me.components)
        Me.MenuStrip = New MenuStrip()
        Me.FileToolStripMenuItem = New ToolStripMenuItem()
        Me.LogfileToolStripMenuItem = New ToolStripMenuItem()
        Me.OpenLogFileMenuItem = New ToolStripMenuItem()
        Me.OpenLogFileFolderMenuItem = New ToolStripMenuItem()
        Me.CommonDialog1Open = New OpenFileDialog()
        Me.Frame1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.MenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip: File > Logfile > Open log file / Open log file folder
        '
        Me.MenuStrip.Items.AddRange(New ToolStripItem() {Me.FileToolStripMenuItem})
        Me.MenuStrip.Name = "MenuStrip"
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Me.LogfileToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Text = "&File"
        Me.LogfileToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Me.OpenLogFileMenuItem, Me.OpenLogFileFolderMenuItem})
        Me.LogfileToolStripMenuItem.Name = "LogfileToolStripMenuItem"
        Me.LogfileToolStripMenuItem.Text = "Logfile"
        Me.OpenLogFileMenuItem.Name = "OpenLogFileMenuItem"
        Me.OpenLogFileMenuItem.Text = "Open log file"
        Me.OpenLogFileFolderMenuItem.Name = "OpenLogFileFolderMenuItem"
        Me.OpenLogFileFolderMenuItem.Text = "Open log file folder"
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        '
        'Timers: Timer1 updates the times, Timer2 to Timer4 make the lists blink
        '
        Me.Timer1.Interval = 1000
        Me.Timer2.Interval = 500
        Me.Timer3.Interval = 500
        Me.Timer4.Interval = 500
        '
        'Command1
        '
        Me.Command1.Location = New Point(12, 35)
        Me.Command1.Size = New Size(105, 34)
        Me.Command1.Name = "Command1"
        Me.Command1.Text = "Open PC●DMIS"
        '
        'OpenPPTactileCommand
        '
        Me.OpenPPTactileCommand.Location = New Point(12, 75)
        Me.OpenPPTactileCommand.Size = New Size(105, 34)
        Me.OpenPPTactileCommand.Name = "OpenPPTactileCommand"
        Me.OpenPPTactileCommand.Text = "Tactile program"
        Me.OpenPPTactileCommand.Enabled = False
        '
        'OpenPPLaserCommand
        '
        Me.OpenPPLaserCommand.Location = New Point(12, 115)
        Me.OpenPPLaserCommand.Size = New Size(105, 34)
        Me.OpenPPLaserCommand.Name = "OpenPPLaserCommand"
        Me.OpenPPLaserCommand.Text = "Laser program"
        Me.OpenPPLaserCommand.Enabled = False
        '
        'StartConversionCommand
        '
        Me.StartConversionCommand.Location = New Point(12, 155)
        Me.StartConversionCommand.Size = New Size(105, 34)
        Me.StartConversionCommand.Name = "StartConversionCommand"
        Me.StartConversionCommand.Text = "Start"
        Me.StartConversionCommand.Enabled = False
        '
        'ExitCommand
        '
        Me.ExitCommand.Location = New Point(12, 195)
        Me.ExitCommand.Size = New Size(105, 34)
        Me.ExitCommand.Name = "ExitCommand"
        Me.ExitCommand.Text = "Exit"
        '
        'PCDVersionsCombobox
        '
        Me.PCDVersionsCombobox.Location = New Point(128, 35)
        Me.PCDVersionsCombobox.Size = New Size(150, 21)
        Me.PCDVersionsCombobox.Name = "PCDVersionsCombobox"
        Me.PCDVersionsCombobox.DropDownStyle = ComboBoxStyle.DropDownList
        '
        'Check1
        '
        Me.Check1.Location = New Point(290, 35)
        Me.Check1.Size = New Size(130, 21)
        Me.Check1.Name = "Check1"
        Me.Check1.Text = "Show PC●DMIS"
        '
        'CheckBox5
        '
        Me.CheckBox5.Location = New Point(430, 35)
        Me.CheckBox5.Size = New Size(200, 21)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Text = "Can edit comment"
        '
        'Text1
        '
        Me.Text1.Location = New Point(128, 63)
        Me.Text1.Size = New Size(610, 20)
        Me.Text1.Name = "Text1"
        Me.Text1.Text = "Origin Tactile partprogram"
        Me.Text1.ReadOnly = True
        '
        'Text2
        '
        Me.Text2.Location = New Point(128, 90)
        Me.Text2.Size = New Size(610, 20)
        Me.Text2.Name = "Text2"
        Me.Text2.Text = "Destination laser partprogram"
        Me.Text2.ReadOnly = True
        '
        'Label2
        '
        Me.Label2.Location = New Point(128, 117)
        Me.Label2.Size = New Size(610, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New Point(128, 137)
        Me.Label1.Size = New Size(150, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New Point(290, 137)
        Me.Label3.Size = New Size(300, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New Point(128, 157)
        Me.Label4.Size = New Size(150, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = ""
        '
        'Label5
        '
        Me.Label5.Location = New Point(290, 157)
        Me.Label5.Size = New Size(300, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = ""
        '
        'Frame1
        '
        Me.Frame1.Location = New Point(128, 177)
        Me.Frame1.Size = New Size(610, 175)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Text = "Conversion"
        '
        'Label6
        '
        Me.Label6.Location = New Point(8, 23)
        Me.Label6.Size = New Size(110, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Text = "Laser probe arm 1"
        Me.Frame1.Controls.Add(Me.Label6)
        '
        'ComboBox1
        '
        Me.ComboBox1.Location = New Point(120, 20)
        Me.ComboBox1.Size = New Size(170, 21)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.DropDownStyle = ComboBoxStyle.DropDownList
        Me.Frame1.Controls.Add(Me.ComboBox1)
        '
        'Label7
        '
        Me.Label7.Location = New Point(300, 23)
        Me.Label7.Size = New Size(110, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Text = "Laser probe arm 2"
        Me.Frame1.Controls.Add(Me.Label7)
        '
        'ComboBox2
        '
        Me.ComboBox2.Location = New Point(412, 20)
        Me.ComboBox2.Size = New Size(190, 21)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.DropDownStyle = ComboBoxStyle.DropDownList
        Me.Frame1.Controls.Add(Me.ComboBox2)
        '
        'Label26
        '
        Me.Label26.Location = New Point(8, 52)
        Me.Label26.Size = New Size(110, 16)
        Me.Label26.Name = "Label26"
        Me.Label26.Text = "Scan conversion"
        Me.Frame1.Controls.Add(Me.Label26)
        '
        'ComboBox3
        '
        Me.ComboBox3.Location = New Point(120, 49)
        Me.ComboBox3.Size = New Size(250, 21)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.DropDownStyle = ComboBoxStyle.DropDownList
        Me.Frame1.Controls.Add(Me.ComboBox3)
        '
        'RadioButton1
        '
        Me.RadioButton1.Location = New Point(8, 78)
        Me.RadioButton1.Size = New Size(290, 21)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Text = "Mode 1: laser features from a new point cloud"
        Me.Frame1.Controls.Add(Me.RadioButton1)
        '
        'RadioButton2
        '
        Me.RadioButton2.Location = New Point(300, 78)
        Me.RadioButton2.Size = New Size(300, 21)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Text = "Mode 2: machine motion and tips converted"
        Me.Frame1.Controls.Add(Me.RadioButton2)
        '
        'Check7
        '
        Me.Check7.Location = New Point(8, 103)
        Me.Check7.Size = New Size(290, 21)
        Me.Check7.Name = "Check7"
        Me.Check7.Text = "Automatic clipping values"
        Me.Frame1.Controls.Add(Me.Check7)
        '
        'Check6
        '
        Me.Check6.Location = New Point(300, 103)
        Me.Check6.Size = New Size(300, 21)
        Me.Check6.Name = "Check6"
        Me.Check6.Text = "Convert features to edge points"
        Me.Frame1.Controls.Add(Me.Check6)
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New Point(8, 126)
        Me.CheckBox1.Size = New Size(290, 21)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Text = "2D features clip planes"
        Me.Frame1.Controls.Add(Me.CheckBox1)
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New Point(300, 126)
        Me.CheckBox2.Size = New Size(300, 21)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Text = "Studs partprogram"
        Me.Frame1.Controls.Add(Me.CheckBox2)
        '
        'CheckBox3
        '
        Me.CheckBox3.Location = New Point(8, 149)
        Me.CheckBox3.Size = New Size(290, 21)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Text = "Partial conversion (from label CONV_START)"
        Me.CheckBox3.Enabled = False
        Me.Frame1.Controls.Add(Me.CheckBox3)
        '
        'CheckBox4
        '
        Me.CheckBox4.Location = New Point(300, 149)
        Me.CheckBox4.Size = New Size(300, 21)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Text = "Adapt cylinders (studs)"
        Me.CheckBox4.Enabled = False
        Me.Frame1.Controls.Add(Me.CheckBox4)
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New Point(128, 362)
        Me.GroupBox1.Size = New Size(610, 170)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Text = "Manual clipping values"
        Me.GroupBox1.Visible = False
        '
        'Label10
        '
        Me.Label10.Location = New Point(8, 16)
        Me.Label10.Size = New Size(190, 16)
        Me.Label10.Name = "Label10"
        Me.Label10.Text = "Surface and edge points"
        Me.GroupBox1.Controls.Add(Me.Label10)
        '
        'Label11
        '
        Me.Label11.Location = New Point(208, 16)
        Me.Label11.Size = New Size(190, 16)
        Me.Label11.Name = "Label11"
        Me.Label11.Text = "2D features"
        Me.GroupBox1.Controls.Add(Me.Label11)
        '
        'Label12
        '
        Me.Label12.Location = New Point(408, 16)
        Me.Label12.Size = New Size(190, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Text = "3D features"
        Me.GroupBox1.Controls.Add(Me.Label12)
        '
        'Label8
        '
        Me.Label8.Location = New Point(8, 39)
        Me.Label8.Size = New Size(130, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Text = "Surface horizontal"
        Me.GroupBox1.Controls.Add(Me.Label8)
        '
        'TextBox1
        '
        Me.TextBox1.Location = New Point(140, 36)
        Me.TextBox1.Size = New Size(50, 20)
        Me.TextBox1.Name = "TextBox1"
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        '
        'Label9
        '
        Me.Label9.Location = New Point(8, 61)
        Me.Label9.Size = New Size(130, 16)
        Me.Label9.Name = "Label9"
        Me.Label9.Text = "Surface vertical"
        Me.GroupBox1.Controls.Add(Me.Label9)
        '
        'TextBox2
        '
        Me.TextBox2.Location = New Point(140, 58)
        Me.TextBox2.Size = New Size(50, 20)
        Me.TextBox2.Name = "TextBox2"
        Me.GroupBox1.Controls.Add(Me.TextBox2)
        '
        'Label15
        '
        Me.Label15.Location = New Point(8, 83)
        Me.Label15.Size = New Size(130, 16)
        Me.Label15.Name = "Label15"
        Me.Label15.Text = "Edge horizontal"
        Me.GroupBox1.Controls.Add(Me.Label15)
        '
        'TextBox4
        '
        Me.TextBox4.Location = New Point(140, 80)
        Me.TextBox4.Size = New Size(50, 20)
        Me.TextBox4.Name = "TextBox4"
        Me.GroupBox1.Controls.Add(Me.TextBox4)
        '
        'Label14
        '
        Me.Label14.Location = New Point(8, 105)
        Me.Label14.Size = New Size(130, 16)
        Me.Label14.Name = "Label14"
        Me.Label14.Text = "Edge vertical"
        Me.GroupBox1.Controls.Add(Me.Label14)
        '
        'TextBox3
        '
        Me.TextBox3.Location = New Point(140, 102)
        Me.TextBox3.Size = New Size(50, 20)
        Me.TextBox3.Name = "TextBox3"
        Me.GroupBox1.Controls.Add(Me.TextBox3)
        '
        'Label21
        '
        Me.Label21.Location = New Point(8, 127)
        Me.Label21.Size = New Size(130, 16)
        Me.Label21.Name = "Label21"
        Me.Label21.Text = "Edge indent"
        Me.GroupBox1.Controls.Add(Me.Label21)
        '
        'TextBox10
        '
        Me.TextBox10.Location = New Point(140, 124)
        Me.TextBox10.Size = New Size(50, 20)
        Me.TextBox10.Name = "TextBox10"
        Me.GroupBox1.Controls.Add(Me.TextBox10)
        '
        'Label20
        '
        Me.Label20.Location = New Point(8, 149)
        Me.Label20.Size = New Size(130, 16)
        Me.Label20.Name = "Label20"
        Me.Label20.Text = "Edge spacer"
        Me.GroupBox1.Controls.Add(Me.Label20)
        '
        'TextBox9
        '
        Me.TextBox9.Location = New Point(140, 146)
        Me.TextBox9.Size = New Size(50, 20)
        Me.TextBox9.Name = "TextBox9"
        Me.GroupBox1.Controls.Add(Me.TextBox9)
        '
        'Label17
        '
        Me.Label17.Location = New Point(208, 39)
        Me.Label17.Size = New Size(130, 16)
        Me.Label17.Name = "Label17"
        Me.Label17.Text = "Horizontal"
        Me.GroupBox1.Controls.Add(Me.Label17)
        '
        'TextBox6
        '
        Me.TextBox6.Location = New Point(340, 36)
        Me.TextBox6.Size = New Size(50, 20)
        Me.TextBox6.Name = "TextBox6"
        Me.GroupBox1.Controls.Add(Me.TextBox6)
        '
        'Label16
        '
        Me.Label16.Location = New Point(208, 61)
        Me.Label16.Size = New Size(130, 16)
        Me.Label16.Name = "Label16"
        Me.Label16.Text = "Vertical"
        Me.GroupBox1.Controls.Add(Me.Label16)
        '
        'TextBox5
        '
        Me.TextBox5.Location = New Point(340, 58)
        Me.TextBox5.Size = New Size(50, 20)
        Me.TextBox5.Name = "TextBox5"
        Me.GroupBox1.Controls.Add(Me.TextBox5)
        '
        'Label23
        '
        Me.Label23.Location = New Point(208, 83)
        Me.Label23.Size = New Size(130, 16)
        Me.Label23.Name = "Label23"
        Me.Label23.Text = "Internal clip plane"
        Me.GroupBox1.Controls.Add(Me.Label23)
        '
        'TextBox12
        '
        Me.TextBox12.Location = New Point(340, 80)
        Me.TextBox12.Size = New Size(50, 20)
        Me.TextBox12.Name = "TextBox12"
        Me.GroupBox1.Controls.Add(Me.TextBox12)
        '
        'Label22
        '
        Me.Label22.Location = New Point(208, 105)
        Me.Label22.Size = New Size(130, 16)
        Me.Label22.Name = "Label22"
        Me.Label22.Text = "External clip plane"
        Me.GroupBox1.Controls.Add(Me.Label22)
        '
        'TextBox11
        '
        Me.TextBox11.Location = New Point(340, 102)
        Me.TextBox11.Size = New Size(50, 20)
        Me.TextBox11.Name = "TextBox11"
        Me.GroupBox1.Controls.Add(Me.TextBox11)
        '
        'Label19
        '
        Me.Label19.Location = New Point(408, 39)
        Me.Label19.Size = New Size(130, 16)
        Me.Label19.Name = "Label19"
        Me.Label19.Text = "Horizontal"
        Me.GroupBox1.Controls.Add(Me.Label19)
        '
        'TextBox8
        '
        Me.TextBox8.Location = New Point(540, 36)
        Me.TextBox8.Size = New Size(50, 20)
        Me.TextBox8.Name = "TextBox8"
        Me.GroupBox1.Controls.Add(Me.TextBox8)
        '
        'Label18
        '
        Me.Label18.Location = New Point(408, 61)
        Me.Label18.Size = New Size(130, 16)
        Me.Label18.Name = "Label18"
        Me.Label18.Text = "Vertical"
        Me.GroupBox1.Controls.Add(Me.Label18)
        '
        'TextBox7
        '
        Me.TextBox7.Location = New Point(540, 58)
        Me.TextBox7.Size = New Size(50, 20)
        Me.TextBox7.Name = "TextBox7"
        Me.GroupBox1.Controls.Add(Me.TextBox7)
        '
        'Label25
        '
        Me.Label25.Location = New Point(408, 83)
        Me.Label25.Size = New Size(130, 16)
        Me.Label25.Name = "Label25"
        Me.Label25.Text = "Internal clip plane"
        Me.GroupBox1.Controls.Add(Me.Label25)
        '
        'TextBox14
        '
        Me.TextBox14.Location = New Point(540, 80)
        Me.TextBox14.Size = New Size(50, 20)
        Me.TextBox14.Name = "TextBox14"
        Me.GroupBox1.Controls.Add(Me.TextBox14)
        '
        'Label24
        '
        Me.Label24.Location = New Point(408, 105)
        Me.Label24.Size = New Size(130, 16)
        Me.Label24.Name = "Label24"
        Me.Label24.Text = "External clip plane"
        Me.GroupBox1.Controls.Add(Me.Label24)
        '
        'TextBox13
        '
        Me.TextBox13.Location = New Point(540, 102)
        Me.TextBox13.Size = New Size(50, 20)
        Me.TextBox13.Name = "TextBox13"
        Me.GroupBox1.Controls.Add(Me.TextBox13)
        '
        'Label13
        '
        Me.Label13.Location = New Point(208, 126)
        Me.Label13.Size = New Size(390, 32)
        Me.Label13.Name = "Label13"
        Me.Label13.Text = "Zero or text falls back to the default value."
        Me.GroupBox1.Controls.Add(Me.Label13)
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New Point(128, 362)
        Me.ProgressBar1.Size = New Size(610, 20)
        Me.ProgressBar1.Name = "ProgressBar1"
        '
        'Form1
        '
        Me.AutoScaleMode = AutoScaleMode.None
        Me.ClientSize = New Size(750, 570)
        Me.FormBorderStyle = FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MainMenuStrip = Me.MenuStrip
        Me.Name = "Form1"
        Me.StartPosition = FormStartPosition.Manual
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.OpenPPTactileCommand)
        Me.Controls.Add(Me.OpenPPLaserCommand)
        Me.Controls.Add(Me.StartConversionCommand)
        Me.Controls.Add(Me.ExitCommand)
        Me.Controls.Add(Me.PCDVersionsCombobox)
        Me.Controls.Add(Me.Check1)
        Me.Controls.Add(Me.CheckBox5)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.Text2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.MenuStrip)
        Me.Frame1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
