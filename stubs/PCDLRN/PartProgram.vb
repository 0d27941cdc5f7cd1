' Stand-in for the host's part program and its command list. A program file is the stand-in's
' own plain text: a header (units, dual arm), then one block a command: a line with the type
' (an OBTYPE name or its number) and the ID, then indented KEY=VALUE lines.
Imports System.IO

Namespace PCDLRN

    Public Class PartProgram
        Private Shared ReadOnly Unsaved As New List(Of PartProgram)
        Private ReadOnly App As Application
        Private ReadOnly FileName As String
        Friend ReadOnly Nodes As New List(Of CommandNode)
        Public ReadOnly Property Commands As Commands
        Public ReadOnly Property EditWindow As EditWindow
        Public ReadOnly Property CadWindows As New CadWindows
        Public ReadOnly Property ReportWindow As New ReportWindow
        Public Property Units As UNITTYPE
        Public Property ConnectedToSlave As Boolean
        Public Property CurrentArm As Integer = 1

        Shared Sub New()
            ' A new program is kept for the user to save; here it is written when the process ends.
            AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() Unsaved.ToList().ForEach(Sub(p) p.Save())
        End Sub

        Friend Sub New(app As Application, fileName As String, isNew As Boolean)
            Me.App = app
            Me.FileName = fileName
            Commands = New Commands(Me)
            EditWindow = New EditWindow(Me)
            If isNew Then Unsaved.Add(Me)
        End Sub

        Public Sub ToggleMasterSlaveMode()
            ConnectedToSlave = Not ConnectedToSlave
        End Sub

        Public Sub Activate()
            App.ActivePartProgram = Me
        End Sub

        ''' <summary>Closes the program; one made by Add is written to its file first.</summary>
        Public Sub Quit()
            If Unsaved.Remove(Me) Then Save()
            If App.ActivePartProgram Is Me Then App.ActivePartProgram = Nothing
        End Sub

        ''' <summary>The alignment that holds at the program's end: its last start or recall of one.</summary>
        Public ReadOnly Property CurrentAlignment As Command
            Get
                Dim node = Nodes.LastOrDefault(Function(n) n.Type = OBTYPE.START_ALIGN OrElse n.Type = OBTYPE.RECALL_ALIGN)
                Return If(node Is Nothing, Nothing, New Command(Me, node))
            End Get
        End Property

        Friend Shared Function Load(app As Application, fileName As String) As PartProgram
            Dim program As New PartProgram(app, fileName, False)
            Dim node As CommandNode = Nothing
            For Each line In File.ReadAllLines(fileName)
                If line.Trim() = "" Then Continue For
                Dim isValue = Char.IsWhiteSpace(line(0))
                line = line.Trim()
                Dim equals = line.IndexOf("="c)
                Dim space = line.IndexOf(" "c)
                If isValue Then
                    node.Read(line.Substring(0, equals), line.Substring(equals + 1))
                ElseIf equals > 0 AndAlso (space < 0 OrElse equals < space) Then
                    Dim value = line.Substring(equals + 1)
                    If line.StartsWith("UNITS=") Then program.Units = DirectCast([Enum].Parse(GetType(UNITTYPE), value), UNITTYPE)
                    If line.StartsWith("DUAL_ARM=") Then program.ConnectedToSlave = (value = "YES")
                Else
                    Dim typeName = If(space < 0, line, line.Substring(0, space))
                    node = New CommandNode(DirectCast([Enum].Parse(GetType(OBTYPE), typeName), OBTYPE))
                    If space > 0 Then node.Values("ID") = line.Substring(space + 1)
                    program.Nodes.Add(node)
                End If
            Next
            program.Commands.ResetPositions()
            Return program
        End Function

        Friend Sub Save()
            Dim lines As New List(Of String) From {"UNITS=" & Units.ToString(), "DUAL_ARM=" & If(ConnectedToSlave, "YES", "NO")}
            For Each node In Nodes
                lines.Add("")
                lines.AddRange(node.Write())
            Next
            File.WriteAllLines(FileName, lines)
        End Sub
    End Class

    Public Class Commands
        Private ReadOnly Program As PartProgram
        Private InsertionPoint As CommandNode
        Friend Current As CommandNode

        Friend Sub New(program As PartProgram)
            Me.Program = program
        End Sub

        Friend Sub ResetPositions()
            InsertionPoint = Program.Nodes.LastOrDefault()
            Current = InsertionPoint
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Program.Nodes.Count
            End Get
        End Property

        ''' <summary>A command by its 1-based position or by its ID; Nothing when there is none.</summary>
        Public Function Item(index As Object) As Command
            Dim node As CommandNode
            If TypeOf index Is String Then
                node = Program.Nodes.FirstOrDefault(Function(n) String.Equals(n.ID, CStr(index), StringComparison.OrdinalIgnoreCase))
            Else
                Dim position = CInt(index)
                node = If(position >= 1 AndAlso position <= Program.Nodes.Count, Program.Nodes(position - 1), Nothing)
            End If
            Return Wrap(node)
        End Function

        ''' <summary>A new command after the insertion point, which moves to it with the current command.</summary>
        Public Function Add(type As OBTYPE, autoPosition As Boolean) As Command
            Dim node As New CommandNode(type)
            If Program.ConnectedToSlave AndAlso Program.CurrentArm = 2 Then node.Arm = "SLAVE"
            Return Insert(node)
        End Function

        Friend Function Insert(node As CommandNode) As Command
            Program.Nodes.Insert(Program.Nodes.IndexOf(InsertionPoint) + 1, node)
            InsertionPoint = node
            Current = node
            Return Wrap(node)
        End Function

        Public ReadOnly Property LastCommand As Command
            Get
                Return Wrap(Program.Nodes.LastOrDefault())
            End Get
        End Property

        Public ReadOnly Property CurrentCommand As Command
            Get
                Return Wrap(Current)
            End Get
        End Property

        Public Sub InsertionPointAfter(command As Command)
            InsertionPoint = command.Node
        End Sub

        Public Sub SetCurrentCommand(command As Command)
            Current = command.Node
        End Sub

        Private Function Wrap(node As CommandNode) As Command
            Return If(node Is Nothing, Nothing, New Command(Program, node))
        End Function
    End Class
End Namespace
