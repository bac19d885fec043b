' Fits a regression for each pixel, using the values stacked across the input bands against one
' shared independent vector, and writes one chosen fit statistic into an output raster. Each
' requested statistic gets its own full pass over the raster.
' BatchRunLogisticRegressionModelAnalyses walks the checked options and the parameter and residual
' grid rows, calls LogisticRegressionModel once per selected output, and advances the shared
' progress counters after each one. Both per-pixel loops fit with the same GetUnivariateModel and
' differ only in the getter that maps the analysis type to a model property. A pixel with a
' missing band value, no fitted model or no value from the getter is written as m_NoData.
Imports ESRI.ArcGIS.ArcMapUI
Imports System.IO
Imports System.Xml.Serialization
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.esriSystem
Imports System.Runtime.InteropServices
Imports Extreme
Imports Extreme.Mathematics
Imports Extreme.Statistics


Partial Public Class FoxCurveFitForm
    Inherits System.Windows.Forms.Form


#Region "Exponential Regression Model"

    ''' <summary>
    ''' Maps AnalysisType to one property of the fitted model and returns it boxed. It returns
    ''' Nothing for a type with no case, for a rejected fit, and for any exception. ParameterIndex
    ''' picks the parameter and ResidualErrorIndex picks the residual.
    ''' </summary>
    Private Function GetExponentialRegressionModelValue(ByVal ERM As NonlinearRegressionModel, ByVal AnalysisType As FoxCurveFitAnalysisType, ByVal ParameterIndex As Integer, ByVal ResidualErrorIndex As Integer, ByVal CIIndex As Integer) As Object
        Try
            Dim RetVal As Object = Nothing
            ' With the convergence box checked, an unconverged fit yields Nothing, so the pixel
            ' becomes NoData. With it unchecked, the statistics of an unconverged fit are still
            ' returned.
            If ERM.Optimizer.Status <> AlgorithmStatus.Converged And chkRequireConvergence.Checked = True Then Return RetVal

            Select Case AnalysisType
                Case FoxCurveFitAnalysisType.Adjusted_R_Squared
                    RetVal = ERM.AdjustedRSquared
                Case FoxCurveFitAnalysisType.Akaike_Information_Criterion
                    RetVal = ERM.GetAkaikeInformationCriterion()
                Case FoxCurveFitAnalysisType.Bayesian_Information_Criterion
                    RetVal = ERM.GetBayesianInformationCriterion()
                Case FoxCurveFitAnalysisType.Coefficient_Of_Variation
                    RetVal = ERM.CoefficientOfVariation
                Case FoxCurveFitAnalysisType.F_Statistic
                    RetVal = ERM.FStatistic
                Case FoxCurveFitAnalysisType.Log_likelihood
                    RetVal = ERM.GetLogLikelihood()
                Case FoxCurveFitAnalysisType.P_Value
                    RetVal = ERM.PValue
                Case FoxCurveFitAnalysisType.Parameter_p_Value
                    ' An index past the last parameter throws. The Catch turns that into Nothing,
                    ' so only this pixel becomes NoData and the pass keeps going.
                    RetVal = ERM.Parameters(ParameterIndex).PValue
                Case FoxCurveFitAnalysisType.Parameter_standard_error
                    RetVal = ERM.Parameters(ParameterIndex).StandardError
                Case FoxCurveFitAnalysisType.Parameter_t_statistic
                    RetVal = ERM.Parameters(ParameterIndex).Statistic
                Case FoxCurveFitAnalysisType.Parameter_Value
                    RetVal = ERM.Parameters(ParameterIndex).Value
                Case FoxCurveFitAnalysisType.R_Squared
                    RetVal = ERM.RSquared
                Case FoxCurveFitAnalysisType.Standard_Error
                    RetVal = ERM.StandardError
                Case FoxCurveFitAnalysisType.Residual_Error
                    ' Residuals has one entry per observation, which is one per input band row.
                    ' ResidualErrorIndex 2 therefore reads the residual of the third band's value.
                    RetVal = ERM.Residuals.GetValue(ResidualErrorIndex)
                Case FoxCurveFitAnalysisType.Residual_Sum_Of_Squares
                    RetVal = ERM.ResidualSumOfSquares
            End Select
            Return RetVal
        Catch ex As Exception
            ' Each failing pixel is logged here, so a systematic error is logged once per pixel.
            LogError(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Produces one output raster for a single statistic by visiting every pixel of the input. The
    ''' three index arguments pick both the output raster and the value extracted from each fit.
    ''' </summary>
    Private Sub ExponentialRegressionModel( _
    ByVal InputRaster As ESRI.ArcGIS.DataSourcesRaster.IRaster2, _
    ByVal AnalysisType As FoxCurveFitAnalysisType, _
    ByVal ParameterIndex As Integer, _
    ByVal ResidualErrorIndex As Integer, _
    ByVal CIIndex As Integer)
        Try
            ' The output dataset is chosen by the same four arguments that pick the statistic, so
            ' each statistic, parameter or residual combination writes to its own raster.
            Dim OutputRaster As IRaster2 = GetRasterByAnalysisType(AnalysisType, ParameterIndex, ResidualErrorIndex, CIIndex)
            Dim OutputDataset As IDataset = OutputRaster.RasterDataset
            AddMsg("Starting Analysis: " & OutputDataset.BrowseName, True, True)

            Dim InputRBC As ESRI.ArcGIS.DataSourcesRaster.IRasterBandCollection = InputRaster
            Dim c As Long = 0
            Dim dcol As Long = 0
            Dim drow As Long = 0
            Dim DepV As Vector = Nothing
            ' The independent vector is built once and reused for every pixel's fit; only the
            ' dependent values change from pixel to pixel.
            Dim Indv As Vector = GetIndependentVector()

            ' Holds one slot per input row and is reused for every pixel. A skipped pixel leaves
            ' stale values in it, but those are never fitted.
            Dim VArray(dgvInputs.Rows.Count - 1) As Double
            Dim InputPBC As ESRI.ArcGIS.DataSourcesRaster.IPixelBlockCursor = New ESRI.ArcGIS.DataSourcesRaster.PixelBlockCursor
            Dim InputPixelValue As Object = Nothing
            Dim SkipBlock As Boolean = False
            Dim ERM As NonlinearRegressionModel = Nothing
            Dim ModelValue As Object = Nothing


            ' c is still 0 here, so the cursor walks the first band's grid. The other bands are
            ' read by the same column and row through GetPixelValue, which relies on all bands
            ' sharing that grid.
            Dim InputRawPixels As ESRI.ArcGIS.DataSourcesRaster.IRawPixels = InputRBC.Item(c)
            ' A 1 by 1 block size makes each NextBlock step a single pixel, and NextBlock sets
            ' dcol and drow to that pixel's column and row.
            InputPBC.InitByRawPixels(InputRawPixels, 1, 1)
            Dim InputPB As ESRI.ArcGIS.DataSourcesRaster.IPixelBlock3 = InputPBC.NextBlock(dcol, drow, 1, 1)


            ' The loop ends when NextBlock returns Nothing after the last pixel.
            While InputPB IsNot Nothing
                'quickly check if a pixel has any values in it.
                SkipBlock = False

                ' Band c pairs with input row c. Example: with three rows and band values 2, 4 and
                ' 8, the dependent vector is {2, 4, 8}. If band 1 gives Nothing, the loop stops at
                ' c = 1 and the pixel is written as NoData without fitting.
                For c = 0 To dgvInputs.Rows.Count - 1
                    InputPixelValue = InputRaster.GetPixelValue(c, dcol, drow)
                    If InputPixelValue Is Nothing Then
                        SkipBlock = True
                        Exit For
                    Else
                        ' The boxed pixel value is converted to Double on assignment.
                        VArray(c) = InputPixelValue
                    End If
                Next

                If SkipBlock = False Then
                    DepV = Vector.Create(VArray)
                    ' A Nothing model means no fit was produced for this pixel, and it is written
                    ' as NoData instead of ending the pass.
                    ERM = GetUnivariateModel(DepV, Indv)

                    If ERM Is Nothing Then
                        WritePixel(OutputRaster, dcol, drow, m_NoData, False)
                    Else
                        ModelValue = GetExponentialRegressionModelValue(ERM, AnalysisType, ParameterIndex, ResidualErrorIndex, CIIndex)
                        If ModelValue Is Nothing Then
                            WritePixel(OutputRaster, dcol, drow, m_NoData, False)
                        Else
                            WritePixel(OutputRaster, dcol, drow, ModelValue, False)
                        End If
                    End If
                Else
                    WritePixel(OutputRaster, dcol, drow, m_NoData, False)
                End If

                ' The cursor is advanced before progress is reported, so SetProgress receives the
                ' position of the next pixel.
                InputPB = InputPBC.NextBlock(dcol, drow, 1, 1)
                SetProgress(dcol, drow)
            End While

            AddMsg("Finished Analysis: " & OutputDataset.BrowseName, True, True)
        Catch ex As Exception
            ' Any exception that escapes the pixel loop ends this output's pass, and the remaining
            ' pixels are not written. The caller still continues with its next output.
            LogError(ex)
        End Try

    End Sub

#End Region

#Region "Logistic Regression Model"

    ''' <summary>
    ''' Runs one full raster pass per selected output, in a fixed order. First come the single-value
    ''' statistics, then the parameter rows, then the residual rows, and finally R squared, residual
    ''' sum of squares and standard error. After each pass it bumps m_CurrentNumberOfOutputs and
    ''' redraws PBAnalysis against m_TotalNumberOfOutputs.
    ''' </summary>
    Private Sub BatchRunLogisticRegressionModelAnalyses( _
    ByVal R As ESRI.ArcGIS.Geodatabase.IRaster)
        Try

            ' Serves as the parameter index in the parameter loop and as the residual index in the
            ' residual loop.
            Dim RowIndex As Integer = 0

            'First do one time analysis options.
            If chkAdjustedRSquared.Checked = True Then
                ' The zeros are unused indexes for statistics that describe the whole fit rather
                ' than one parameter or residual.
                LogisticRegressionModel(R, FoxCurveFitAnalysisType.Adjusted_R_Squared, 0, 0, 0)
                ' The count rises even when the pass logged an error, because
                ' LogisticRegressionModel catches its own exceptions.
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If

            If chkAIC.Checked = True Then
                LogisticRegressionModel(R, FoxCurveFitAnalysisType.Akaike_Information_Criterion, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If

            If chkBayesianInformationCriterion.Checked = True Then
                LogisticRegressionModel(R, FoxCurveFitAnalysisType.Bayesian_Information_Criterion, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If

            If chkCV.Checked = True Then
                LogisticRegressionModel(R, FoxCurveFitAnalysisType.Coefficient_Of_Variation, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If

            If chkFStatistic.Checked = True Then
                LogisticRegressionModel(R, FoxCurveFitAnalysisType.F_Statistic, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If

            If chkLogLiklihood.Checked = True Then
                LogisticRegressionModel(R, FoxCurveFitAnalysisType.Log_likelihood, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If

            If chkPValue.Checked = True Then
                LogisticRegressionModel(R, FoxCurveFitAnalysisType.P_Value, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If


            ' Each parameter row can request up to four outputs, with RowIndex as the parameter
            ' index. For example, two rows with Value and p-value checked give four passes.
            If dtParameters.Rows.Count > 0 Then
                Dim nr As DataRow = Nothing
                For RowIndex = 0 To dtParameters.Rows.Count - 1
                    nr = dtParameters.Rows(RowIndex)
                    If CBool(nr(dcParmValue)) = True Then
                        LogisticRegressionModel(R, FoxCurveFitAnalysisType.Parameter_Value, RowIndex, 0, 0)
                        m_CurrentNumberOfOutputs += 1
                        SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
                    End If

                    If CBool(nr(dcParmPVal)) = True Then
                        LogisticRegressionModel(R, FoxCurveFitAnalysisType.Parameter_p_Value, RowIndex, 0, 0)
                        m_CurrentNumberOfOutputs += 1
                        SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
                    End If

                    If CBool(nr(dcParmSE)) = True Then
                        LogisticRegressionModel(R, FoxCurveFitAnalysisType.Parameter_standard_error, RowIndex, 0, 0)
                        m_CurrentNumberOfOutputs += 1
                        SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
                    End If

                    If CBool(nr(dcParmTStat)) = True Then
                        LogisticRegressionModel(R, FoxCurveFitAnalysisType.Parameter_t_statistic, RowIndex, 0, 0)
                        m_CurrentNumberOfOutputs += 1
                        SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
                    End If
                Next
            End If

            ' Each checked residual row gives one raster of that observation's residual. RowIndex
            ' goes in the residual slot, and ParameterIndex stays 0.
            If dtResiduals.Rows.Count > 0 Then
                Dim nr As DataRow = Nothing
                For RowIndex = 0 To dtResiduals.Rows.Count - 1
                    nr = dtResiduals.Rows(RowIndex)
                    If CBool(nr(dcResidualCheck)) = True Then
                        LogisticRegressionModel(R, FoxCurveFitAnalysisType.Residual_Error, 0, RowIndex, 0)
                        m_CurrentNumberOfOutputs += 1
                        SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
                    End If
                Next
            End If

            ' These three run after the grid-driven outputs, so progress reaches them last.
            If chkRSquared.Checked = True Then
                LogisticRegressionModel(R, FoxCurveFitAnalysisType.R_Squared, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If

            If chkResSumSquares.Checked = True Then
                LogisticRegressionModel(R, FoxCurveFitAnalysisType.Residual_Sum_Of_Squares, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If

            If chkStandardError.Checked = True Then
                LogisticRegressionModel(R, FoxCurveFitAnalysisType.Standard_Error, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If

        Catch ex As Exception
            ' An exception here stops the remaining outputs in this batch, although the passes
            ' already finished keep their rasters.
            LogError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same mapping as the exponential getter but without the convergence check: with convergence
    ''' required, GetUnivariateModel already gives Nothing for an unconverged fit.
    ''' </summary>
    Private Function GetLogisticRegressionModelValue(ByVal LogRM As NonlinearRegressionModel, ByVal AnalysisType As FoxCurveFitAnalysisType, ByVal ParameterIndex As Integer, ByVal ResidualErrorIndex As Integer, ByVal CIIndex As Integer) As Object
        Try
            Dim RetVal As Object = Nothing
            ' Any type without a case, Coefficient_Of_Variation among them, leaves RetVal as
            ' Nothing, and the caller writes that pixel as NoData.
            Select Case AnalysisType
                Case FoxCurveFitAnalysisType.Adjusted_R_Squared
                    RetVal = LogRM.AdjustedRSquared

                Case FoxCurveFitAnalysisType.Akaike_Information_Criterion
                    RetVal = LogRM.GetAkaikeInformationCriterion()

                Case FoxCurveFitAnalysisType.Bayesian_Information_Criterion
                    RetVal = LogRM.GetBayesianInformationCriterion()

                Case FoxCurveFitAnalysisType.F_Statistic
                    RetVal = LogRM.FStatistic

                Case FoxCurveFitAnalysisType.Log_likelihood
                    RetVal = LogRM.GetLogLikelihood()

                Case FoxCurveFitAnalysisType.P_Value
                    RetVal = LogRM.PValue

                Case FoxCurveFitAnalysisType.Parameter_p_Value
                    ' An out-of-range ParameterIndex throws into the Catch below and gives Nothing
                    ' for this pixel.
                    RetVal = LogRM.Parameters(ParameterIndex).PValue

                Case FoxCurveFitAnalysisType.Parameter_standard_error
                    RetVal = LogRM.Parameters(ParameterIndex).StandardError

                Case FoxCurveFitAnalysisType.Parameter_t_statistic
                    RetVal = LogRM.Parameters(ParameterIndex).Statistic

                Case FoxCurveFitAnalysisType.Parameter_Value
                    RetVal = LogRM.Parameters(ParameterIndex).Value

                Case FoxCurveFitAnalysisType.R_Squared
                    RetVal = LogRM.RSquared

                Case FoxCurveFitAnalysisType.Standard_Error
                    RetVal = LogRM.StandardError

                Case FoxCurveFitAnalysisType.Residual_Error
                    ' ResidualErrorIndex addresses the observation, which is the input band row,
                    ' whose residual is read.
                    RetVal = LogRM.Residuals.GetValue(ResidualErrorIndex)

                Case FoxCurveFitAnalysisType.Residual_Sum_Of_Squares
                    RetVal = LogRM.ResidualSumOfSquares
            End Select
            Return RetVal
        Catch ex As Exception
            LogError(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Uses the same per-pixel walk as ExponentialRegressionModel: one 1 by 1 cursor step per pixel
    ''' over the first band, one fit per pixel, and one value written per pixel. Only the getter
    ''' that extracts the value differs.
    ''' </summary>
    Private Sub LogisticRegressionModel(ByVal InputRaster As ESRI.ArcGIS.DataSourcesRaster.IRaster2, _
    ByVal AnalysisType As FoxCurveFitAnalysisType, _
    ByVal ParameterIndex As Integer, _
    ByVal ResidualErrorIndex As Integer, _
    ByVal CIIndex As Integer)
        Try
            Dim OutputRaster As IRaster2 = GetRasterByAnalysisType(AnalysisType, ParameterIndex, ResidualErrorIndex, CIIndex)
            Dim OutputDataset As IDataset = OutputRaster.RasterDataset
            AddMsg("Starting Analysis: " & OutputDataset.BrowseName, True, True)

            Dim InputRBC As ESRI.ArcGIS.DataSourcesRaster.IRasterBandCollection = InputRaster
            Dim c As Long = 0
            Dim dcol As Long = 0
            Dim drow As Long = 0
            Dim DepV As Vector = Nothing
            Dim Indv As Vector = GetIndependentVector()

            Dim VArray(dgvInputs.Rows.Count - 1) As Double
            Dim InputPBC As ESRI.ArcGIS.DataSourcesRaster.IPixelBlockCursor = New ESRI.ArcGIS.DataSourcesRaster.PixelBlockCursor
            Dim InputPixelValue As Object = Nothing
            Dim SkipBlock As Boolean = False
            Dim LogRM As NonlinearRegressionModel = Nothing
            Dim ModelValue As Object = Nothing


            ' c is 0 here, so the first band defines the pixel grid that every band is read
            ' against.
            Dim InputRawPixels As ESRI.ArcGIS.DataSourcesRaster.IRawPixels = InputRBC.Item(c)
            InputPBC.InitByRawPixels(InputRawPixels, 1, 1)
            Dim InputPB As ESRI.ArcGIS.DataSourcesRaster.IPixelBlock3 = InputPBC.NextBlock(dcol, drow, 1, 1)


            While InputPB IsNot Nothing
                'quickly check if a pixel has any values in it.
                SkipBlock = False

                ' Reading stops at the first band with no value, and that pixel is written as
                ' NoData without fitting.
                For c = 0 To dgvInputs.Rows.Count - 1
                    InputPixelValue = InputRaster.GetPixelValue(c, dcol, drow)
                    If InputPixelValue Is Nothing Then
                        SkipBlock = True
                        Exit For
                    Else
                        VArray(c) = InputPixelValue
                    End If
                Next

                If SkipBlock = False Then
                    DepV = Vector.Create(VArray)
                    ' Both model kinds are fitted by GetUnivariateModel, so this pass and the
                    ' exponential one differ only in how the value is read from the result.
                    LogRM = GetUnivariateModel(DepV, Indv)

                    If LogRM Is Nothing Then
                        WritePixel(OutputRaster, dcol, drow, m_NoData, False)
                    Else
                        ' The getter returns Nothing when a property can't be read or the type has
                        ' no case, and either way the pixel becomes NoData.
                        ModelValue = GetLogisticRegressionModelValue(LogRM, AnalysisType, ParameterIndex, ResidualErrorIndex, CIIndex)
                        If ModelValue Is Nothing Then
                            WritePixel(OutputRaster, dcol, drow, m_NoData, False)
                        Else
                            WritePixel(OutputRaster, dcol, drow, ModelValue, False)
                        End If
                    End If
                Else
                    WritePixel(OutputRaster, dcol, drow, m_NoData, False)
                End If

                ' Advances to the next single-pixel block, and its coordinates are then passed to
                ' SetProgress.
                InputPB = InputPBC.NextBlock(dcol, drow, 1, 1)
                SetProgress(dcol, drow)
            End While

            AddMsg("Finished Analysis: " & OutputDataset.BrowseName, True, True)
        Catch ex As Exception
            ' The pass stops here and logs the error, and the batch caller moves on to its next
            ' output.
            LogError(ex)
        End Try

    End Sub

#End Region

End Class
