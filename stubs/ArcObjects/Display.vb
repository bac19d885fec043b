' Stands in for ESRI.ArcGIS.Display: RGB colours and colour ramps. A ramp keeps the colours it is
' given and computes its colours in CreateRamp; nothing is drawn.
Namespace Global.ESRI.ArcGIS.Display

    Public Enum esriColorRampAlgorithm
        esriCIELabAlgorithm
    End Enum

    Public Interface IColor
        ''' <summary>Red + 256 * green + 65536 * blue, as Visual Basic's RGB function makes it.</summary>
        Property RGB As Integer
    End Interface

    Public Class RgbColor
        Implements IColor

        Public Property RGB As Integer Implements IColor.RGB
    End Class

    Public Interface IColorRamp
        ReadOnly Property Size As Integer
        ReadOnly Property Color(ByVal Index As Integer) As IColor
    End Interface

    Public Interface IAlgorithmicColorRamp
        Inherits IColorRamp
        Shadows Property Size As Integer
        Sub CreateRamp(ByRef Ok As Boolean)
        Property Algorithm As esriColorRampAlgorithm
        Property FromColor As IColor
        Property ToColor As IColor
    End Interface

    Public Interface IMultiPartColorRamp
        Inherits IColorRamp
        Sub AddRamp(ByVal Ramp As IColorRamp)
    End Interface

    ''' <summary>
    ''' Size colours from FromColor to ToColor, evenly spaced in CIE L*a*b*. The end colours are kept
    ''' by value, so a colour object changed after it was given does not change the ramp.
    ''' </summary>
    Public Class AlgorithmicColorRamp
        Implements IAlgorithmicColorRamp

        Private m_From As Integer
        Private m_To As Integer
        Private m_Colors As Integer() = New Integer() {}

        Public Property Size As Integer Implements IAlgorithmicColorRamp.Size, IColorRamp.Size
        Public Property Algorithm As esriColorRampAlgorithm Implements IAlgorithmicColorRamp.Algorithm

        Public Property FromColor As IColor Implements IAlgorithmicColorRamp.FromColor
            Get
                Return New RgbColor With {.RGB = m_From}
            End Get
            Set(ByVal value As IColor)
                m_From = value.RGB
            End Set
        End Property

        Public Property ToColor As IColor Implements IAlgorithmicColorRamp.ToColor
            Get
                Return New RgbColor With {.RGB = m_To}
            End Get
            Set(ByVal value As IColor)
                m_To = value.RGB
            End Set
        End Property

        Public ReadOnly Property Color(ByVal Index As Integer) As IColor Implements IColorRamp.Color
            Get
                Return New RgbColor With {.RGB = m_Colors(Index)}
            End Get
        End Property

        ''' <summary>
        ''' Algorithm is never read: every ramp is spaced in L*a*b*, whereas ArcObjects also offers
        ''' HSV and Lab LCh spacing.
        ''' </summary>
        Public Sub CreateRamp(ByRef Ok As Boolean) Implements IAlgorithmicColorRamp.CreateRamp
            Dim a As Double() = ToLab(m_From)
            Dim b As Double() = ToLab(m_To)
            ReDim m_Colors(Size - 1)
            For i As Integer = 0 To Size - 1
                Dim t As Double = If(Size = 1, 0.0, i / (Size - 1))
                m_Colors(i) = FromLab(a(0) + t * (b(0) - a(0)), a(1) + t * (b(1) - a(1)), a(2) + t * (b(2) - a(2)))
            Next
            Ok = True
        End Sub

        ' sRGB with the D65 white point.
        Private Shared Function ToLab(ByVal Rgb As Integer) As Double()
            Dim r As Double = Linear((Rgb And &HFF) / 255.0)
            Dim g As Double = Linear(((Rgb >> 8) And &HFF) / 255.0)
            Dim b As Double = Linear(((Rgb >> 16) And &HFF) / 255.0)
            Dim x As Double = F((0.4124 * r + 0.3576 * g + 0.1805 * b) / 0.95047)
            Dim y As Double = F(0.2126 * r + 0.7152 * g + 0.0722 * b)
            Dim z As Double = F((0.0193 * r + 0.1192 * g + 0.9505 * b) / 1.08883)
            Return New Double() {116 * y - 16, 500 * (x - y), 200 * (y - z)}
        End Function

        Private Shared Function FromLab(ByVal L As Double, ByVal A As Double, ByVal B As Double) As Integer
            Dim y As Double = (L + 16) / 116
            Dim x As Double = FInv(y + A / 500) * 0.95047
            Dim z As Double = FInv(y - B / 200) * 1.08883
            y = FInv(y)
            Dim r As Integer = Gamma(3.2406 * x - 1.5372 * y - 0.4986 * z)
            Dim g As Integer = Gamma(-0.9689 * x + 1.8758 * y + 0.0415 * z)
            Dim bl As Integer = Gamma(0.0557 * x - 0.204 * y + 1.057 * z)
            Return r + 256 * g + 65536 * bl
        End Function

        Private Shared Function Linear(ByVal c As Double) As Double
            Return If(c <= 0.04045, c / 12.92, Math.Pow((c + 0.055) / 1.055, 2.4))
        End Function

        Private Shared Function Gamma(ByVal c As Double) As Integer
            c = If(c <= 0.0031308, 12.92 * c, 1.055 * Math.Pow(c, 1 / 2.4) - 0.055)
            Return CInt(Math.Max(0, Math.Min(255, Math.Round(c * 255))))
        End Function

        Private Shared Function F(ByVal t As Double) As Double
            Return If(t > 216 / 24389.0, Math.Pow(t, 1 / 3.0), (24389 / 27.0 * t + 16) / 116)
        End Function

        Private Shared Function FInv(ByVal t As Double) As Double
            Return If(t * t * t > 216 / 24389.0, t * t * t, (116 * t - 16) / (24389 / 27.0))
        End Function
    End Class

    ''' <summary>
    ''' The parts' colours one after another. The parts are kept as they are added, so a ramp that is
    ''' changed after it was added changes that part too.
    ''' </summary>
    Public Class MultiPartColorRamp
        Implements IMultiPartColorRamp

        Private ReadOnly m_Parts As New List(Of IColorRamp)

        Public ReadOnly Property Size As Integer Implements IColorRamp.Size
            Get
                Return m_Parts.Sum(Function(Part) Part.Size)
            End Get
        End Property

        Public ReadOnly Property Color(ByVal Index As Integer) As IColor Implements IColorRamp.Color
            Get
                For Each Part As IColorRamp In m_Parts
                    If Index < Part.Size Then Return Part.Color(Index)
                    Index -= Part.Size
                Next
                Throw New ArgumentOutOfRangeException("Index")
            End Get
        End Property

        Public Sub AddRamp(ByVal Ramp As IColorRamp) Implements IMultiPartColorRamp.AddRamp
            m_Parts.Add(Ramp)
        End Sub
    End Class

End Namespace
