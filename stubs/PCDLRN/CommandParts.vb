' Stand-in for the host's typed views of a command (comment, tip, probe, flow control, alignment,
' modal, move, scan, temperature compensation, feature). Each reads and writes its command's
' stored values: a field through GetText / PutText, other values under the property's name.
Namespace PCDLRN

    Public MustInherit Class CommandPart
        Protected ReadOnly Cmd As Command

        Friend Sub New(cmd As Command)
            Me.Cmd = cmd
        End Sub

        Protected Property Value(name As String) As String
            Get
                Return Cmd.Node.Text(name)
            End Get
            Set(text As String)
                Cmd.Node.Values(name) = text
            End Set
        End Property
    End Class

    Public Class CommentCmd
        Inherits CommandPart
        Friend Sub New(cmd As Command)
            MyBase.New(cmd)
        End Sub

        Public Property Comment As String
            Get
                Return Cmd.GetText(ENUM_FIELD_TYPES.COMMENT_FIELD)
            End Get
            Set(text As String)
                Cmd.PutText(text, ENUM_FIELD_TYPES.COMMENT_FIELD)
            End Set
        End Property

        Public Property CommentType As ENUM_PCD_COMMENT_TYPES
            Get
                Return If(Value("CommentType") = "", 0, DirectCast([Enum].Parse(GetType(ENUM_PCD_COMMENT_TYPES), Value("CommentType")), ENUM_PCD_COMMENT_TYPES))
            End Get
            Set(type As ENUM_PCD_COMMENT_TYPES)
                Value("CommentType") = type.ToString()
            End Set
        End Property
    End Class

    Public Class ActiveTipCmd
        Inherits CommandPart
        Friend Sub New(cmd As Command)
            MyBase.New(cmd)
        End Sub

        Public Property TipID As String
            Get
                Return Cmd.ID
            End Get
            Set(id As String)
                Cmd.ID = id
            End Set
        End Property
    End Class

    Public Class LoadProbeCmd
        Inherits CommandPart
        Friend Sub New(cmd As Command)
            MyBase.New(cmd)
        End Sub

        Public Property FileName As String
            Get
                Return Cmd.GetText(ENUM_FIELD_TYPES.FILE_NAME)
            End Get
            Set(name As String)
                Cmd.PutText(name, ENUM_FIELD_TYPES.FILE_NAME)
            End Set
        End Property
    End Class

    Public Class FlowControlCmd
        Inherits CommandPart
        Friend Sub New(cmd As Command)
            MyBase.New(cmd)
        End Sub

        ''' <summary>A label's name is its ID.</summary>
        Public Property Label As String
            Get
                Return Cmd.ID
            End Get
            Set(name As String)
                Cmd.ID = name
            End Set
        End Property

        Public Property Expression As String
            Get
                Return Value("Expression")
            End Get
            Set(text As String)
                Value("Expression") = text
            End Set
        End Property
    End Class

    Public Class AlignCmd
        Inherits CommandPart
        Friend Sub New(cmd As Command)
            MyBase.New(cmd)
        End Sub

        Public Property ID As String
            Get
                Return Cmd.ID
            End Get
            Set(id As String)
                Cmd.ID = id
            End Set
        End Property

        Public Property InitID As String
            Get
                Return Value("InitID")
            End Get
            Set(text As String)
                Value("InitID") = text
            End Set
        End Property

        Public Property ExternalID As String
            Get
                Return Value("ExternalID")
            End Get
            Set(text As String)
                Value("ExternalID") = text
            End Set
        End Property

        Public Property ExternalFileID As String
            Get
                Return Value("ExternalFileID")
            End Get
            Set(text As String)
                Value("ExternalFileID") = text
            End Set
        End Property

        Public Property FeatID As String
            Get
                Return Value("FeatID")
            End Get
            Set(text As String)
                Value("FeatID") = text
            End Set
        End Property

        Public Property AXIS As String
            Get
                Return Value("AXIS")
            End Get
            Set(text As String)
                Value("AXIS") = text
            End Set
        End Property

        Public Property AboutAxis As String
            Get
                Return Value("AboutAxis")
            End Get
            Set(text As String)
                Value("AboutAxis") = text
            End Set
        End Property

        Public Property Offset As Double
            Get
                Return Cmd.Number("Offset")
            End Get
            Set(number As Double)
                Cmd.SetNumber("Offset", number)
            End Set
        End Property
    End Class

    Public Class ModalCmd
        Inherits CommandPart
        Friend Sub New(cmd As Command)
            MyBase.New(cmd)
        End Sub

        Public Property Speed As Double
            Get
                Return Cmd.Number("Speed")
            End Get
            Set(number As Double)
                Cmd.SetNumber("Speed", number)
            End Set
        End Property

        Public Property Distance As Double
            Get
                Return Cmd.Number("Distance")
            End Get
            Set(number As Double)
                Cmd.SetNumber("Distance", number)
            End Set
        End Property

        Public Property Distance2 As Double
            Get
                Return Cmd.Number("Distance2")
            End Get
            Set(number As Double)
                Cmd.SetNumber("Distance2", number)
            End Set
        End Property

        Public Property [On] As Boolean
            Get
                Return Value("On") = "YES"
            End Get
            Set(state As Boolean)
                Value("On") = If(state, "YES", "NO")
            End Set
        End Property

        Public Property ManDCCMode As String
            Get
                Return Cmd.GetText(ENUM_FIELD_TYPES.MODE_TYPE)
            End Get
            Set(mode As String)
                Cmd.PutText(mode, ENUM_FIELD_TYPES.MODE_TYPE)
            End Set
        End Property

        Public Property RMeasMode As String
            Get
                Return Value("RMeasMode")
            End Get
            Set(mode As String)
                Value("RMeasMode") = mode
            End Set
        End Property

        Public Property Digits As Double
            Get
                Return Cmd.Number("Digits")
            End Get
            Set(number As Double)
                Cmd.SetNumber("Digits", number)
            End Set
        End Property
    End Class

    Public Class MoveCmd
        Inherits CommandPart
        Friend Sub New(cmd As Command)
            MyBase.New(cmd)
        End Sub

        ''' <summary>The move's position, kept as x,y,z.</summary>
        Public Property XYZ As PointData
            Get
                Return FeatCmd.ToPoint(Value("XYZ"))
            End Get
            Set(point As PointData)
                Value("XYZ") = FeatCmd.ToText(point.X, point.Y, point.Z)
            End Set
        End Property
    End Class

    ''' <summary>The modes of a DCC scan and of a basic scan, as numbers.</summary>
    Public Class ScanCmd
        Inherits CommandPart
        Friend Sub New(cmd As Command)
            MyBase.New(cmd)
        End Sub

        Public Property NominalMode As Integer
            Get
                Return CInt(Cmd.Number("NominalMode"))
            End Get
            Set(mode As Integer)
                Cmd.SetNumber("NominalMode", mode)
            End Set
        End Property

        Public Property OperationMode As Integer
            Get
                Return CInt(Cmd.Number("OperationMode"))
            End Get
            Set(mode As Integer)
                Cmd.SetNumber("OperationMode", mode)
            End Set
        End Property
    End Class

    Public Class TempCompCmd
        Inherits CommandPart
        Friend Sub New(cmd As Command)
            MyBase.New(cmd)
        End Sub

        Public Property MaterialCoefficient As Double
            Get
                Return Cmd.Number("MaterialCoefficient")
            End Get
            Set(number As Double)
                Cmd.SetNumber("MaterialCoefficient", number)
            End Set
        End Property
    End Class
End Namespace
