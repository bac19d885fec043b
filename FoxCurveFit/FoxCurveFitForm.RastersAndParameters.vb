' Supports a curve-fitting form over rasters. It stacks the input raster layers into one
' multi-band raster and maps each model's parameter names to coefficient indexes and back. It also
' counts and names the chosen output products, finds output .img rasters in the folder in tbxDir
' by analysis type, limits values to a writable range, and draws finished outputs on the map. The
' methods share the model radio buttons, the folder in tbxDir, the dtParameters and dtResiduals
' tables, and m_NoData. File names come from GetParameterName, so the same model must be selected
' when output rasters are written and when they are looked up. Each method catches exceptions and
' passes them to LogError, and the functions then return a fallback value.
Imports Extreme.Mathematics
Imports Extreme.Statistics
Imports Extreme.Statistics.Distributions
Imports Extreme.Statistics.Tests
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports System.Runtime.InteropServices

Partial Public Class FoxCurveFitForm
    Inherits System.Windows.Forms.Form

#Region "Private Methods"

    ''' <summary>
    ''' Adds every raster dataset in the output folder except Input.img to the map as its own layer.
    ''' Each layer uses a min-max stretch colour-ramp renderer, styled by a test on the dataset
    ''' name.
    ''' </summary>
    Private Sub AddModelOutputToMap()
        Try
            Dim RasDataset As IRasterDataset2
            Dim RasWorkspace As IWorkspace
            Dim Raster As IRaster
            Dim RasterLayer As RasterLayer
            Dim RasStretch As IRasterStretch
            Dim RamStretchRenderer As IRasterStretchColorRampRenderer
            Dim RasStretchMinMax As IRasterStretchMinMax
            Dim Ramp As IColorRamp
            Dim RamRaster As IRasterBandCollection
            Dim RasterBand As IRasterBand
            Dim RamBandStats As IRasterStatistics

            RasWorkspace = MakeRasterWorkSpace(tbxDir.Text)
            Dim RasEnumDataset As IEnumDataset = RasWorkspace.Datasets(esriDatasetType.esriDTRasterDataset)
            Dim RasDS As IDataset = RasEnumDataset.Next
            While Not RasDS Is Nothing
                RasDataset = RasDS
                ' Input.img is left off the map, so only model products are drawn.
                If Not RasDS.BrowseName = "Input.img" Then
                    Raster = RasDataset.CreateDefaultRaster
                    RasterLayer = New RasterLayer
                    RasterLayer.CreateFromRaster(Raster)
                    RamStretchRenderer = New RasterStretchColorRampRenderer
                    RasStretch = CType(RamStretchRenderer, IRasterStretch)
                    RasStretchMinMax = CType(RamStretchRenderer, IRasterStretchMinMax)
                    RasStretch.StretchType = esriRasterStretchTypesEnum.esriRasterStretch_MinimumMaximum 'MinimumMaximum
                    ' The test is Contains, so "Adjusted R Squared" also lands here and gets the
                    ' fixed 0 to 1 stretch. Values below 0 take the low end, hence the "<=0"
                    ' label.
                    If RasDS.BrowseName.Contains("R Squared") Then
                        RamStretchRenderer.ColorScheme = "Spectrum-Full Bright"
                        RasStretch.Invert = True
                        RasStretch.StretchType = esriRasterStretchTypesEnum.esriRasterStretch_MinimumMaximum
                        RasStretchMinMax.CustomStretchMin = 0
                        RasStretchMinMax.CustomStretchMax = 1
                        RasStretchMinMax.UseCustomStretchMinMax = True
                        RamStretchRenderer.LabelLow = "Low: <=0"
                    ElseIf RasDS.BrowseName.Contains("Residual Error Data Point") Then
                        RamRaster = CType(Raster, IRasterBandCollection)
                        RasterBand = RamRaster.Item(0)
                        ' Band statistics must be computed before Statistics is read, or the
                        ' minimum and maximum used below would be missing.
                        Call RasterBand.ComputeStatsAndHist()
                        RamBandStats = RasterBand.Statistics
                        ' Passes the share of the value range that lies above zero. For example, a
                        ' minimum of -2 and a maximum of 6 give 6 / 8 = 0.75, so the upper 75% of
                        ' the ramp runs cream to red and the lower 25% runs blue to cream, with
                        ' zero at the cream point.
                        Ramp = GetCustomDivergentColorRamp(CSng(RamBandStats.Maximum / Math.Abs(RamBandStats.Minimum - RamBandStats.Maximum)))
                        RamStretchRenderer.ColorRamp = Ramp
                    ElseIf RasDS.BrowseName.Contains("Standard Error") Then
                        RamRaster = CType(Raster, IRasterBandCollection)
                        RasterBand = RamRaster.Item(0)
                        Call RasterBand.ComputeStatsAndHist()
                        RamBandStats = RasterBand.Statistics
                        RamStretchRenderer.ColorScheme = "Spectrum-Full Bright"
                        RasStretch.Invert = True
                        RasStretch.StretchType = esriRasterStretchTypesEnum.esriRasterStretch_MinimumMaximum
                        RasStretchMinMax.CustomStretchMin = 0
                        ' The stretch is pinned to 0 at the low end so standard errors are shown
                        ' from zero up to the band maximum.
                        RasStretchMinMax.CustomStretchMax = RamBandStats.Maximum
                        RasStretchMinMax.UseCustomStretchMinMax = True
                        RamStretchRenderer.LabelHigh = "High: " & FormatNumber(RamBandStats.Maximum, 6)
                        RamStretchRenderer.LabelLow = "Low: 0"
                    Else
                        RamStretchRenderer.ColorScheme = "Spectrum-Full Bright"
                        RasStretch.Invert = True
                    End If
                    m_Map.AddLayer(RasterLayer)
                    ' The renderer is set after AddLayer and then updated. The view and table of
                    ' contents are refreshed once for each layer added.
                    RasterLayer.Renderer = RamStretchRenderer
                    RasterLayer.Renderer.Update()
                    m_MapDocument.ActiveView.Refresh()
                    m_MapDocument.UpdateContents()
                End If
                RasDS = RasEnumDataset.Next
            End While
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a new in-memory raster with one band per row of dtRasterInputs, in row order, so band
    ''' k comes from row k. Each row's dcCboIndex gives a table-of-contents layer index, and only
    ''' band 0 of that layer's raster is appended. The three progress bars move forward per input
    ''' and are set back to zero at the end.
    ''' </summary>
    Private Function GetCompositeRaster() As IRaster2
        Try
            Dim RasterInLayer As IRasterLayer = Nothing
            Dim RasterBackgd As IRaster2 = New Raster
            Dim RastersBackgd As IRasterBandCollection
            Dim RastersIn As IRasterBandCollection = Nothing
            Dim RasterIn As IRaster2 = Nothing
            Dim RasterBandIndex As Long = 0
            Dim iRaster As Long = 0

            RastersBackgd = CType(RasterBackgd, IRasterBandCollection)
            For iRaster = 0 To dtRasterInputs.Rows.Count - 1
                RasterBandIndex = dtRasterInputs.Rows(iRaster).Item(dcCboIndex)
                RasterInLayer = m_TOC.GetLayer(RasterBandIndex)
                RasterIn = CType(RasterInLayer.Raster, IRaster2)
                RastersIn = CType(RasterIn, IRasterBandCollection)
                RastersBackgd.AppendBand(RastersIn.Item(0))
                SetPBValue(PBRow, iRaster, dgvInputs.RowCount - 1)
                SetPBValue(PBColumn, iRaster, dgvInputs.RowCount - 1)
                SetPBValue(PBAnalysis, iRaster, dgvInputs.RowCount - 1)

            Next
            SetPBValue(PBRow, 0, 0)
            SetPBValue(PBColumn, 0, 0)
            SetPBValue(PBAnalysis, 0, 0)
            Return RasterBackgd
        Catch ex As Exception
            LogError(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds a diverging ramp: blue to a pale cream for values below zero, then cream to red above
    ''' it. ZeroLocation is the fraction of the range above zero, scaled to a whole percent from 0
    ''' to 100.
    ''' </summary>
    Private Function GetCustomDivergentColorRamp(ByVal ZeroLocation As Single) As IColorRamp
        Try
            Dim intZeroLocation As Integer = CInt(ZeroLocation * 100)
            ' The percentage is clamped first. An all-positive band (for example minimum 2,
            ' maximum 6 gives 1.5) becomes 100, and an all-negative band becomes 0. If the band
            ' minimum equals its maximum the ratio is not finite, the integer conversion throws,
            ' and the catch returns Nothing.
            If intZeroLocation < 0 Then intZeroLocation = 0
            If intZeroLocation > 100 Then intZeroLocation = 100
            Dim ARamp As IAlgorithmicColorRamp = New AlgorithmicColorRamp
            ' The CIELab algorithm blends the end colours through the CIELAB colour space rather
            ' than straight RGB.
            ARamp.Algorithm = esriColorRampAlgorithm.esriCIELabAlgorithm
            Dim Color As IColor = Nothing
            Dim MultiRamp As IMultiPartColorRamp = New MultiPartColorRamp
            Dim i As Integer = 0
            ' At 100 the whole ramp is cream to red, used when no values fall below zero. At 0 the
            ' next branch makes it blue to cream.
            If intZeroLocation = 100 Then
                ARamp.Size = 100
                Color = New RgbColor
                Color.RGB = RGB(250, 250, 200)
                ARamp.FromColor = Color
                Color.RGB = RGB(255, 0, 0)
                ARamp.ToColor = Color
                ARamp.CreateRamp(True)
                MultiRamp.AddRamp(ARamp)
            ElseIf intZeroLocation = 0 Then
                ARamp.Size = 100
                Color = New RgbColor
                Color.RGB = RGB(0, 0, 255)
                ARamp.FromColor = Color
                Color.RGB = RGB(250, 250, 200)
                ARamp.ToColor = Color
                ARamp.CreateRamp(True)
                MultiRamp.AddRamp(ARamp)
            Else
                Dim SRamp As IAlgorithmicColorRamp = New AlgorithmicColorRamp
                SRamp.Algorithm = esriColorRampAlgorithm.esriCIELabAlgorithm
                SRamp.Size = 4
                ' The blue half gets 101 - z colours and the red half z + 1 colours. With z = 75
                ' that is 26 and 76, so the cream point sits about 75% of the way up the stretch.
                ARamp.Size = 101 - intZeroLocation
                Color = New RgbColor
                Color.RGB = RGB(0, 0, 255)
                ARamp.FromColor = Color
                Color.RGB = RGB(250, 250, 200)
                ARamp.ToColor = Color
                ARamp.CreateRamp(True)
                If ARamp.Size > 1 Then
                    ' Each adjacent pair of generated colours becomes a 4-colour sub-ramp added to
                    ' the multi-part ramp. The last colour has no successor, so its step adds
                    ' nothing.
                    For i = 0 To ARamp.Size - 1
                        ' Each piece is a ramp of its own: the multi-part ramp keeps the ramps it is given.
                        SRamp = New AlgorithmicColorRamp With {.Algorithm = esriColorRampAlgorithm.esriCIELabAlgorithm, .Size = 4}
                        SRamp.FromColor = ARamp.Color(i)
                        If i < ARamp.Size - 1 Then
                            SRamp.ToColor = ARamp.Color(i + 1)
                            SRamp.CreateRamp(True)
                            MultiRamp.AddRamp(SRamp)
                        End If
                    Next
                Else
                    MultiRamp.AddRamp(ARamp)
                End If
                ' ARamp is reused for the red half. Its blue-half colours were already copied into
                ' sub-ramps, so resizing it does not change them.
                ARamp.Size = intZeroLocation + 1
                Color = New RgbColor
                Color.RGB = RGB(250, 250, 200)
                ARamp.FromColor = Color
                Color.RGB = RGB(255, 0, 0)
                ARamp.ToColor = Color
                ARamp.CreateRamp(True)
                If ARamp.Size > 1 Then
                    For i = 0 To ARamp.Size - 1
                        SRamp = New AlgorithmicColorRamp With {.Algorithm = esriColorRampAlgorithm.esriCIELabAlgorithm, .Size = 4}
                        SRamp.FromColor = ARamp.Color(i)
                        If i < ARamp.Size - 1 Then
                            SRamp.ToColor = ARamp.Color(i + 1)
                            SRamp.CreateRamp(True)
                            MultiRamp.AddRamp(SRamp)
                        End If
                    Next
                Else
                    MultiRamp.AddRamp(ARamp)
                End If
            End If
            Return MultiRamp
        Catch ex As Exception
            LogError(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads the X value cell of each input grid row, in grid order, into a vector of independent
    ''' values. The cells are converted implicitly to Double. A blank or non-numeric cell throws,
    ''' and the function returns Nothing.
    ''' </summary>
    Private Function GetIndependentVector() As Vector
        Try
            Dim iRow As Long = 0
            Dim Xdata() As Double = New Double(dgvInputs.RowCount - 1) {}
            For iRow = 0 To dgvInputs.RowCount - 1
                Xdata(iRow) = dgvInputs.Rows(iRow).Cells(colInputXValue.Index).Value
            Next iRow
            Return Vector.Create(Xdata)
        Catch ex As Exception
            LogError(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Lists the display names of all selected outputs, sorted alphabetically, using the same three
    ''' sources and tests that GetNumberOfOutputs counts. For the same form state, the list length
    ''' equals that count.
    ''' </summary>
    Private Function GetOutputProductNames() As System.Collections.Generic.List(Of String)
        Try
            Dim outputProduct As New System.Collections.Generic.List(Of String)
            Dim ctl As Control = Nothing
            Dim cbx As CheckBox = Nothing
            Dim iParm As Integer = 0
            Dim sLCase As String = ""
            For Each ctl In panOutputs.Controls
                If TypeOf (ctl) Is CheckBox Then
                    cbx = ctl
                    If cbx.Checked And cbx.Enabled = True Then
                        sLCase = cbx.Text.ToLower
                        ' Converts the checkbox caption to sentence case, then restores capitals
                        ' that must stay. For example, "R SQUARED" becomes "R squared". An empty
                        ' caption would make Substring throw, so the function would return
                        ' Nothing.
                        sLCase = sLCase.Substring(0, 1).ToUpper & sLCase.Substring(1, sLCase.Length - 1)
                        ' The spaces on each side keep a lone mid-text "r" distinct from the
                        ' letter inside words. A leading "r" is already capitalized by the step
                        ' above.
                        sLCase = sLCase.Replace(" r ", " R ")
                        sLCase = sLCase.Replace("information criterion (aic)", "Information Criterion (AIC)")
                        sLCase = sLCase.Replace("information criterion (bic)", "Information Criterion (BIC)")
                        outputProduct.Add(sLCase)
                    End If
                End If
            Next
            Dim dr As DataRow = Nothing
            If dtParameters.Rows.Count > 0 Then
                For iParm = 0 To dtParameters.Rows.Count - 1
                    dr = dtParameters.Rows(iParm)
                    ' Each parameter row can add up to four entries, one per ticked column, all
                    ' prefixed with the parameter name.
                    If CBool(dr(dcParmValue)) Then outputProduct.Add("Parameter " & dr(dcParmName) & ", value")
                    If CBool(dr(dcParmPVal)) Then outputProduct.Add("Parameter " & dr(dcParmName) & ", P value")
                    If CBool(dr(dcParmSE)) Then outputProduct.Add("Parameter " & dr(dcParmName) & ", standard error")
                    If CBool(dr(dcParmTStat)) Then outputProduct.Add("Parameter " & dr(dcParmName) & ", T-statistic")
                Next
            End If
            If dtResiduals.Rows.Count > 0 Then
                For iParm = 0 To dtResiduals.Rows.Count - 1
                    dr = dtResiduals.Rows(iParm)
                    If CBool(dr(dcResidualCheck)) Then outputProduct.Add("Residual error for " & dr(dcResidualName).ToString.ToLower)
                Next
            End If
            ' Sorting means the list order does not follow the panel order or the table order.
            outputProduct.Sort()
            Return outputProduct
        Catch ex As Exception
            LogError(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Maps a parameter name to its coefficient index for the selected model, the inverse of
    ''' GetParameterName. For example, the four-parameter logistic gives a=0, d=1, c=2, b=3, and the
    ''' linear model gives b=0, a=1. An unknown name or no selected model returns -1.
    ''' </summary>
    Private Function GetParameterIndex(ByVal Name As String) As Integer
        Try
            Dim Index As Integer = -1
            If radExponential.Checked Then
                If Name = "a" Then
                    Index = 0
                ElseIf Name = "b" Then
                    Index = 1
                End If
            ElseIf radPower.Checked Then
                If Name = "a" Then
                    Index = 0
                ElseIf Name = "b" Then
                    Index = 1
                End If
            ElseIf radFourParmLogistic.Checked Then
                If Name = "a" Then
                    Index = 0
                ElseIf Name = "d" Then
                    Index = 1
                ElseIf Name = "c" Then
                    Index = 2
                ElseIf Name = "b" Then
                    Index = 3
                End If
            ElseIf radPolynomial.Checked Then
                ' Polynomial names are "a" followed by the power, so "a3" gives 3. A name whose
                ' tail is not a number throws and returns -1.
                Index = CInt(Name.Substring(1, Name.Length - 1))
            ElseIf radLinear.Checked Then
                If Name = "b" Then
                    Index = 0
                ElseIf Name = "a" Then
                    Index = 1
                End If
            End If
            Return Index
        Catch ex As Exception
            LogError(ex)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Maps a coefficient index to its name for the selected model. Any index not matched earlier
    ''' falls to the last name, so exponential index 5 gives "b". With no model selected, it returns
    ''' an empty string.
    ''' </summary>
    Private Function GetParameterName(ByVal Index As Integer) As String
        Try
            Dim ParaName As String = ""
            If radExponential.Checked Then
                If Index = 0 Then
                    ParaName = "a"
                Else
                    ParaName = "b"
                End If
            ElseIf radPower.Checked Then
                If Index = 0 Then
                    ParaName = "a"
                Else
                    ParaName = "b"
                End If
            ElseIf radFourParmLogistic.Checked Then
                If Index = 0 Then
                    ParaName = "a"
                ElseIf Index = 1 Then
                    ParaName = "d"
                ElseIf Index = 2 Then
                    ParaName = "c"
                Else
                    ParaName = "b"
                End If
            ElseIf radPolynomial.Checked Then
                ParaName = "a" & CStr(Index)
            ElseIf radLinear.Checked Then
                If Index = 0 Then
                    ParaName = "b"
                Else
                    ParaName = "a"
                End If
            End If
            Return ParaName
        Catch ex As Exception
            LogError(ex)
            Return Me.Name
        End Try
    End Function

    ''' <summary>
    ''' Counts selected outputs. It adds the enabled, checked boxes on panOutputs, every ticked
    ''' statistic column in dtParameters, and every ticked residual row. It returns -1 if reading
    ''' any of these fails.
    ''' </summary>
    Private Function GetNumberOfOutputs() As Integer
        Try
            Dim iCount As Integer = 0
            Dim ctl As Control = Nothing
            Dim cbx As CheckBox = Nothing
            Dim iParm As Integer = 0
            For Each ctl In panOutputs.Controls
                If TypeOf (ctl) Is CheckBox Then
                    cbx = ctl
                    If cbx.Checked And cbx.Enabled = True Then
                        iCount += 1
                    End If
                End If
            Next
            Dim dr As DataRow = Nothing
            If dtParameters.Rows.Count > 0 Then
                For iParm = 0 To dtParameters.Rows.Count - 1
                    dr = dtParameters.Rows(iParm)
                    If CBool(dr(dcParmValue)) Then iCount += 1
                    If CBool(dr(dcParmPVal)) Then iCount += 1
                    If CBool(dr(dcParmSE)) Then iCount += 1
                    If CBool(dr(dcParmTStat)) Then iCount += 1
                Next
            End If
            If dtResiduals.Rows.Count > 0 Then
                For iParm = 0 To dtResiduals.Rows.Count - 1
                    dr = dtResiduals.Rows(iParm)
                    If CBool(dr(dcResidualCheck)) Then iCount += 1
                Next
            End If 'residuals
            Return iCount
        Catch ex As Exception
            LogError(ex)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Returns the number of coefficients for the selected model. A polynomial of degree 3 gives 3
    ''' + 1 = 4 (a0 to a3). The tests are not exclusive, so a later match would replace an earlier
    ''' one. With no model selected, CInt(Nothing) gives 0. A non-numeric degree also returns 0
    ''' through the catch.
    ''' </summary>
    Private Function GetNumberOfParameters() As Integer
        Try
            Dim ParmCount As Object = Nothing
            If radLinear.Checked Then
                ParmCount = 2
            End If
            If radPolynomial.Checked Then
                ParmCount = CInt(tbxDegrees.Text) + 1
            End If
            If radExponential.Checked Then
                ParmCount = 2
            End If
            If radPower.Checked Then
                ParmCount = 2
            End If
            If radFourParmLogistic.Checked Then
                ParmCount = 4
            End If
            Return CInt(ParmCount)
        Catch ex As Exception
            LogError(ex)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Builds the .img file name for the requested statistic and returns the first dataset in the
    ''' tbxDir folder whose full path matches it. The raster's first band gets m_NoData as its
    ''' NoData value before it is returned. If no dataset matches, it returns Nothing.
    ''' </summary>
    Private Function GetRasterByAnalysisType(ByVal AnalysisType As FoxCurveFitAnalysisType, ByVal ParameterIndex As Integer, ByVal ResidualErrorIndex As Integer, ByVal CIIndex As Integer) As IRaster2
        Try
            Dim RasDataset As IRasterDataset2
            Dim RasWorkspace As IWorkspace
            RasWorkspace = MakeRasterWorkSpace(tbxDir.Text)
            Dim RasEnumDataset As IEnumDataset = RasWorkspace.Datasets(esriDatasetType.esriDTRasterDataset)
            RasDataset = RasEnumDataset.Next
            Dim sHoldName As String = ""
            Select Case AnalysisType
                Case FoxCurveFitAnalysisType.Adjusted_R_Squared
                    sHoldName = "Adjusted R Squared.img"
                Case FoxCurveFitAnalysisType.Akaike_Information_Criterion
                    sHoldName = "Akaike Information Criterion (AIC).img"
                Case FoxCurveFitAnalysisType.Bayesian_Information_Criterion
                    sHoldName = "Bayesian Information Criterion (BIC).img"
                Case FoxCurveFitAnalysisType.Coefficient_Of_Variation
                    sHoldName = "Coefficient Of Variation (CV).img"
                Case FoxCurveFitAnalysisType.F_Statistic
                    sHoldName = "F Statistic.img"
                Case FoxCurveFitAnalysisType.Log_likelihood
                    sHoldName = "Log-likelihood.img"
                Case FoxCurveFitAnalysisType.P_Value
                    sHoldName = "P Value.img"
                Case FoxCurveFitAnalysisType.Parameter_p_Value
                    ' Parameter file names depend on GetParameterName, so ParameterIndex is read
                    ' under the currently selected model.
                    sHoldName = "Parameter " & GetParameterName(ParameterIndex) & ", p Value.img"
                Case FoxCurveFitAnalysisType.Parameter_standard_error
                    sHoldName = "Parameter " & GetParameterName(ParameterIndex) & ", Standard Error.img"
                Case FoxCurveFitAnalysisType.Parameter_t_statistic
                    sHoldName = "Parameter " & GetParameterName(ParameterIndex) & ", t-statistic.img"
                Case FoxCurveFitAnalysisType.Parameter_Value
                    sHoldName = "Parameter " & GetParameterName(ParameterIndex) & ", Value.img"
                Case FoxCurveFitAnalysisType.R_Squared
                    sHoldName = "R Squared.img"
                Case FoxCurveFitAnalysisType.Standard_Error
                    sHoldName = "Standard Error.img"
                Case FoxCurveFitAnalysisType.Residual_Error
                    ' ResidualErrorIndex is zero-based and file numbers start at 1, so index 0
                    ' opens "Residual Error Data Point 1.img".
                    sHoldName = "Residual Error Data Point " & CStr(ResidualErrorIndex + 1) & ".img"
                Case FoxCurveFitAnalysisType.Residual_Sum_Of_Squares
                    sHoldName = "Residual Sum Of Squares.img"
            End Select
            AddMsg("Opening Null Raster: " & sHoldName, True, True)
            While Not RasDataset Is Nothing
                ' The comparison ignores case, and the expected path is tbxDir plus a backslash,
                ' so a folder text ending in a backslash would not match.
                If RasDataset.CompleteName.ToLower = (tbxDir.Text & "\" & sHoldName).ToLower Then
                    Dim RasterOut0 As IRaster2 = CType(RasDataset.CreateDefaultRaster, IRaster2)
                    Dim RastersOut0 As IRasterBandCollection = CType(RasterOut0, IRasterBandCollection)
                    Dim RasterPropsOut0 As IRasterProps = CType(RastersOut0.Item(0), IRasterProps)
                    RasterPropsOut0.NoDataValue = m_NoData
                    Return RasterOut0
                Else
                    RasDataset = RasEnumDataset.Next
                End If
            End While
            Return Nothing
        Catch ex As Exception
            LogError(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Turns a computed value into one that can be written to a raster cell. Nothing, NaN and
    ''' infinities become m_NoData. Finite values are clamped to plus or minus 3.4E+38, roughly the
    ''' single-precision float range, so 5E+40 becomes 3.4E+38.
    ''' </summary>
    Private Function GetRealDoubleValues(ByVal X As Object) As Object
        Try
            If X Is Nothing Then
                Return m_NoData
            Else
                Dim d0 As Double = CDbl(X)
                ' The invariant culture keeps the parse independent of the user's decimal
                ' separator.
                Dim MaxValue As Double = Double.Parse("3.4E+38", Globalization.CultureInfo.InvariantCulture)
                Dim MinValue As Double = Double.Parse("-3.4E+38", Globalization.CultureInfo.InvariantCulture)
                If Not Double.IsNaN(d0) And Not Double.IsInfinity(d0) Then
                    If d0 > MaxValue Then
                        Return MaxValue
                    ElseIf d0 < MinValue Then
                        Return MinValue
                    Else
                        Return d0
                    End If
                Else
                    Return m_NoData
                End If
            End If
        Catch ex As Exception
            ' A value CDbl cannot convert also ends up here and comes back as m_NoData.
            LogError(ex)
            Return m_NoData
        End Try
    End Function

#End Region 'Private Methods

End Class
