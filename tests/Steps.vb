Imports System.IO
Imports LaserConverter

''' <summary>
''' The user's steps on the main window, run on the UI thread: each clicks or chooses what the user
''' does, so the program's own handlers run.
''' </summary>
Friend Module Steps
    Friend ReadOnly Property MainForm As Form1
        Get
            Return Global.LaserConverter.My.MyProject.Forms.Form1
        End Get
    End Property

    ''' <summary>A new main window with no host, as a new start of the program has.</summary>
    Sub Restart()
        DestroyPCDMISObjects()
        PortableConversion = False
        CAxisPresent = False
        PartialConversion = False
        PointCloudCreated = False
        ThereAreScanCommands = False
        ScanCommandCounter = 0
        ScanConversionType = -1
        ErrorsFound = False
        WarningsFound = False
        ProbeFileNameArm1_Tactile = ""
        Global.LaserConverter.My.MyProject.Forms.Form1 = Nothing
        MainForm.Show()
    End Sub

    Sub OpenHost(version As String)
        MainForm.PCDVersionsCombobox.SelectedItem = version
        MainForm.Command1.PerformClick()
    End Sub

    ''' <summary>
    ''' Opens a tactile program, the sample or one of the given text, from a new folder, through
    ''' the program's file dialog: the dialog's Open button is clicked as soon as it shows, with the
    ''' name the dialog was given.
    ''' </summary>
    Function OpenSample(Optional programText As String = Nothing) As String
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim file = Path.Combine(folder, "sample.prg")
        IO.File.WriteAllText(file, If(programText, IO.File.ReadAllText(Path.Combine("Sample", "sample.prg"))))
        MainForm.CommonDialog1Open.FileName = file
        Dim closer As New Timer With {.Interval = 50}
        AddHandler closer.Tick, Sub()
                                    closer.Stop()
                                    For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
                                        dialog.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
                                    Next
                                End Sub
        closer.Start()
        MainForm.OpenPPTactileCommand.PerformClick()
        Return file
    End Function

    ''' <summary>Chooses the probe file of that name in the arm 1 list.</summary>
    Sub ChooseProbe(name As String)
        MainForm.ComboBox1.SelectedItem = MainForm.ComboBox1.Items.Cast(Of String)().First(Function(item) item.EndsWith(name))
    End Sub

    ''' <summary>Chooses a scan conversion type and closes the list, as the user does.</summary>
    Sub ChooseScanType(index As Integer)
        MainForm.ComboBox3.SelectedIndex = index
        GetType(ComboBox).GetMethod("OnDropDownClosed", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(MainForm.ComboBox3, {EventArgs.Empty})
    End Sub

    ''' <summary>The commands of a program, one "TYPE ID" text each, from the given position on.</summary>
    Function Listing(commands As PCDLRN.Commands, Optional first As Integer = 1) As List(Of String)
        Return Enumerable.Range(first, commands.Count - first + 1).Select(Function(i) commands.Item(i)).
            Select(Function(c) (c.TypeDescription & " " & If(c.Type = PCDLRN.OBTYPE.SET_COMMENT, c.CommentCommand.Comment, c.ID)).TrimEnd()).ToList()
    End Function

    Function FirstOfType(commands As PCDLRN.Commands, type As PCDLRN.OBTYPE) As PCDLRN.Command
        Return Enumerable.Range(1, commands.Count).Select(Function(i) commands.Item(i)).First(Function(c) c.Type = type)
    End Function

    ''' <summary>Whether two handles stand on the same command.</summary>
    Function SameCommand(first As PCDLRN.Command, second As PCDLRN.Command) As Boolean
        Dim firstHigh, firstLow, secondHigh, secondLow As Integer
        first.GetUniqueID(firstHigh, firstLow)
        second.GetUniqueID(secondHigh, secondLow)
        Return firstHigh = secondHigh AndAlso firstLow = secondLow
    End Function
End Module
