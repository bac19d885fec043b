' Plays ArcMap for FoxCurveFit: builds the stand-in application with a map whose raster layers are
' the ASCII grid files named on the command line, creates the command, hands it the application,
' presses its button, runs the message loop until the form closes and prints the map's layers.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase
Imports FoxCurveFit

Module ArcMap

    Sub Main(ByVal args As String())
        Dim TheApplication As New MxApplication
        Dim Map As IMap = TheApplication.Document.FocusMap
        For Each FileName As String In args
            Dim FullName As String = Path.GetFullPath(FileName)
            Dim Workspace As IWorkspace = New RasterWorkspaceFactory().OpenFromFile(Path.GetDirectoryName(FullName), 0)
            Dim Datasets As IEnumDataset = Workspace.Datasets(esriDatasetType.esriDTRasterDataset)
            Dim Dataset As IDataset = Datasets.Next()
            Do Until Dataset Is Nothing
                If Dataset.BrowseName = Path.GetFileName(FullName) Then
                    Dim Layer As New RasterLayer
                    Layer.CreateFromRaster(CType(Dataset, IRasterDataset).CreateDefaultRaster())
                    Map.AddLayer(Layer)
                End If
                Dataset = Datasets.Next()
            Loop
        Next

        Dim Command As New FoxCurveFitCommand
        Command.OnCreate(TheApplication)
        Command.OnClick()
        If Application.OpenForms.Count > 0 AndAlso Not Application.OpenForms(0).IsDisposed Then
            Application.Run(Application.OpenForms(0))
        End If

        For i As Integer = 0 To Map.LayerCount - 1
            Console.WriteLine(Map.Layer(i).Name)
        Next
    End Sub

End Module
