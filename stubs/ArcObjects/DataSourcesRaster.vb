' Stands in for ESRI.ArcGIS.DataSourcesRaster: raster workspaces, datasets, rasters, bands, pixel
' blocks and the pixel block cursor. A raster dataset is a file in the ESRI ASCII grid text form
' (header ncols, nrows, xllcorner, yllcorner, cellsize, NODATA_value, then the rows from the top);
' a dataset made by CreateRasterDataset is stored in that form under the name given, whatever the
' format name, and every IRawPixels.Write rewrites its file at once.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace Global.ESRI.ArcGIS.DataSourcesRaster

    Public Interface IRaster2
        Function GetPixelValue(ByVal Band As Integer, ByVal Column As Integer, ByVal Row As Integer) As Object
        ReadOnly Property RasterDataset As IRasterDataset
    End Interface

    Public Interface IRasterBandCollection
        Function Item(ByVal Index As Integer) As IRasterBand
        Sub AppendBand(ByVal Band As IRasterBand)
    End Interface

    Public Interface IPixelBlock3
        Property PixelType(ByVal Plane As Integer) As rstPixelType
        Property PixelData(ByVal Plane As Integer) As Object
        Property NoDataMask(ByVal Plane As Integer) As Object
    End Interface

    Public Interface IRawPixels
        Function CreatePixelBlock(ByVal Size As IPnt) As IPixelBlock3
        Sub Write(ByVal TopLeft As IPnt, ByVal Block As IPixelBlock3)
    End Interface

    Public Interface IPixelBlockCursor
        Sub InitByRawPixels(ByVal RawPixels As IRawPixels, ByVal BlockWidth As Integer, ByVal BlockHeight As Integer)
        Function NextBlock(ByRef Left As Integer, ByRef Top As Integer, ByRef Width As Integer, ByRef Height As Integer) As IPixelBlock3
    End Interface

    Public Interface IRasterWorkspace2
        Function CreateRasterDataset(ByVal Name As String, ByVal Format As String, ByVal Origin As IPoint, ByVal ColumnCount As Integer, ByVal RowCount As Integer, ByVal CellsizeX As Double, ByVal CellsizeY As Double, ByVal NumBands As Integer, ByVal PixelType As rstPixelType, ByVal SpatialReference As ISpatialReference, ByVal Permanent As Boolean) As IRasterDataset
    End Interface

    Public Class DblPnt
        Implements IPnt

        Private m_X As Double
        Private m_Y As Double

        Public ReadOnly Property X As Double Implements IPnt.X
            Get
                Return m_X
            End Get
        End Property

        Public ReadOnly Property Y As Double Implements IPnt.Y
            Get
                Return m_Y
            End Get
        End Property

        Public Sub SetCoords(ByVal X As Double, ByVal Y As Double) Implements IPnt.SetCoords
            m_X = X
            m_Y = Y
        End Sub
    End Class

    ''' <summary>Opens a folder as a raster workspace.</summary>
    Public Class RasterWorkspaceFactory
        Implements IWorkspaceFactory

        Public Function OpenFromFile(ByVal FileName As String, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            ' No check that the folder exists is made here, and hWnd is ignored; a missing folder
            ' shows up only when Datasets calls Directory.GetFiles, whereas ArcObjects fails when
            ' the workspace is opened.
            Return New RasterWorkspace(FileName)
        End Function
    End Class

    ''' <summary>
    ''' A stack of bands. A new one is empty and grows by AppendBand; one made by CreateDefaultRaster
    ''' holds the band of its dataset. Its properties are those of its first band.
    ''' </summary>
    Public Class Raster
        Implements IRaster, IRaster2, IRasterBandCollection, IRasterProps

        Private ReadOnly m_Bands As New List(Of IRasterBand)
        Friend m_Dataset As IRasterDataset

        ''' <summary>Nothing where the cell holds no data.</summary>
        Public Function GetPixelValue(ByVal Band As Integer, ByVal Column As Integer, ByVal Row As Integer) As Object Implements IRaster2.GetPixelValue
            Dim Value As Double = DirectCast(m_Bands(Band), RasterBand).Values(Column, Row)
            If Double.IsNaN(Value) Then Return Nothing
            Return Value
        End Function

        Public ReadOnly Property RasterDataset As IRasterDataset Implements IRaster2.RasterDataset
            Get
                Return m_Dataset
            End Get
        End Property

        Public Function Item(ByVal Index As Integer) As IRasterBand Implements IRasterBandCollection.Item
            Return m_Bands(Index)
        End Function

        Public Sub AppendBand(ByVal Band As IRasterBand) Implements IRasterBandCollection.AppendBand
            m_Bands.Add(Band)
        End Sub

        Private ReadOnly Property Props As IRasterProps
            Get
                Return DirectCast(m_Bands(0), IRasterProps)
            End Get
        End Property

        Public ReadOnly Property Extent As IEnvelope Implements IRasterProps.Extent
            Get
                Return Props.Extent
            End Get
        End Property

        Public ReadOnly Property Width As Integer Implements IRasterProps.Width
            Get
                Return Props.Width
            End Get
        End Property

        Public ReadOnly Property Height As Integer Implements IRasterProps.Height
            Get
                Return Props.Height
            End Get
        End Property

        Public ReadOnly Property MeanCellSize As IPnt Implements IRasterProps.MeanCellSize
            Get
                Return Props.MeanCellSize
            End Get
        End Property

        Public ReadOnly Property SpatialReference As ISpatialReference Implements IRasterProps.SpatialReference
            Get
                Return Props.SpatialReference
            End Get
        End Property

        Public Property NoDataValue As Object Implements IRasterProps.NoDataValue
            Get
                Return Props.NoDataValue
            End Get
            Set(ByVal value As Object)
                Props.NoDataValue = value
            End Set
        End Property
    End Class

    ''' <summary>Steps through a band block by block, left to right and then down.</summary>
    Public Class PixelBlockCursor
        Implements IPixelBlockCursor

        Private m_Band As RasterBand
        Private m_BlockWidth As Integer
        Private m_BlockHeight As Integer
        Private m_Column As Integer
        Private m_Row As Integer

        Public Sub InitByRawPixels(ByVal RawPixels As IRawPixels, ByVal BlockWidth As Integer, ByVal BlockHeight As Integer) Implements IPixelBlockCursor.InitByRawPixels
            m_Band = DirectCast(RawPixels, RasterBand)
            m_BlockWidth = BlockWidth
            m_BlockHeight = BlockHeight
            m_Column = 0
            m_Row = 0
        End Sub

        ''' <summary>
        ''' The next block with the band's values (Double) and no-data mask, its column and row in
        ''' Left and Top and its size in Width and Height; Nothing after the last block.
        ''' </summary>
        Public Function NextBlock(ByRef Left As Integer, ByRef Top As Integer, ByRef Width As Integer, ByRef Height As Integer) As IPixelBlock3 Implements IPixelBlockCursor.NextBlock
            If m_Row >= m_Band.Rows Then Return Nothing
            Left = m_Column
            Top = m_Row
            Width = Math.Min(m_BlockWidth, m_Band.Columns - Left)
            Height = Math.Min(m_BlockHeight, m_Band.Rows - Top)
            Dim Block As New PixelBlock(Width, Height)
            Dim Data As Double(,) = DirectCast(Block.PixelData(0), Double(,))
            Dim Mask As Byte(,) = DirectCast(Block.NoDataMask(0), Byte(,))
            For x As Integer = 0 To Width - 1
                For y As Integer = 0 To Height - 1
                    Dim Value As Double = m_Band.Values(Left + x, Top + y)
                    If Double.IsNaN(Value) Then Mask(x, y) = 0 Else Data(x, y) = Value
                Next
            Next
            m_Column += m_BlockWidth
            If m_Column >= m_Band.Columns Then
                m_Column = 0
                m_Row += m_BlockHeight
            End If
            Return Block
        End Function
    End Class

    Public Class PixelBlockCursorClass
        Inherits PixelBlockCursor
    End Class

    ''' <summary>A folder; its raster datasets are the files in it that are ASCII grids.</summary>
    Friend Class RasterWorkspace
        Implements IWorkspace, IRasterWorkspace2

        Private ReadOnly m_Path As String

        Friend Sub New(ByVal Path As String)
            m_Path = Path
        End Sub

        Public ReadOnly Property Datasets(ByVal DatasetType As esriDatasetType) As IEnumDataset Implements IWorkspace.Datasets
            Get
                Dim Found As New List(Of IDataset)
                If DatasetType = esriDatasetType.esriDTRasterDataset Then
                    Dim Files As String() = Directory.GetFiles(m_Path)
                    Array.Sort(Files, StringComparer.Ordinal)
                    For Each FilePath As String In Files
                        If IsAsciiGrid(FilePath) Then Found.Add(New RasterDataset(m_Path, System.IO.Path.GetFileName(FilePath)))
                    Next
                End If
                Return New EnumDataset(Found)
            End Get
        End Property

        ''' <summary>
        ''' A band of ColumnCount by RowCount cells, all without data, saved at once as Name in this
        ''' folder. The format, band count, pixel type and spatial reference are not kept: the
        ''' file is an ASCII grid of one band.
        ''' </summary>
        Public Function CreateRasterDataset(ByVal Name As String, ByVal Format As String, ByVal Origin As IPoint, ByVal ColumnCount As Integer, ByVal RowCount As Integer, ByVal CellsizeX As Double, ByVal CellsizeY As Double, ByVal NumBands As Integer, ByVal PixelType As rstPixelType, ByVal SpatialReference As ISpatialReference, ByVal Permanent As Boolean) As IRasterDataset Implements IRasterWorkspace2.CreateRasterDataset
            ' Permanent is ignored as well: the file is written at once and stays. ArcObjects
            ' keeps a dataset created with Permanent False only as a temporary one.
            Dim Band As New RasterBand With {
                .FilePath = System.IO.Path.Combine(m_Path, Name),
                .Columns = ColumnCount, .Rows = RowCount,
                .XMin = Origin.X, .YMin = Origin.Y, .CellX = CellsizeX, .CellY = CellsizeY,
                .Values = New Double(ColumnCount - 1, RowCount - 1) {}}
            For x As Integer = 0 To ColumnCount - 1
                For y As Integer = 0 To RowCount - 1
                    Band.Values(x, y) = Double.NaN
                Next
            Next
            Band.Save()
            Return New RasterDataset(m_Path, Name)
        End Function

        ''' <summary>A file that another holds open for writing (the form's log.txt) is not one.</summary>
        Private Shared Function IsAsciiGrid(ByVal FilePath As String) As Boolean
            Try
                Using Reader As New StreamReader(FilePath)
                    Dim Line As String = Reader.ReadLine()
                    Return Line IsNot Nothing AndAlso Line.TrimStart().StartsWith("ncols", StringComparison.OrdinalIgnoreCase)
                End Using
            Catch ex As IOException
                Return False
            End Try
        End Function
    End Class

    Friend Class EnumDataset
        Implements IEnumDataset

        Private ReadOnly m_Datasets As Queue(Of IDataset)

        Friend Sub New(ByVal Datasets As IEnumerable(Of IDataset))
            m_Datasets = New Queue(Of IDataset)(Datasets)
        End Sub

        ''' <summary>Nothing after the last.</summary>
        Public Function [Next]() As IDataset Implements IEnumDataset.Next
            If m_Datasets.Count = 0 Then Return Nothing
            Return m_Datasets.Dequeue()
        End Function
    End Class

    Friend Class RasterDataset
        Implements IDataset, IRasterDataset2

        Private ReadOnly m_WorkspacePath As String
        Private ReadOnly m_FileName As String

        Friend Sub New(ByVal WorkspacePath As String, ByVal FileName As String)
            m_WorkspacePath = WorkspacePath
            m_FileName = FileName
        End Sub

        Public ReadOnly Property BrowseName As String Implements IDataset.BrowseName
            Get
                Return m_FileName
            End Get
        End Property

        Public ReadOnly Property Type As esriDatasetType Implements IDataset.Type
            Get
                Return esriDatasetType.esriDTRasterDataset
            End Get
        End Property

        Public ReadOnly Property CompleteName As String Implements IRasterDataset.CompleteName
            Get
                Return m_WorkspacePath & "\" & m_FileName
            End Get
        End Property

        ''' <summary>A raster holding the file's band, read from the file now.</summary>
        Public Function CreateDefaultRaster() As IRaster Implements IRasterDataset.CreateDefaultRaster
            Dim Result As New Raster With {.m_Dataset = Me}
            Result.AppendBand(RasterBand.Read(System.IO.Path.Combine(m_WorkspacePath, m_FileName)))
            Return Result
        End Function
    End Class

    ''' <summary>
    ''' One band in memory, Values(column, row) with row 0 at the top and NaN where there is no data,
    ''' backed by its ASCII grid file.
    ''' </summary>
    Friend Class RasterBand
        Implements IRasterBand, IRawPixels, IRasterProps

        Friend FilePath As String
        Friend Columns As Integer
        Friend Rows As Integer
        Friend XMin As Double
        Friend YMin As Double
        Friend CellX As Double
        Friend CellY As Double
        Friend NoData As Double = -9999
        Friend Values As Double(,)
        Private m_Statistics As IRasterStatistics

        Friend Shared Function Read(ByVal FilePath As String) As RasterBand
            Dim Band As New RasterBand With {.FilePath = FilePath}
            Dim Tokens As String() = File.ReadAllText(FilePath).Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            Dim i As Integer = 0
            While Not Double.TryParse(Tokens(i), NumberStyles.Float, CultureInfo.InvariantCulture, Nothing)
                Dim Value As Double = Double.Parse(Tokens(i + 1), CultureInfo.InvariantCulture)
                ' Only the corner keys set the origin. xllcenter and yllcenter, which ESRI ASCII
                ' grids also allow, match no case and are skipped, so XMin and YMin stay 0. ArcGIS
                ' reads those keys as a cell-centre origin.
                Select Case Tokens(i).ToLowerInvariant()
                    Case "ncols" : Band.Columns = CInt(Value)
                    Case "nrows" : Band.Rows = CInt(Value)
                    Case "xllcorner" : Band.XMin = Value
                    Case "yllcorner" : Band.YMin = Value
                    Case "cellsize" : Band.CellX = Value : Band.CellY = Value
                    Case "dx" : Band.CellX = Value
                    Case "dy" : Band.CellY = Value
                    Case "nodata_value" : Band.NoData = Value
                End Select
                i += 2
            End While
            Band.Values = New Double(Band.Columns - 1, Band.Rows - 1) {}
            For y As Integer = 0 To Band.Rows - 1
                For x As Integer = 0 To Band.Columns - 1
                    Dim Value As Double = Double.Parse(Tokens(i), CultureInfo.InvariantCulture)
                    Band.Values(x, y) = If(Value = Band.NoData, Double.NaN, Value)
                    i += 1
                Next
            Next
            Return Band
        End Function

        Friend Sub Save()
            Dim Text As New StringBuilder
            Text.AppendLine("ncols " & Columns)
            Text.AppendLine("nrows " & Rows)
            Text.AppendLine("xllcorner " & Format(XMin))
            Text.AppendLine("yllcorner " & Format(YMin))
            If CellX = CellY Then
                Text.AppendLine("cellsize " & Format(CellX))
            Else
                Text.AppendLine("dx " & Format(CellX))
                Text.AppendLine("dy " & Format(CellY))
            End If
            Text.AppendLine("NODATA_value " & Format(NoData))
            For y As Integer = 0 To Rows - 1
                Dim Row(Columns - 1) As String
                For x As Integer = 0 To Columns - 1
                    Row(x) = Format(If(Double.IsNaN(Values(x, y)), NoData, Values(x, y)))
                Next
                Text.AppendLine(String.Join(" ", Row))
            Next
            File.WriteAllText(FilePath, Text.ToString())
        End Sub

        Private Shared Function Format(ByVal Value As Double) As String
            Return Value.ToString("R", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>Minimum and maximum of the cells that hold data.</summary>
        Public Sub ComputeStatsAndHist() Implements IRasterBand.ComputeStatsAndHist
            ' Only Minimum and Maximum are found; ArcObjects also computes the mean, the standard
            ' deviation and a histogram here.
            Dim Stats As New RasterStatistics With {.Minimum = Double.PositiveInfinity, .Maximum = Double.NegativeInfinity}
            For Each Value As Double In Values
                If Not Double.IsNaN(Value) Then
                    Stats.Minimum = Math.Min(Stats.Minimum, Value)
                    Stats.Maximum = Math.Max(Stats.Maximum, Value)
                End If
            Next
            m_Statistics = Stats
        End Sub

        Public ReadOnly Property Statistics As IRasterStatistics Implements IRasterBand.Statistics
            Get
                Return m_Statistics
            End Get
        End Property

        Public Function CreatePixelBlock(ByVal Size As IPnt) As IPixelBlock3 Implements IRawPixels.CreatePixelBlock
            Return New PixelBlock(CInt(Size.X), CInt(Size.Y))
        End Function

        ''' <summary>
        ''' Puts the block's cells at TopLeft (column, row) and rewrites the file. A cell masked 0, or
        ''' holding the no-data value, holds no data.
        ''' </summary>
        Public Sub Write(ByVal TopLeft As IPnt, ByVal Block As IPixelBlock3) Implements IRawPixels.Write
            Dim Data As Array = DirectCast(Block.PixelData(0), Array)
            Dim Mask As Byte(,) = DirectCast(Block.NoDataMask(0), Byte(,))
            For x As Integer = 0 To Data.GetLength(0) - 1
                For y As Integer = 0 To Data.GetLength(1) - 1
                    Dim Value As Double = Convert.ToDouble(Data.GetValue(x, y))
                    If Mask(x, y) = 0 OrElse Value = NoData Then Value = Double.NaN
                    Values(CInt(TopLeft.X) + x, CInt(TopLeft.Y) + y) = Value
                Next
            Next
            Save()
        End Sub

        Public ReadOnly Property Extent As IEnvelope Implements IRasterProps.Extent
            Get
                ' The extent is built from the lower-left corner alone, with no upper-right corner
                ' taken from Columns, Rows and the cell size, while an ArcObjects raster's extent
                ' covers all its cells.
                Return New Envelope(New Point(XMin, YMin))
            End Get
        End Property

        Public ReadOnly Property Width As Integer Implements IRasterProps.Width
            Get
                Return Columns
            End Get
        End Property

        Public ReadOnly Property Height As Integer Implements IRasterProps.Height
            Get
                Return Rows
            End Get
        End Property

        Public ReadOnly Property MeanCellSize As IPnt Implements IRasterProps.MeanCellSize
            Get
                Dim Size As New DblPnt
                Size.SetCoords(CellX, CellY)
                Return Size
            End Get
        End Property

        Public ReadOnly Property SpatialReference As ISpatialReference Implements IRasterProps.SpatialReference
            Get
                ' Always Nothing in this stub; ArcObjects gives the raster's spatial reference.
                Return Nothing
            End Get
        End Property

        ''' <summary>Setting it rewrites the file; cells without data keep none.</summary>
        Public Property NoDataValue As Object Implements IRasterProps.NoDataValue
            Get
                Return NoData
            End Get
            Set(ByVal value As Object)
                NoData = Convert.ToDouble(value)
                Save()
            End Set
        End Property
    End Class

    Friend Class RasterStatistics
        Implements IRasterStatistics

        Public Property Minimum As Double Implements IRasterStatistics.Minimum
        Public Property Maximum As Double Implements IRasterStatistics.Maximum
    End Class

    ''' <summary>
    ''' Width by height cells of one plane, indexed (column, row): Double until PixelType says
    ''' PT_FLOAT (Single); the no-data mask is Byte, 1 where the cell holds data and 0 where not.
    ''' </summary>
    Friend Class PixelBlock
        Implements IPixelBlock3

        ''' <summary>
        ''' One plane serves every Plane index, which the three properties below ignore; an
        ''' ArcObjects pixel block keeps one plane per band.
        ''' </summary>
        Private ReadOnly m_Width As Integer
        Private ReadOnly m_Height As Integer
        Private m_PixelType As rstPixelType = rstPixelType.PT_DOUBLE
        Private m_Data As Object
        Private m_Mask As Object

        Friend Sub New(ByVal Width As Integer, ByVal Height As Integer)
            m_Width = Width
            m_Height = Height
            m_Data = New Double(Width - 1, Height - 1) {}
            Dim Mask(Width - 1, Height - 1) As Byte
            For x As Integer = 0 To Width - 1
                For y As Integer = 0 To Height - 1
                    Mask(x, y) = 1
                Next
            Next
            m_Mask = Mask
        End Sub

        ''' <summary>Setting it starts a new, zeroed plane of the type's values.</summary>
        Public Property PixelType(ByVal Plane As Integer) As rstPixelType Implements IPixelBlock3.PixelType
            Get
                Return m_PixelType
            End Get
            Set(ByVal value As rstPixelType)
                m_PixelType = value
                m_Data = Array.CreateInstance(If(value = rstPixelType.PT_FLOAT, GetType(Single), GetType(Double)), m_Width, m_Height)
            End Set
        End Property

        Public Property PixelData(ByVal Plane As Integer) As Object Implements IPixelBlock3.PixelData
            Get
                Return m_Data
            End Get
            Set(ByVal value As Object)
                m_Data = value
            End Set
        End Property

        Public Property NoDataMask(ByVal Plane As Integer) As Object Implements IPixelBlock3.NoDataMask
            Get
                Return m_Mask
            End Get
            Set(ByVal value As Object)
                m_Mask = value
            End Set
        End Property
    End Class

End Namespace
