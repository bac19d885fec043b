' Stands in for ESRI.ArcGIS.Geometry: the shape types of feature classes, and the point, envelope
' and spatial reference that a raster's properties give.
Namespace Global.ESRI.ArcGIS.Geometry

    Public Enum esriGeometryType
        esriGeometryPoint
        esriGeometryPolyline
        esriGeometryPolygon
    End Enum

    Public Interface IPoint
        ReadOnly Property X As Double
        ReadOnly Property Y As Double
    End Interface

    Public Interface IEnvelope
        ReadOnly Property LowerLeft As IPoint
    End Interface

    ''' <summary>An ASCII grid carries no spatial reference, so rasters here give Nothing.</summary>
    Public Interface ISpatialReference
    End Interface

    Friend Class Point
        Implements IPoint

        Private ReadOnly m_X As Double
        Private ReadOnly m_Y As Double

        Friend Sub New(ByVal X As Double, ByVal Y As Double)
            m_X = X
            m_Y = Y
        End Sub

        Public ReadOnly Property X As Double Implements IPoint.X
            Get
                Return m_X
            End Get
        End Property

        Public ReadOnly Property Y As Double Implements IPoint.Y
            Get
                Return m_Y
            End Get
        End Property
    End Class

    Friend Class Envelope
        Implements IEnvelope

        Private ReadOnly m_LowerLeft As IPoint

        Friend Sub New(ByVal LowerLeft As IPoint)
            m_LowerLeft = LowerLeft
        End Sub

        Public ReadOnly Property LowerLeft As IPoint Implements IEnvelope.LowerLeft
            Get
                Return m_LowerLeft
            End Get
        End Property
    End Class

End Namespace
