' Stand-in for the host's command objects. A Command is a handle on one command of a program; its
' sub-objects read and write the same stored values, so a property that means a field (the ID, a
' tip's ID, a label's name, a probe's file name, a comment's text) is that field.
Imports System.Globalization

Namespace PCDLRN

    ''' <summary>One command's data: its type, arm, mark and values by key.</summary>
    Friend Class CommandNode
        Private Shared Serial As Integer
        Friend ReadOnly Type As OBTYPE
        Friend ReadOnly UniqueID As Integer
        Friend Arm As String = "MASTER"
        Friend Marked As Boolean
        Friend Values As New Dictionary(Of String, String)

        Friend Sub New(type As OBTYPE)
            Me.Type = type
            Serial += 1
            UniqueID = Serial
        End Sub

        Friend ReadOnly Property ID As String
            Get
                Return Text("ID")
            End Get
        End Property

        Friend Function Text(key As String) As String
            Dim value As String = Nothing
            Return If(Values.TryGetValue(key, value), value, "")
        End Function

        Friend Function Clone() As CommandNode
            Return New CommandNode(Type) With {.Arm = Arm, .Marked = Marked, .Values = New Dictionary(Of String, String)(Values)}
        End Function

        Friend Sub Read(key As String, value As String)
            Select Case key
                Case "ARM" : Arm = value
                Case "MARKED" : Marked = (value = "YES")
                Case Else : Values(key) = value
            End Select
        End Sub

        Friend Iterator Function Write() As IEnumerable(Of String)
            Yield (Type.ToString() & " " & ID).TrimEnd()
            If Arm <> "MASTER" Then Yield "    ARM=" & Arm
            If Marked Then Yield "    MARKED=YES"
            For Each pair In Values
                If pair.Key <> "ID" Then Yield "    " & pair.Key & "=" & pair.Value
            Next
        End Function
    End Class

    Public Class Command
        Private Program As PartProgram
        Friend Node As CommandNode

        Friend Sub New(program As PartProgram, node As CommandNode)
            Me.Program = program
            Me.Node = node
        End Sub

        Friend Shared Function Key(field As ENUM_FIELD_TYPES, index As Integer) As String
            Return field.ToString() & If(index = 0, "", "#" & index)
        End Function

        Public ReadOnly Property Type As OBTYPE
            Get
                Return Node.Type
            End Get
        End Property

        Public ReadOnly Property TypeDescription As String
            Get
                Return Node.Type.ToString()
            End Get
        End Property

        Public Property ID As String
            Get
                Return Node.ID
            End Get
            Set(value As String)
                Node.Values("ID") = value
            End Set
        End Property

        Public ReadOnly Property Parent As PartProgram
            Get
                Return Program
            End Get
        End Property

        ''' <summary>A field's text, "" when it is not set.</summary>
        Public Function GetText(field As ENUM_FIELD_TYPES, Optional index As Integer = 0) As String
            Return Node.Text(Key(field, index))
        End Function

        ''' <summary>
        ''' This stub stores any field under any command and always returns True; the host's PutText
        ''' returns False when the command has no such field.
        ''' </summary>
        Public Function PutText(text As String, field As ENUM_FIELD_TYPES, Optional index As Integer = 0) As Boolean
            Node.Values(Key(field, index)) = text
            Return True
        End Function

        ''' <summary>Sets a toggle field to its choice by number; the stand-in keeps the number.</summary>
        Public Function SetToggleString(choice As Integer, field As ENUM_FIELD_TYPES, Optional index As Integer = 0) As Boolean
            ' GetText then returns the stored digits, where the host would return the chosen
            ' item's text.
            Return PutText(CStr(choice), field, index)
        End Function

        Public Function GetExpression(field As ENUM_FIELD_TYPES, Optional index As Integer = 0) As String
            Return Node.Text(Key(field, index) & ".EXPR")
        End Function

        Public Function SetExpression(expression As String, field As ENUM_FIELD_TYPES, Optional index As Integer = 0) As Boolean
            ' Stores any expression text without checking it and always returns True, whereas the
            ' host parses the expression and can reject it.
            Node.Values(Key(field, index) & ".EXPR") = expression
            Return True
        End Function

        ''' <summary>
        ''' Does nothing in this stub; the host's ReDraw refreshes the command's display in the edit
        ''' window.
        ''' </summary>
        Public Sub ReDraw()
        End Sub

        Public Property Marked As Boolean
            Get
                Return Node.Marked
            End Get
            Set(value As Boolean)
                Node.Marked = value
            End Set
        End Property

        Public Property ShowIDOnCad As Boolean
            Get
                Return Node.Text("ShowIDOnCad") = "YES"
            End Get
            Set(value As Boolean)
                Node.Values("ShowIDOnCad") = If(value, "YES", "NO")
            End Set
        End Property

        Public ReadOnly Property MasterArm As Boolean
            Get
                Return Node.Arm = "MASTER"
            End Get
        End Property

        Public ReadOnly Property SlaveArm As Boolean
            Get
                Return Node.Arm = "SLAVE"
            End Get
        End Property

        Public ReadOnly Property BothArms As Boolean
            Get
                Return Node.Arm = "BOTH"
            End Get
        End Property

        Public Sub SetMasterArm()
            Node.Arm = "MASTER"
        End Sub

        Public Sub SetSlaveArm()
            Node.Arm = "SLAVE"
        End Sub

        Public Sub SetBothArms()
            Node.Arm = "BOTH"
        End Sub

        Public ReadOnly Property IsFeature As Boolean
            Get
                Dim name = Type.ToString()
                Return name.EndsWith("_FEATURE") OrElse name.StartsWith("MEASURED_") OrElse name.StartsWith("CONST_") OrElse
                    (Type >= 505 AndAlso Type <= 596) OrElse Type = OBTYPE.GENERIC_CONSTRUCTION
            End Get
        End Property

        Public ReadOnly Property IsFlowControl As Boolean
            Get
                Select Case Type
                    Case OBTYPE.LABEL_CMD, OBTYPE.GOTO_COMMAND, OBTYPE.IF_GOTO_COMMAND, OBTYPE.LOOP_START, OBTYPE.LOOP_END,
                         OBTYPE.START_SUBROUTINE, OBTYPE.END_SUBROUTINE, OBTYPE.CALL_SUBROUTINE
                        Return True
                End Select
                Return False
            End Get
        End Property

        Public ReadOnly Property IsLoadProbe As Boolean
            Get
                Return Type = OBTYPE.GET_PROBE_DATA
            End Get
        End Property

        Public ReadOnly Property IsScan As Boolean
            Get
                Return Type = OBTYPE.DCCSCAN_OBJECT
            End Get
        End Property

        Public ReadOnly Property IsBasicScan As Boolean
            Get
                Return Type = OBTYPE.BASIC_SCAN_OBJECT
            End Get
        End Property

        Public Sub GetUniqueID(ByRef high As Integer, ByRef low As Integer)
            high = 0
            low = Node.UniqueID
        End Sub

        ''' <summary>Moves this handle to the next command; False at the end.</summary>
        Public Function [Next]() As Boolean
            Return Move(1)
        End Function

        Public Function Prev() As Boolean
            Return Move(-1)
        End Function

        Private Function Move(offset As Integer) As Boolean
            Dim position = Program.Nodes.IndexOf(Node) + offset
            If position < 0 OrElse position >= Program.Nodes.Count Then Return False
            Node = Program.Nodes(position)
            Return True
        End Function

        Public ReadOnly Property CommentCommand As New CommentCmd(Me)
        Public ReadOnly Property ActiveTipCommand As New ActiveTipCmd(Me)
        Public ReadOnly Property LoadProbeCommand As New LoadProbeCmd(Me)
        Public ReadOnly Property FlowControlCommand As New FlowControlCmd(Me)
        Public ReadOnly Property AlignmentCommand As New AlignCmd(Me)
        Public ReadOnly Property ModalCommand As New ModalCmd(Me)
        Public ReadOnly Property MoveCommand As New MoveCmd(Me)
        Public ReadOnly Property ScanCommand As New ScanCmd(Me)
        Public ReadOnly Property BasicScanCommand As New ScanCmd(Me)
        Public ReadOnly Property TempCompCommand As New TempCompCmd(Me)

        ''' <summary>The feature's data; Nothing for a command that is no feature.</summary>
        Public ReadOnly Property FeatureCommand As FeatCmd
            Get
                Return If(IsFeature, New FeatCmd(Me), Nothing)
            End Get
        End Property

        ''' <summary>A stored value (a field or a property's own name) read as a number, 0 when unset.</summary>
        Friend Function Number(name As String) As Double
            Dim text = Node.Text(name)
            Return If(text = "", 0, Double.Parse(text, CultureInfo.InvariantCulture))
        End Function

        Friend Sub SetNumber(name As String, value As Double)
            Node.Values(name) = value.ToString(CultureInfo.InvariantCulture)
        End Sub
    End Class
End Namespace
