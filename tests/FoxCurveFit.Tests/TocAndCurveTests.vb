Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports Extreme.Mathematics

''' <summary>FoxTOCLayers' public calls on a map of feature and raster layers, and FoxPowerLawCurve.</summary>
Public Class TocAndCurveTests

    ''' <summary>parcels, roads, outer{wells, inner{lakes}}, bare, dem.</summary>
    Private Shared Function Document() As IMxDocument
        Dim App As New MxApplication
        Dim Shape = Function(Name As String, Type As esriGeometryType, Source As String) New FeatureLayer With {.Name = Name, .DataSourceType = Source, .FeatureClass = New FeatureClass(Type)}
        Dim Inner As New GroupLayer With {.Name = "inner"}
        Inner.Add(Shape("lakes", esriGeometryType.esriGeometryPolygon, "File Geodatabase Feature Class"))
        Dim Outer As New GroupLayer With {.Name = "outer"}
        Outer.Add(Shape("wells", esriGeometryType.esriGeometryPoint, "Shapefile Feature Class"))
        Outer.Add(Inner)
        ' "bare" gets no feature class and "dem" is a raster layer, so the AnyFC row below expects
        ' four names without them, and only the raster filter reaches "dem".
        For Each L As ILayer In {Shape("parcels", esriGeometryType.esriGeometryPolygon, "Shapefile Feature Class"),
                                 Shape("roads", esriGeometryType.esriGeometryPolyline, "Shapefile Feature Class"), Outer,
                                 New FeatureLayer With {.Name = "bare", .DataSourceType = "Shapefile Feature Class"},
                                 New RasterLayer With {.Name = "dem"}}
            App.Document.FocusMap.AddLayer(L)
        Next
        Return App.Document
    End Function

    ''' <summary>
    ''' Each row turns on one filter, and the expected names follow map order depth-first through
    ''' the groups: "wells" comes from outer and "lakes" from inner.
    ''' </summary>
    <Theory>
    <InlineData(True, False, False, False, False, "parcels,roads,wells,lakes")>
    <InlineData(False, True, False, False, False, "parcels")>
    <InlineData(False, False, True, False, False, "roads")>
    <InlineData(False, False, False, True, False, "wells")>
    <InlineData(False, False, False, False, True, "dem")>
    Public Sub FiltersPickTheirLayersThroughGroups(ByVal AnyFC As Boolean, ByVal Polygons As Boolean, ByVal Polylines As Boolean, ByVal Points As Boolean, ByVal Rasters As Boolean, ByVal Expected As String)
        Dim Toc As New FoxTOCLayers(Document(), AnyFC, Polygons, Polylines, Points, Rasters)
        Dim Names = Expected.Split(","c)
        Assert.Equal(Names, Toc.LayerNameArrayList().Cast(Of String)())
        ' GetRightTypeCount returns a Long, so the expected count is converted to match.
        Assert.Equal(CLng(Names.Length), Toc.GetRightTypeCount())
        Assert.Equal(Names, Enumerable.Range(0, Names.Length).Select(Function(i) Toc.GetLayer(i).Name))
        ' An index one past the last matching layer gives Nothing rather than throwing.
        Assert.Null(Toc.GetLayer(Names.Length))
        ' The box starts with a "stale" item, so the check below shows that populating replaces
        ' old items and selects the first layer.
        Dim Cbo As New ComboBox
        Cbo.Items.Add("stale")
        Toc.PopulateComboWithLayers(Cbo)
        Assert.Equal(Names, Cbo.Items.Cast(Of String)())
        Assert.Equal(0, Cbo.SelectedIndex)
    End Sub

    <Fact>
    Public Sub NoMatchingLayerGivesNothing()
        ' Both the layered map and an empty document are expected to give Nothing for the list,
        ' not an empty list, and a zero count.
        For Each Doc In {Document(), New MxApplication().Document}
            Dim Toc As New FoxTOCLayers(Doc, False)
            Assert.Null(Toc.LayerNameArrayList())
            Assert.Equal(0L, Toc.GetRightTypeCount())
            Assert.Null(Toc.GetLayer(0))
        Next
    End Sub

    <Fact>
    Public Sub FindAndReplaceRenamesLayersAndGroups()
        Dim Doc = Document()
        Dim Toc As New FoxTOCLayers(Doc, True)
        ' Case-sensitive finds no "E"; the others reach every layer and group, nested or not.
        Toc.LayerNameFindAndReplace("E", "x", True)
        ' Net effect of these three passes: every lower-case e becomes a capital E; "parcels" goes
        ' to "parc3ls" here, then to "parcEls" on the next line, while "roads" never changes.
        Toc.LayerNameFindAndReplace("E", "3", False)
        Toc.LayerNameFindAndReplace("3", "E", True)
        Dim Map = Doc.FocusMap
        ' Outer sits at map index 2, and inner is its second child at index 1.
        Dim Outer = CType(Map.Layer(2), ICompositeLayer)
        Dim Inner = CType(Outer.Layer(1), ICompositeLayer)
        ' A lambda so that the names are read again after each rename.
        Dim Names = Function() {Map.Layer(0).Name, Map.Layer(1).Name, Map.Layer(2).Name, Map.Layer(3).Name, Map.Layer(4).Name,
                                Outer.Layer(0).Name, Outer.Layer(1).Name, Inner.Layer(0).Name}
        Assert.Equal({"parcEls", "roads", "outEr", "barE", "dEm", "wElls", "innEr", "lakEs"}, Names())
        ' Case-insensitive finds capitals too.
        Toc.LayerNameFindAndReplace("e", "_", False)
        Assert.Equal({"parc_ls", "roads", "out_r", "bar_", "d_m", "w_lls", "inn_r", "lak_s"}, Names())
    End Sub

    <Fact>
    Public Sub PowerLawCurveValueSlopeAndPartialDerivatives()
        Dim Curve As New FoxPowerLawCurve()
        Curve.Parameters(0) = 2
        Curve.Parameters(1) = 3
        ' One slot per parameter, cast because FillPartialDerivatives takes a GeneralVector.
        Dim D = CType(Vector.Create(2), GeneralVector)
        Curve.FillPartialDerivatives(2, D)
        ' The expected values fit y = a·x^b: with a = 2, b = 3, x = 2, value 2·8 = 16, slope 2·3·4
        ' = 24, ∂/∂a = 8, ∂/∂b = a·ln x·x^b.
        Assert.Equal({16, 24, 8, 2 * Math.Log(2) * 8}, {Curve.ValueAt(2), Curve.SlopeAt(2), D(0), D(1)})
        ' Elsewhere the same against central differences.
        Dim h = 0.000001, x = 0.7
        ' At changes the curve's parameters as a side effect, so the curve keeps whatever the last
        ' call set.
        Dim At = Function(a As Double, b As Double, xx As Double)
                     Curve.Parameters(0) = a
                     Curve.Parameters(1) = b
                     Return Curve.ValueAt(xx)
                 End Function
        Dim Numeric = {(At(1.3, -0.4, x + h) - At(1.3, -0.4, x - h)) / (2 * h),
                       (At(1.3 + h, -0.4, x) - At(1.3 - h, -0.4, x)) / (2 * h),
                       (At(1.3, -0.4 + h, x) - At(1.3, -0.4 - h, x)) / (2 * h)}
        ' Called only to restore a = 1.3, b = -0.4, since the last difference left b at -0.4 - h.
        At(1.3, -0.4, x)
        Curve.FillPartialDerivatives(x, D)
        Dim Analytic = {Curve.SlopeAt(x), D(0), D(1)}
        For i = 0 To 2
            ' A tolerance of 1e-5 covers the truncation and rounding error of central differences
            ' with h = 1e-6.
            Assert.InRange(Analytic(i) - Numeric(i), -0.00001, 0.00001)
        Next
    End Sub

End Class
