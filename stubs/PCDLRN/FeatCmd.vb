' Stand-in for the host's feature view of a command: points by point type and data set (kept as
' x,y,z), hits (the THEO_/MEAS_/TARG_ X, Y, Z fields of each hit index), diameters and lengths
' (their THEO_/MEAS_ fields).
Imports System.Globalization

Namespace PCDLRN

    Public Class FeatCmd
        Inherits CommandPart
        Friend Sub New(cmd As Command)
            MyBase.New(cmd)
        End Sub

        Friend Shared Function ToText(x As Double, y As Double, z As Double) As String
            Return String.Join(",", {x, y, z}.Select(Function(v) v.ToString(CultureInfo.InvariantCulture)))
        End Function

        Friend Shared Function ToPoint(text As String) As PointData
            Dim parts = If(text = "", {"0", "0", "0"}, text.Split(","c))
            Return New PointData With {.X = Double.Parse(parts(0), CultureInfo.InvariantCulture),
                                       .Y = Double.Parse(parts(1), CultureInfo.InvariantCulture),
                                       .Z = Double.Parse(parts(2), CultureInfo.InvariantCulture)}
        End Function

        Private Shared Function PointKey(pointType As FPOINT_TYPES, dataSet As FDATA_DATASET) As String
            Return pointType.ToString() & "/" & dataSet.ToString()
        End Function

        Public Sub GetPoint(pointType As FPOINT_TYPES, dataSet As FDATA_DATASET, ByRef x As Double, ByRef y As Double, ByRef z As Double)
            Dim point = ToPoint(Value(PointKey(pointType, dataSet)))
            x = point.X
            y = point.Y
            z = point.Z
        End Sub

        Public Sub PutPoint(pointType As FPOINT_TYPES, dataSet As FDATA_DATASET, x As Double, y As Double, z As Double)
            Value(PointKey(pointType, dataSet)) = ToText(x, y, z)
        End Sub

        Public ReadOnly Property NumHits As Integer
            Get
                Return CInt(Field(ENUM_FIELD_TYPES.N_HITS))
            End Get
        End Property

        ''' <summary>A hit's position in the data set's X, Y and Z fields of that hit index.</summary>
        Public Function GetHit(hit As Integer, hitType As FHITDATA_TYPES, dataSet As FDATA_DATASET, coordSys As FDATA_COORDSYS, alignmentID As String, plane As ENUM_PLANE_TYPE) As PointData
            ' This stub ignores the hit type, coordinate system, alignment ID and plane and
            ' returns the stored fields of the data set, whereas in the host those arguments
            ' choose which hit data is returned and the frame it is reported in.
            Dim prefix = dataSet.ToString().Replace("FDATA_", "")
            Return New PointData With {.X = Field(CType([Enum].Parse(GetType(ENUM_FIELD_TYPES), prefix & "_X"), ENUM_FIELD_TYPES), hit),
                                       .Y = Field(CType([Enum].Parse(GetType(ENUM_FIELD_TYPES), prefix & "_Y"), ENUM_FIELD_TYPES), hit),
                                       .Z = Field(CType([Enum].Parse(GetType(ENUM_FIELD_TYPES), prefix & "_Z"), ENUM_FIELD_TYPES), hit)}
        End Function

        Public Property AutoPH9 As Boolean
            Get
                Return Value("AutoPH9") = "YES"
            End Get
            Set(state As Boolean)
                Value("AutoPH9") = If(state, "YES", "NO")
            End Set
        End Property

        Public Property TheoDiam As Double
            Get
                Return Field(ENUM_FIELD_TYPES.THEO_DIAM)
            End Get
            Set(number As Double)
                SetField(ENUM_FIELD_TYPES.THEO_DIAM, number)
            End Set
        End Property

        Public Property MeasDiam As Double
            Get
                Return Field(ENUM_FIELD_TYPES.MEAS_DIAM)
            End Get
            Set(number As Double)
                SetField(ENUM_FIELD_TYPES.MEAS_DIAM, number)
            End Set
        End Property

        Public Property TheoLength As Double
            Get
                Return Field(ENUM_FIELD_TYPES.THEO_LENGTH)
            End Get
            Set(number As Double)
                SetField(ENUM_FIELD_TYPES.THEO_LENGTH, number)
            End Set
        End Property

        Public Property MeasLength As Double
            Get
                Return Field(ENUM_FIELD_TYPES.MEAS_LENGTH)
            End Get
            Set(number As Double)
                SetField(ENUM_FIELD_TYPES.MEAS_LENGTH, number)
            End Set
        End Property

        Private Function Field(type As ENUM_FIELD_TYPES, Optional index As Integer = 0) As Double
            Return Cmd.Number(Command.Key(type, index))
        End Function

        Private Sub SetField(type As ENUM_FIELD_TYPES, number As Double)
            Cmd.SetNumber(Command.Key(type, 0), number)
        End Sub
    End Class
End Namespace
