' Stands in for ESRI.ArcGIS.Carto: the map and its layers (group, feature and raster layers) and
' the raster stretch colour ramp renderer. The renderer keeps what it is given; nothing is drawn.
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase

Namespace Global.ESRI.ArcGIS.Carto

    Public Interface ILayer
        Property Name As String
    End Interface

    Public Interface IMap
        ReadOnly Property LayerCount As Integer
        ReadOnly Property Layer(ByVal Index As Integer) As ILayer
        Sub AddLayer(ByVal Layer As ILayer)
    End Interface

    Public Interface IActiveView
        Sub Refresh()
    End Interface

    Public Interface ICompositeLayer
        ReadOnly Property Count As Integer
        ReadOnly Property Layer(ByVal Index As Integer) As ILayer
    End Interface

    Public Interface IGroupLayer
        Inherits ILayer
    End Interface

    Public Interface IFeatureLayer
        Inherits ILayer
        Property FeatureClass As IFeatureClass
        Property DataSourceType As String
    End Interface

    Public Interface IRasterRenderer
        Sub Update()
    End Interface

    Public Interface IRasterLayer
        Inherits ILayer
        ReadOnly Property Raster As IRaster
        Sub CreateFromRaster(ByVal Raster As IRaster)
        Property Renderer As IRasterRenderer
    End Interface

    Public Enum esriRasterStretchTypesEnum
        esriRasterStretch_MinimumMaximum
    End Enum

    Public Interface IRasterStretch
        Property StretchType As esriRasterStretchTypesEnum
        Property Invert As Boolean
    End Interface

    Public Interface IRasterStretchMinMax
        Property CustomStretchMin As Double
        Property CustomStretchMax As Double
        Property UseCustomStretchMinMax As Boolean
    End Interface

    Public Interface IRasterStretchColorRampRenderer
        Inherits IRasterRenderer
        Property ColorScheme As String
        Property ColorRamp As IColorRamp
        Property LabelLow As String
        Property LabelHigh As String
    End Interface

    ''' <summary>The layers in the order they were added; refreshing draws nothing.</summary>
    Public Class Map
        Implements IMap, IActiveView

        Private ReadOnly m_Layers As New List(Of ILayer)

        Public ReadOnly Property LayerCount As Integer Implements IMap.LayerCount
            Get
                Return m_Layers.Count
            End Get
        End Property

        Public ReadOnly Property Layer(ByVal Index As Integer) As ILayer Implements IMap.Layer
            Get
                Return m_Layers(Index)
            End Get
        End Property

        Public Sub AddLayer(ByVal Layer As ILayer) Implements IMap.AddLayer
            m_Layers.Add(Layer)
        End Sub

        Public Sub Refresh() Implements IActiveView.Refresh
        End Sub
    End Class

    Public Class GroupLayer
        Implements IGroupLayer, ICompositeLayer

        Private ReadOnly m_Layers As New List(Of ILayer)

        Public Property Name As String Implements ILayer.Name

        Public ReadOnly Property Count As Integer Implements ICompositeLayer.Count
            Get
                Return m_Layers.Count
            End Get
        End Property

        Public ReadOnly Property Layer(ByVal Index As Integer) As ILayer Implements ICompositeLayer.Layer
            Get
                Return m_Layers(Index)
            End Get
        End Property

        Public Sub Add(ByVal Layer As ILayer)
            m_Layers.Add(Layer)
        End Sub
    End Class

    Public Class FeatureLayer
        Implements IFeatureLayer, IDataset

        Public Property Name As String Implements ILayer.Name
        Public Property FeatureClass As IFeatureClass Implements IFeatureLayer.FeatureClass
        Public Property DataSourceType As String Implements IFeatureLayer.DataSourceType

        Public ReadOnly Property BrowseName As String Implements IDataset.BrowseName
            Get
                Return Name
            End Get
        End Property

        Public ReadOnly Property Type As esriDatasetType Implements IDataset.Type
            Get
                Return esriDatasetType.esriDTFeatureClass
            End Get
        End Property
    End Class

    Public Class RasterLayer
        Implements IRasterLayer, IDataset

        Private m_Raster As IRaster

        Public Property Name As String Implements ILayer.Name
        ''' <summary>
        ''' Renderer stays Nothing until a caller sets it, even after CreateFromRaster; an
        ''' ArcObjects raster layer made from a raster already carries a default renderer.
        ''' </summary>
        Public Property Renderer As IRasterRenderer Implements IRasterLayer.Renderer

        Public ReadOnly Property Raster As IRaster Implements IRasterLayer.Raster
            Get
                Return m_Raster
            End Get
        End Property

        ''' <summary>The layer shows Raster and takes its dataset's name (the file name).</summary>
        Public Sub CreateFromRaster(ByVal Raster As IRaster) Implements IRasterLayer.CreateFromRaster
            m_Raster = Raster
            Dim Dataset As IDataset = TryCast(DirectCast(Raster, IRaster2).RasterDataset, IDataset)
            If Dataset IsNot Nothing Then Name = Dataset.BrowseName
        End Sub

        Public ReadOnly Property BrowseName As String Implements IDataset.BrowseName
            Get
                Return Name
            End Get
        End Property

        Public ReadOnly Property Type As esriDatasetType Implements IDataset.Type
            Get
                Return esriDatasetType.esriDTRasterDataset
            End Get
        End Property
    End Class

    Public Class RasterStretchColorRampRenderer
        Implements IRasterStretchColorRampRenderer, IRasterStretch, IRasterStretchMinMax

        Public Property ColorScheme As String Implements IRasterStretchColorRampRenderer.ColorScheme
        Public Property ColorRamp As IColorRamp Implements IRasterStretchColorRampRenderer.ColorRamp
        Public Property LabelLow As String Implements IRasterStretchColorRampRenderer.LabelLow
        Public Property LabelHigh As String Implements IRasterStretchColorRampRenderer.LabelHigh
        Public Property StretchType As esriRasterStretchTypesEnum Implements IRasterStretch.StretchType
        Public Property Invert As Boolean Implements IRasterStretch.Invert
        Public Property CustomStretchMin As Double Implements IRasterStretchMinMax.CustomStretchMin
        Public Property CustomStretchMax As Double Implements IRasterStretchMinMax.CustomStretchMax
        Public Property UseCustomStretchMinMax As Boolean Implements IRasterStretchMinMax.UseCustomStretchMinMax

        ''' <summary>Nothing is drawn here.</summary>
        Public Sub Update() Implements IRasterRenderer.Update
        End Sub
    End Class

End Namespace
