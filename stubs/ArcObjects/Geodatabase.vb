' Stands in for ESRI.ArcGIS.Geodatabase: datasets, workspaces, rasters and their bands, properties
' and statistics, as interfaces; the raster classes behind them are in DataSourcesRaster.vb.
Imports ESRI.ArcGIS.Geometry

Namespace Global.ESRI.ArcGIS.Geodatabase

    Public Enum esriDatasetType
        esriDTFeatureClass
        esriDTRasterDataset
        esriDTRasterBand
    End Enum

    Public Enum rstPixelType
        PT_FLOAT
        PT_DOUBLE
    End Enum

    Public Interface IDataset
        ReadOnly Property BrowseName As String
        ReadOnly Property Type As esriDatasetType
    End Interface

    Public Interface IEnumDataset
        Function [Next]() As IDataset
    End Interface

    Public Interface IWorkspace
        ReadOnly Property Datasets(ByVal DatasetType As esriDatasetType) As IEnumDataset
    End Interface

    Public Interface IWorkspaceFactory
        Function OpenFromFile(ByVal FileName As String, ByVal hWnd As Integer) As IWorkspace
    End Interface

    Public Interface IRaster
    End Interface

    Public Interface IRasterDataset
        ReadOnly Property CompleteName As String
        Function CreateDefaultRaster() As IRaster
    End Interface

    Public Interface IRasterDataset2
        Inherits IRasterDataset
    End Interface

    Public Interface IRasterStatistics
        ReadOnly Property Minimum As Double
        ReadOnly Property Maximum As Double
    End Interface

    Public Interface IRasterBand
        Sub ComputeStatsAndHist()
        ReadOnly Property Statistics As IRasterStatistics
    End Interface

    Public Interface IRasterProps
        ReadOnly Property Extent As IEnvelope
        ReadOnly Property Width As Integer
        ReadOnly Property Height As Integer
        ReadOnly Property MeanCellSize As IPnt
        ReadOnly Property SpatialReference As ISpatialReference
        Property NoDataValue As Object
    End Interface

    Public Interface IPnt
        ReadOnly Property X As Double
        ReadOnly Property Y As Double
        Sub SetCoords(ByVal X As Double, ByVal Y As Double)
    End Interface

    Public Interface IFeatureClass
        ReadOnly Property ShapeType As esriGeometryType
    End Interface

    ''' <summary>A feature class of one shape type; nothing else of it is used.</summary>
    Public Class FeatureClass
        Implements IFeatureClass

        Private ReadOnly m_ShapeType As esriGeometryType

        ''' <summary>
        ''' The shape type here is fixed by this constructor; in ArcObjects a feature class is not
        ''' built this way but opened from its workspace, and its shape type comes from its stored
        ''' definition.
        ''' </summary>
        Public Sub New(ByVal ShapeType As esriGeometryType)
            m_ShapeType = ShapeType
        End Sub

        Public ReadOnly Property ShapeType As esriGeometryType Implements IFeatureClass.ShapeType
            Get
                Return m_ShapeType
            End Get
        End Property
    End Class

End Namespace
