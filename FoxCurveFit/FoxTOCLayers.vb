Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports System.Windows.Forms
''' <summary>
''' Walks the focus map of an ArcMap document and picks out the layers that pass a set of type
''' filters, with group layers flattened depth-first. LayerNameArrayList, GetRightTypeCount and
''' GetLayer share the same traversal order and the same RightType test. So an index into the name
''' list, or into a combo filled from it, picks the same layer through GetLayer.
''' </summary>
Public Class FoxTOCLayers
    Private m_theMapDoc As IMxDocument
    Private m_Polygon As Boolean = False
    Private m_Polyline As Boolean = False
    Private m_Point As Boolean = False
    ''' <summary>
    ''' When set, any layer backed by a feature class passes, whatever its geometry or data source.
    ''' </summary>
    Private m_AnyFC As Boolean = False
    ''' <summary>
    ''' Accepts both raster datasets and raster bands.
    ''' </summary>
    Private m_Rasters As Boolean = False
    ''' <summary>
    ''' Stores the document and flags without checking them; a Nothing document only fails later,
    ''' inside each method's Try, which then returns that method's fallback value.
    ''' </summary>
    Public Sub New(ByVal theMapDoc As IMxDocument, ByVal AnyFeatureClass As Boolean, Optional ByVal PolygonsLayers As Boolean = False, Optional ByVal PolylineLayers As Boolean = False, Optional ByVal PointLayers As Boolean = False, Optional ByVal RasterLayers As Boolean = False)
        Try
            m_theMapDoc = theMapDoc
            m_Polygon = PolygonsLayers
            m_Polyline = PolylineLayers
            m_Point = PointLayers
            m_AnyFC = AnyFeatureClass
            m_Rasters = RasterLayers
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns Nothing rather than an empty list when the map has no layers, when no layer passes
    ''' the filter, or on any exception, so callers must test for Nothing.
    ''' </summary>
    Public Function LayerNameArrayList() As ArrayList
        Dim L As Long
        Dim pLayer As ILayer
        Dim theLayerNameArray As ArrayList
        Dim pMap As IMap
        Try
            theLayerNameArray = New ArrayList
            pMap = m_theMapDoc.FocusMap
            If pMap.LayerCount = 0 Then Return Nothing

            ' Each top-level layer is handed to the recursion, which appends matching names in
            ' depth-first order; group layer names themselves are never added.
            For L = 0 To pMap.LayerCount - 1
                pLayer = pMap.Layer(L)
                RecusiveLayerNameArray(theLayerNameArray, pLayer)
            Next
            If theLayerNameArray.Count = 0 Then Return Nothing
            Return theLayerNameArray
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Descends into nested groups and adds only leaf layers that pass RightType. An exception
    ''' partway through is swallowed, leaving the names gathered so far in the list.
    ''' </summary>
    Private Sub RecusiveLayerNameArray(ByRef LayArr As ArrayList, ByVal L As ILayer)
        Dim pGroupLayer As ICompositeLayer
        Dim tLayer As ILayer
        Dim i As Long
        Try
            If TypeOf L Is IGroupLayer Then
                pGroupLayer = L
                If pGroupLayer.Count > 0 Then
                    For i = 0 To pGroupLayer.Count - 1
                        tLayer = pGroupLayer.Layer(i)
                        If TypeOf tLayer Is IGroupLayer Then
                            RecusiveLayerNameArray(LayArr, tLayer)
                        Else
                            If RightType(tLayer) = True Then LayArr.Add(tLayer.Name)
                        End If
                    Next
                Else
                    Exit Sub
                End If
            Else
                If RightType(L) = True Then LayArr.Add(L.Name)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' A layer that cannot be cast to IDataset throws here and ends up as False in the Catch.
    ''' Raster layers pass only when m_Rasters is set.
    ''' </summary>
    Private Function RightType(ByVal L As ILayer) As Boolean
        Dim pDS As IDataset
        Dim pFL As IFeatureLayer
        Dim pFC As IFeatureClass

        Try
            If L Is Nothing = False Then
                pDS = L
                If pDS.Type = esriDatasetType.esriDTFeatureClass Then
                    pFL = L
                    pFC = pFL.FeatureClass
                    If pFC Is Nothing = False Then
                        ' In this branch the dataset type is already a feature class, so m_AnyFC
                        ' alone decides whether to accept at once.
                        If pDS.Type = esriDatasetType.esriDTFeatureClass And m_AnyFC = True Then Return True
                        ' The geometry flags only apply to shapefile sources, and the match is an
                        ' exact string comparison. Example: m_AnyFC False and m_Polygon True; a
                        ' geodatabase polygon layer fails here and returns False.
                        If pFL.DataSourceType = "Shapefile Feature Class" Then
                            If (pFC.ShapeType = esriGeometryType.esriGeometryPolygon And m_Polygon = True) Or (pFC.ShapeType = esriGeometryType.esriGeometryPolyline And m_Polyline = True) Or (pFC.ShapeType = esriGeometryType.esriGeometryPoint And m_Point = True) Then
                                Return True
                            End If
                        End If
                    End If
                Else
                    If (pDS.Type = esriDatasetType.esriDTRasterDataset Or pDS.Type = esriDatasetType.esriDTRasterBand) And m_Rasters = True Then
                        Return True
                    End If
                End If
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Uses the same traversal as LayerNameArrayList but returns a number. With no matches it gives
    ''' 0, not Nothing. An empty map returns Nothing, which converts to 0 for a Long. An exception
    ''' gives -1.
    ''' </summary>
    Public Function GetRightTypeCount() As Long
        Dim L As Long
        Dim pLayer As ILayer
        Dim theLayerNameArray As ArrayList
        Dim pMap As IMap
        Try
            theLayerNameArray = New ArrayList
            pMap = m_theMapDoc.FocusMap
            If pMap.LayerCount = 0 Then Return Nothing

            For L = 0 To pMap.LayerCount - 1
                pLayer = pMap.Layer(L)
                RecusiveLayerNameArray(theLayerNameArray, pLayer)
            Next
            Return theLayerNameArray.Count
        Catch ex As Exception
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' ReturnIndex is zero-based over the matching layers in traversal order. A negative or
    ''' too-large index returns Nothing.
    ''' </summary>
    Public Function GetLayer(ByVal ReturnIndex As Long) As ILayer
        Dim L As Long
        Dim pLayer As ILayer
        Dim returnLayer As ILayer
        Dim pMap As IMap
        Dim CurrentLayer As Long
        Try
            returnLayer = Nothing
            ' Starting at -1 makes the first matching layer count as index 0. Example: matches A,
            ' B, C and ReturnIndex 1; the counter goes to 0 at A and to 1 at B, and B is returned.
            CurrentLayer = -1
            pMap = m_theMapDoc.FocusMap
            If pMap.LayerCount = 0 Then Return Nothing

            For L = 0 To pMap.LayerCount - 1
                pLayer = pMap.Layer(L)
                RecusiveLayerReturn(CurrentLayer, ReturnIndex, pLayer, returnLayer)
                ' Stops scanning top-level layers once the recursion has found the target.
                If returnLayer Is Nothing = False Then Exit For
            Next

            Return returnLayer

        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' CurrentIndex is passed ByRef so the count carries on across group boundaries and recursion
    ''' depth. Once ReturnLayer is set, further calls do nothing, and later siblings cannot match
    ''' again because the counter has moved past ReturnIndex.
    ''' </summary>
    Private Sub RecusiveLayerReturn(ByRef CurrentIndex As Long, ByVal ReturnIndex As Long, ByVal CurrentLayer As ILayer, ByRef ReturnLayer As ILayer)
        Dim pGroupLayer As ICompositeLayer
        Dim tLayer As ILayer
        Dim i As Long
        Try
            If ReturnLayer Is Nothing Then
                If TypeOf CurrentLayer Is IGroupLayer Then
                    pGroupLayer = CurrentLayer
                    If pGroupLayer.Count > 0 Then
                        For i = 0 To pGroupLayer.Count - 1
                            tLayer = pGroupLayer.Layer(i)
                            If TypeOf tLayer Is IGroupLayer Then
                                RecusiveLayerReturn(CurrentIndex, ReturnIndex, tLayer, ReturnLayer)
                            Else
                                If RightType(tLayer) = True Then
                                    CurrentIndex += 1
                                    If CurrentIndex = ReturnIndex Then ReturnLayer = tLayer
                                End If
                            End If
                        Next
                    Else
                        Exit Sub
                    End If
                Else
                    If RightType(CurrentLayer) = True Then
                        CurrentIndex += 1
                        If CurrentIndex = ReturnIndex Then ReturnLayer = CurrentLayer
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the other traversals, this renames every layer in the map, group layers included,
    ''' with no RightType filter.
    ''' </summary>
    Public Sub LayerNameFindAndReplace(ByVal strFind As String, ByVal strReplace As String, ByVal CaseSensitive As Boolean)
        Dim L As Long
        Dim pLayer As ILayer
        Dim pMap As IMap
        Try
            pMap = m_theMapDoc.FocusMap
            If pMap.LayerCount = 0 Then Exit Sub

            For L = 0 To pMap.LayerCount - 1
                pLayer = pMap.Layer(L)
                RecusiveFindAndReplace(pLayer, strFind, strReplace, CaseSensitive)
            Next
        Catch ex As Exception
        End Try
    End Sub
    Private Sub RecusiveFindAndReplace(ByRef L As ILayer, ByVal strFind As String, ByVal strReplace As String, ByVal CaseSensitive As Boolean)
        Dim pGroupLayer As ICompositeLayer
        Dim tLayer As ILayer
        Dim i As Long
        Try
            If TypeOf L Is IGroupLayer Then
                ' Case-sensitive mode uses String.Replace, which throws on an empty strFind. The
                ' exception is caught inside the recursion, so that branch is skipped and the loop
                ' moves to the next top-level layer. The case-insensitive VB Replace with an empty
                ' strFind leaves the name unchanged.
                If CaseSensitive = True Then
                    L.Name = L.Name.Replace(strFind, strReplace)
                Else
                    L.Name = Replace(L.Name, strFind, strReplace, Compare:=CompareMethod.Text)
                End If

                ' The group itself is renamed before its children, and nested groups recurse so
                ' the whole subtree is covered.
                pGroupLayer = L
                If pGroupLayer.Count > 0 Then
                    For i = 0 To pGroupLayer.Count - 1
                        tLayer = pGroupLayer.Layer(i)
                        If TypeOf tLayer Is IGroupLayer Then
                            RecusiveFindAndReplace(tLayer, strFind, strReplace, CaseSensitive)
                        Else
                            If CaseSensitive = True Then
                                tLayer.Name = tLayer.Name.Replace(strFind, strReplace)
                            Else
                                tLayer.Name = Replace(tLayer.Name, strFind, strReplace, Compare:=CompareMethod.Text)
                            End If
                        End If
                    Next
                Else
                    Exit Sub
                End If
            Else
                If CaseSensitive = True Then
                    L.Name = L.Name.Replace(strFind, strReplace)
                Else
                    L.Name = Replace(L.Name, strFind, strReplace, Compare:=CompareMethod.Text)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Clears the combo first, so it is left empty when LayerNameArrayList returns Nothing and the
    ''' Count call fails into the Catch.
    ''' </summary>
    Public Sub PopulateComboWithLayers(ByVal CBO As ComboBox)
        Dim theLayerNameArray As ArrayList
        Dim L As Long
        Try
            theLayerNameArray = LayerNameArrayList()
            CBO.Items.Clear()
            L = 0
            If theLayerNameArray.Count > 0 Then
                For L = 0 To theLayerNameArray.Count - 1
                    CBO.Items.Add(theLayerNameArray(L))
                Next
            End If
            ' Selecting index 0 means a layer is already chosen whenever any layer matched; that
            ' index lines up with GetLayer's numbering.
            If CBO.Items.Count > 0 Then CBO.SelectedIndex = 0
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Swapping the document needs no reset, because every method reads FocusMap fresh on each
    ''' call.
    ''' </summary>
    Public Property MapDocument() As IMxDocument
        Get
            Return m_theMapDoc
        End Get
        Set(ByVal value As IMxDocument)
            m_theMapDoc = value
        End Set
    End Property
End Class
