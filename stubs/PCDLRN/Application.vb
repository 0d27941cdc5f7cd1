' Stand-in for the host measuring program's automation objects: the application, its part
' programs and windows. A plain replacement written from the converter's calls; it keeps the
' programs in memory and reads and writes them as the stand-in's own text files.
Imports System.Runtime.InteropServices

Namespace PCDLRN

    Public MustInherit Class Application
        Public Property Visible As Boolean
        Public Property VerboseDialogs As Integer
        Public Property ActivePartProgram As PartProgram
        Public ReadOnly Property PartPrograms As PartPrograms
        Public ReadOnly Property VersionString As String
        Public ReadOnly Property MajorVersion As Integer
        Public ReadOnly Property MinorVersion As Integer
        ''' <summary>The folder under C:\ProgramData that holds this version's language.dat.</summary>
        Friend ReadOnly LanguageFolder As String

        Protected Sub New(versionString As String, major As Integer, minor As Integer, languageFolder As String)
            Me.VersionString = versionString
            MajorVersion = major
            MinorVersion = minor
            Me.LanguageFolder = languageFolder
            PartPrograms = New PartPrograms(Me)
        End Sub
    End Class

    <ProgId("PCDLRN.Application.9.0"), Guid("6F1C2B0E-52A1-4C77-9D0B-3A1E5F2C9001")>
    Public Class Application90
        Inherits Application
        Public Sub New()
            MyBase.New("2014", 9, 0, "WAI")
        End Sub
    End Class

    <ProgId("PCDLRN.Application.13.2"), Guid("6F1C2B0E-52A1-4C77-9D0B-3A1E5F2C1302")>
    Public Class Application132
        Inherits Application
        Public Sub New()
            MyBase.New("2018 R2", 13, 2, "Hexagon")
        End Sub
    End Class

    Public Class PartPrograms
        Private ReadOnly App As Application

        Friend Sub New(app As Application)
            Me.App = app
        End Sub

        ''' <summary>Reads a program file and makes it the active program.</summary>
        Public Function Open(fileName As String, machine As String) As PartProgram
            App.ActivePartProgram = PartProgram.Load(App, fileName)
            Return App.ActivePartProgram
        End Function

        ''' <summary>
        ''' A new active program whose file is written at once: an alignment, the manual/DCC mode,
        ''' the load of the probe file and the probe's tip.
        ''' </summary>
        Public Function Add(fileName As String, units As UNITTYPE, machine As String, probeFile As String) As PartProgram
            Dim program As New PartProgram(App, fileName, True) With {.Units = units}
            program.Commands.Add(OBTYPE.START_ALIGN, True).ID = "A0"
            program.Commands.Add(OBTYPE.MAN_DCC_MODE, True).PutText("MANUAL", ENUM_FIELD_TYPES.MODE_TYPE)
            program.Commands.Add(OBTYPE.GET_PROBE_DATA, True).LoadProbeCommand.FileName = probeFile
            program.Commands.Add(OBTYPE.SET_ACTIVE_TIP, True).ID = ProbeTip(probeFile)
            program.Save()
            App.ActivePartProgram = program
            Return program
        End Function

        ''' <summary>The probe file's tip: its first line, T1A0B0 when the file is empty or not found.</summary>
        Private Shared Function ProbeTip(probeFile As String) As String
            Dim lines = If(IO.File.Exists(probeFile), IO.File.ReadAllLines(probeFile), {})
            Return If(lines.Length > 0 AndAlso lines(0).Trim() <> "", lines(0).Trim(), "T1A0B0")
        End Function
    End Class

    Public Class EditWindow
        Private ReadOnly Program As PartProgram
        Private ReadOnly Selected As New List(Of CommandNode)
        Private Shared Clipboard As New List(Of CommandNode)
        Public Property Visible As Boolean

        Friend Sub New(program As PartProgram)
            Me.Program = program
        End Sub

        ''' <summary>Switching the view clears the selection.</summary>
        Public Sub CommandMode()
            Selected.Clear()
        End Sub

        Public Sub SummaryMode()
            Selected.Clear()
        End Sub

        ''' <summary>Adds the program's current command to the selection.</summary>
        Public Sub SelectCommand()
            Dim node = Program.Commands.Current
            If node IsNot Nothing AndAlso Not Selected.Contains(node) Then Selected.Add(node)
        End Sub

        Public Sub CopySelectedToClipboard()
            Clipboard = Selected.OrderBy(Function(n) Program.Nodes.IndexOf(n)).Select(Function(n) n.Clone()).ToList()
        End Sub

        ''' <summary>Copies the clipboard's commands after the program's insertion point.</summary>
        Public Sub PasteFromClipboard()
            For Each node In Clipboard
                Program.Commands.Insert(node.Clone())
            Next
        End Sub
    End Class

    Public Class CadWindow
        Public Property Visible As Boolean
    End Class

    Public Class CadWindows
        Private ReadOnly Window As New CadWindow

        Public Function Item(index As Integer) As CadWindow
            Return If(index = 1, Window, Nothing)
        End Function
    End Class

    Public Class ReportWindow
        Public Property Visible As Boolean
    End Class

    Public Class PointData
        Public Property X As Double
        Public Property Y As Double
        Public Property Z As Double
    End Class
End Namespace
