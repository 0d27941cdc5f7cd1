' Main window form that hands its work to an AppWindowView instance. The constructor creates that
' instance, binds controls to its lists and settings, and routes the log-file menu clicks to its
' commands. Binding can only happen after InitializeComponent has built the controls, so the order
' of steps in the constructor matters. A failure during setup is shown as a warning box rather
' than thrown, so the form still opens, possibly with some bindings missing.
Imports LaserConverter.ViewModel


Partial Friend Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents TextBox13 As TextBox
    Friend WithEvents TextBox14 As TextBox
    Friend WithEvents Label24 As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents TextBox11 As TextBox
    Friend WithEvents TextBox12 As TextBox
    Friend WithEvents Label22 As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents TextBox9 As TextBox
    Friend WithEvents TextBox10 As TextBox
    Friend WithEvents Label20 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents TextBox7 As TextBox
    Friend WithEvents TextBox8 As TextBox
    Friend WithEvents Label18 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents TextBox6 As TextBox
    Friend WithEvents Label16 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents ComboBox2 As ComboBox
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents Timer2 As Timer
    Friend WithEvents Timer3 As Timer
    Friend WithEvents ComboBox3 As ComboBox
    Friend WithEvents Timer4 As Timer
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents CheckBox3 As CheckBox
    Friend WithEvents CheckBox4 As CheckBox
    Public WithEvents Label26 As Label
    Public WithEvents Label7 As Label
    Public WithEvents Label6 As Label
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents MenuStrip As MenuStrip
    Friend WithEvents FileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LogfileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OpenLogFileMenuItem As ToolStripMenuItem
    Friend WithEvents OpenLogFileFolderMenuItem As ToolStripMenuItem
    Friend WithEvents CheckBox5 As CheckBox

#Region "Properties"

    ''' <summary>
    ''' Created once in the constructor. The bindings and menu handlers read from this instance, so
    ''' assigning a new one later would leave the controls bound to the old one.
    ''' </summary>
    Public Property AppWindowView As AppWindowView


#End Region

#Region "Functions"
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Caption for the warning box, built from ConstClassName and a fixed procedure label.
        Dim currentProcedureName As String = String.Format("{0} - {1}", ConstClassName, "Sub New()")

        Try
            AppWindowView = New AppWindowView()

            ' These handlers are attached with AddHandler rather than Handles, so they only
            ' respond once this line has run.
            AddHandler OpenLogFileMenuItem.Click, AddressOf OpenLogFileMenuItemClicked
            AddHandler OpenLogFileFolderMenuItem.Click, AddressOf OpenLogFileFolderClicked

            ' DataSource is set before SelectedIndex is bound, so the bound index refers to
            ' positions in PCDVersionBindingList.
            PCDVersionsCombobox.DataSource = AppWindowView.PCDVersionBindingList
            ' OnPropertyChanged pushes each new selection into SettingsView at once instead of
            ' waiting for validation. False turns off formatting for the binding.
            PCDVersionsCombobox.DataBindings.Add("SelectedIndex", AppWindowView.SettingsView, "SelectedPCDVersionIndex", False, DataSourceUpdateMode.OnPropertyChanged)
            ' A two-way binding: CanEditComment is updated as soon as Checked changes.
            CheckBox5.DataBindings.Add("Checked", AppWindowView.SettingsView, "CanEditComment", False, DataSourceUpdateMode.OnPropertyChanged)
        Catch ex As Exception
             ' Setup stops at the first failing step, and any later bindings in the Try block are
             ' skipped.
             MessageBox.Show(ex.Message, currentProcedureName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try


        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub Check1_Click(sender As Object, e As EventArgs) Handles Check1.Click
        ' After every click, the flag matches the checkbox's new checked state.
        If Check1.Checked Then
            IWantPCDMISVisible = True

        Else
            IWantPCDMISVisible = False

        End If


    End Sub


    Private Sub OpenLogFileMenuItemClicked(sender As Object, e As EventArgs)
        ' Nothing is passed as the parameter, so the command receives no argument from the menu.
        AppWindowView.LogfileOpenFileCommand.Execute(Nothing)
    End Sub

    Private Sub OpenLogFileFolderClicked(sender As Object, e As EventArgs)
        AppWindowView.LogfileOpenFolderCommand.Execute(Nothing)
    End Sub

#End Region

End Class
