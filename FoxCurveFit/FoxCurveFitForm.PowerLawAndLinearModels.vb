' Fits a regression curve to every cell of a multiband raster and writes one chosen statistic of
' each fit to a single-band output raster. For each cell, the band values are the observations to
' be explained, and the input values listed in dgvInputs are the independent values.
' BatchRunSimpleRegressionModelAnalyses walks the checked statistics and the parameter and
' residual rows, calling SimpleRegressionModel once per requested output and advancing a shared
' progress count. SimpleRegressionModel and PowerLawRegressionModel both visit the raster one cell
' at a time, build a dependent vector from that cell's bands, and get a fitted model from
' GetUnivariateModel, whose curve type follows the form's radio buttons. The statistic is then
' picked out by analysis type and written with WritePixel, with m_NoData written for cells that
' have a missing band value.
Imports System.Linq
Imports System.Windows.Forms
Imports System.Data
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports Extreme.Statistics
Imports Extreme.Numerics
Imports Extreme.Mathematics
Imports Extreme.Mathematics.Optimization
Imports Extreme.Mathematics.Curves
Imports Extreme.Mathematics.Curves.Nonlinear


Partial Public Class FoxCurveFitForm
    Inherits System.Windows.Forms.Form

#Region "Non-Linear Models"

#Region "Power Law Regression"

    ''' <summary>
    ''' Runs a power law regression model analysis on the input raster file
    ''' </summary>
    ''' <param name="InputRaster">Input muiltiband raster file</param>
    ''' <param name="AnalysisType">Fox Regression Analysis type</param>
    ''' <param name="ParameterIndex">parameter value from the parameter array</param>
    ''' <param name="ResidualErrorIndex">residual value from the residual error array</param>
    ''' <param name="CIIndex">confidence interval value from the confidence interval array</param>
    Private Sub PowerLawRegressionModel(ByVal InputRaster As IRaster2, ByVal AnalysisType As FoxCurveFitAnalysisType, ByVal ParameterIndex As Integer, ByVal ResidualErrorIndex As Integer, ByVal CIIndex As Integer)
        ' Any exception during the pass is passed to LogError and ends this output; the caller
        ' then moves on.
        Try
            ' The output raster is looked up from the same analysis type and indices that later
            ' select the cell value, so the two always describe the same statistic.
            Dim OutputRaster As IRaster2 = GetRasterByAnalysisType(AnalysisType, ParameterIndex, ResidualErrorIndex, CIIndex)
            Dim RasDS As IDataset = DirectCast(OutputRaster.RasterDataset, IDataset)
            AddMsg("Starting Analysis: " & RasDS.BrowseName, True, True)
            Dim RasterBandCol As IRasterBandCollection = DirectCast(InputRaster, IRasterBandCollection)
            Dim BandIndex As Long = 0
            Dim PixelColumn As Long = 0
            Dim PixelRow As Long = 0
            Dim DependentVector As Extreme.Mathematics.Vector = Nothing
            ' Built once and reused for every cell, because the grid input values don't change
            ' during a pass.
            Dim IndependentVector As Extreme.Mathematics.Vector = GetIndependentVector()
            ' One slot per grid row; with 3 rows the upper bound is 2, giving 3 entries, matching
            ' the bands read per cell.
            Dim PixelValues(dgvInputs.Rows.Count - 1) As Double
            Dim pCursor As IPixelBlockCursor = New PixelBlockCursorClass
            Dim pVal As Object = Nothing

            Dim skipPixel As Boolean = False
            Dim FoxRM As NonlinearRegressionModel = Nothing
            Dim pixelData As Object = Nothing

            ' Band 0 only drives the cursor as a grid of cell positions; the values themselves are
            ' read band by band with GetPixelValue.
            Dim Rawpixels As IRawPixels = RasterBandCol.Item(BandIndex)
            ' A 1 by 1 block size is what makes each block a single cell.
            pCursor.InitByRawPixels(Rawpixels, 1, 1)
            ' NextBlock fills PixelColumn and PixelRow with the position of the block it returns,
            ' so each pass of the loop handles exactly one cell. A Nothing block ends the walk.
            Dim pBlock3 As IPixelBlock3 = DirectCast(pCursor.NextBlock(PixelColumn, PixelRow, 1, 1), IPixelBlock3)

            ' Every cell is written exactly once per pass, either with a fitted value or with
            ' m_NoData.
            Do Until pBlock3 Is Nothing
                skipPixel = False

                ' One band is read per row of dgvInputs, so band i is paired with the input value
                ' on grid row i.
                For BandIndex = 0 To dgvInputs.Rows.Count - 1
                    pVal = InputRaster.GetPixelValue(BandIndex, PixelColumn, PixelRow)

                    ' A missing value in any band stops reading the rest, and the whole cell
                    ' becomes NoData, since a partial set of observations would not line up with
                    ' the independent vector.
                    If pVal Is Nothing Then
                        skipPixel = True
                        Exit For
                    End If

                    ' pVal comes back as Object and is converted to Double on assignment.
                    PixelValues(BandIndex) = pVal
                Next

                If skipPixel = False Then
                    DependentVector = Extreme.Mathematics.Vector.Create(PixelValues)
                    ' The pixel values go in as the dependent vector and the grid input values as
                    ' the independent one. PixelValues is shared by every cell, which holds because
                    ' all of its entries are overwritten before any fit is attempted.
                    FoxRM = GetUnivariateModel(DependentVector, IndependentVector)

                    ' GetUnivariateModel gives Nothing when no curve option is checked, when
                    ' fitting throws, or when convergence is required but not reached; each of
                    ' these becomes NoData.
                    If FoxRM Is Nothing Then
                        WritePixel(OutputRaster, PixelColumn, PixelRow, m_NoData, False)
                    Else
                        pixelData = GetPowerLawRegressionModelValue(FoxRM, AnalysisType, ParameterIndex, ResidualErrorIndex, CIIndex)

                        ' A model whose requested statistic can't be produced also becomes NoData
                        ' rather than leaving the cell unwritten.
                        If pixelData Is Nothing Then
                            WritePixel(OutputRaster, PixelColumn, PixelRow, m_NoData, False)
                        Else
                            WritePixel(OutputRaster, PixelColumn, PixelRow, pixelData, False)
                        End If
                    End If
                Else
                    ' Reached when some band had no value for this cell.
                    WritePixel(OutputRaster, PixelColumn, PixelRow, m_NoData, False)
                End If

                ' The next position is fetched before SetProgress, so progress reports the cell
                ' about to be processed rather than the one just written.
                pBlock3 = DirectCast(pCursor.NextBlock(PixelColumn, PixelRow, 1, 1), IPixelBlock3)
                SetProgress(PixelColumn, PixelRow)
            Loop

            ' Only reached when the walk completes without an exception.
            AddMsg("Finished Analysis: " & RasDS.BrowseName, True, True)
        Catch pEx As Exception
            LogError(pEx)
        End Try
    End Sub

#End Region

#End Region

#Region "Linear(Multivariate) Models"

#Region "BatchRun Multivariate Model Analyses"

    ''' <summary>
    ''' Each checked option triggers one complete pass over the raster, in the fixed order below;
    ''' m_CurrentNumberOfOutputs is only incremented here, so the progress bar counts outputs across
    ''' the whole batch against m_TotalNumberOfOutputs.
    ''' </summary>
    Private Sub BatchRunSimpleRegressionModelAnalyses(ByVal R As IRaster)
        ' One Try covers the whole batch, so an exception here, for example CBool on a DBNull grid
        ' cell, logs and skips every later output; errors inside a single pass are caught in
        ' SimpleRegressionModel and don't stop the batch.
        Try
            Dim BatchIndex As Integer = 0

            ' Whole-model statistics pass 0 for all three indices, since they select nothing from
            ' the parameter or residual arrays.
            If chkAdjustedRSquared.Checked = True Then
                SimpleRegressionModel(DirectCast(R, IRaster2), FoxCurveFitAnalysisType.Adjusted_R_Squared, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If

            If chkAIC.Checked = True Then
                SimpleRegressionModel(DirectCast(R, IRaster2), FoxCurveFitAnalysisType.Akaike_Information_Criterion, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If

            If chkBayesianInformationCriterion.Checked = True Then
                SimpleRegressionModel(DirectCast(R, IRaster2), FoxCurveFitAnalysisType.Bayesian_Information_Criterion, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If

            If chkCV.Checked = True Then
                SimpleRegressionModel(DirectCast(R, IRaster2), FoxCurveFitAnalysisType.Coefficient_Of_Variation, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If

            If chkFStatistic.Checked = True Then
                SimpleRegressionModel(DirectCast(R, IRaster2), FoxCurveFitAnalysisType.F_Statistic, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If

            If chkLogLiklihood.Checked = True Then
                SimpleRegressionModel(DirectCast(R, IRaster2), FoxCurveFitAnalysisType.Log_likelihood, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If

            If chkPValue.Checked = True Then
                SimpleRegressionModel(DirectCast(R, IRaster2), FoxCurveFitAnalysisType.P_Value, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If

            ' Each row of dtParameters stands for one model parameter, and its position becomes
            ' ParameterIndex; for example row 1 with the value column checked writes
            ' Parameters(1).Value. The four columns are independent, so one row can produce up to
            ' four outputs.
            If dtParameters.Rows.Count > 0 Then
                Dim dr As DataRow = Nothing

                For BatchIndex = 0 To dtParameters.Rows.Count - 1
                    dr = dtParameters.Rows(BatchIndex)

                    If CBool(dr(dcParmValue)) Then
                        SimpleRegressionModel(DirectCast(R, IRaster2), FoxCurveFitAnalysisType.Parameter_Value, BatchIndex, 0, 0)
                        m_CurrentNumberOfOutputs += 1
                        SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
                    End If

                    If CBool(dr(dcParmPVal)) Then
                        SimpleRegressionModel(DirectCast(R, IRaster2), FoxCurveFitAnalysisType.Parameter_p_Value, BatchIndex, 0, 0)
                        m_CurrentNumberOfOutputs += 1
                        SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
                    End If

                    If CBool(dr(dcParmSE)) Then
                        SimpleRegressionModel(DirectCast(R, IRaster2), FoxCurveFitAnalysisType.Parameter_standard_error, BatchIndex, 0, 0)
                        m_CurrentNumberOfOutputs += 1
                        SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
                    End If

                    If CBool(dr(dcParmTStat)) Then
                        SimpleRegressionModel(DirectCast(R, IRaster2), FoxCurveFitAnalysisType.Parameter_t_statistic, BatchIndex, 0, 0)
                        m_CurrentNumberOfOutputs += 1
                        SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
                    End If
                Next
            End If

            ' The row position becomes ResidualErrorIndex, so each checked row produces a raster
            ' of the residual for one observation, that is one band, across all cells.
            If dtResiduals.Rows.Count > 0 Then
                Dim dr As DataRow = Nothing

                For BatchIndex = 0 To dtResiduals.Rows.Count - 1
                    dr = dtResiduals.Rows(BatchIndex)

                    If CBool(dr(dcResidualCheck)) Then
                        SimpleRegressionModel(DirectCast(R, IRaster2), FoxCurveFitAnalysisType.Residual_Error, 0, BatchIndex, 0)
                        m_CurrentNumberOfOutputs += 1
                        SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
                    End If
                Next
            End If

            ' These whole-model statistics run after all per-parameter and per-residual outputs.
            If chkRSquared.Checked = True Then
                SimpleRegressionModel(DirectCast(R, IRaster2), FoxCurveFitAnalysisType.R_Squared, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If

            If chkResSumSquares.Checked = True Then
                SimpleRegressionModel(DirectCast(R, IRaster2), FoxCurveFitAnalysisType.Residual_Sum_Of_Squares, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If

            If chkStandardError.Checked = True Then
                SimpleRegressionModel(DirectCast(R, IRaster2), FoxCurveFitAnalysisType.Standard_Error, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
        Catch pEx As Exception
            LogError(pEx)
        End Try
    End Sub

#End Region

#Region "Multivariate Input Raster to Output Single band Analysis"

    ''' <summary>
    ''' Maps an analysis type to the matching property or method of the fitted model; a type not
    ''' listed leaves the result Nothing, and an out-of-range parameter or residual index throws, is
    ''' logged and also yields Nothing.
    ''' </summary>
    Private Function GetSimpleRegressionModelValue(ByVal SRM As SimpleRegressionModel, ByVal AnalysisType As FoxCurveFitAnalysisType, ByVal ParameterIndex As Integer, ByVal ResidualErrorIndex As Integer, ByVal CIIndex As Integer) As Object
        Try
            Dim returnValue As Object = Nothing

            Select Case AnalysisType
                Case FoxCurveFitAnalysisType.Adjusted_R_Squared
                    returnValue = SRM.AdjustedRSquared
                Case FoxCurveFitAnalysisType.Akaike_Information_Criterion
                    returnValue = SRM.GetAkaikeInformationCriterion
                Case FoxCurveFitAnalysisType.Bayesian_Information_Criterion
                    returnValue = SRM.GetBayesianInformationCriterion
                Case FoxCurveFitAnalysisType.Coefficient_Of_Variation
                    returnValue = SRM.CoefficientOfVariation
                Case FoxCurveFitAnalysisType.F_Statistic
                    returnValue = SRM.FStatistic
                Case FoxCurveFitAnalysisType.Log_likelihood
                    returnValue = SRM.GetLogLikelihood
                Case FoxCurveFitAnalysisType.P_Value
                    returnValue = SRM.PValue
                Case FoxCurveFitAnalysisType.Parameter_p_Value
                    ' Parameters are indexed by position in the fitted model, the same order as
                    ' the rows of dtParameters.
                    returnValue = SRM.Parameters(ParameterIndex).PValue
                Case FoxCurveFitAnalysisType.Parameter_standard_error
                    returnValue = SRM.Parameters(ParameterIndex).StandardError
                Case FoxCurveFitAnalysisType.Parameter_t_statistic
                    returnValue = SRM.Parameters(ParameterIndex).Statistic
                Case FoxCurveFitAnalysisType.Parameter_Value
                    returnValue = SRM.Parameters(ParameterIndex).Value
                Case FoxCurveFitAnalysisType.R_Squared
                    returnValue = SRM.RSquared
                Case FoxCurveFitAnalysisType.Standard_Error
                    returnValue = SRM.StandardError
                Case FoxCurveFitAnalysisType.Residual_Error
                    ' The residuals hold one entry per observation, in band order, and GetValue
                    ' reads the one at ResidualErrorIndex.
                    returnValue = SRM.Residuals.GetValue(ResidualErrorIndex)
                Case FoxCurveFitAnalysisType.Residual_Sum_Of_Squares
                    returnValue = SRM.ResidualSumOfSquares
            End Select

            Return returnValue
        Catch pEx As Exception
            LogError(pEx)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Performs the same per-cell walk as PowerLawRegressionModel, but picks values through
    ''' GetSimpleRegressionModelValue; the comments there on band pairing, skipping and progress
    ''' apply here too.
    ''' </summary>
    Private Sub SimpleRegressionModel(ByVal InputRaster As IRaster2, ByVal AnalysisType As FoxCurveFitAnalysisType, ByVal ParameterIndex As Integer, ByVal ResidualErrorIndex As Integer, ByVal CIIndex As Integer)
        Try
            Dim OutputRaster As IRaster2 = GetRasterByAnalysisType(AnalysisType, ParameterIndex, ResidualErrorIndex, CIIndex)
            Dim RasDS As IDataset = DirectCast(OutputRaster.RasterDataset, IDataset)
            AddMsg("Starting Analysis: " & RasDS.BrowseName, True, True)
            Dim RasterBandCol As IRasterBandCollection = DirectCast(InputRaster, IRasterBandCollection)
            Dim BandIndex As Long = 0
            Dim PixelColumn As Long = 0
            Dim PixelRow As Long = 0
            Dim DependentVector As Extreme.Mathematics.Vector = Nothing
            Dim IndependentVector As Extreme.Mathematics.Vector = GetIndependentVector()
            Dim PixelValues(dgvInputs.Rows.Count - 1) As Double
            Dim pCursor As IPixelBlockCursor = New PixelBlockCursorClass
            Dim pVal As Object = Nothing
            Dim skipPixel As Boolean = False
            Dim SRM As SimpleRegressionModel = Nothing
            Dim pixelData As Object = Nothing
            Dim Rawpixels As IRawPixels = RasterBandCol.Item(BandIndex)
            pCursor.InitByRawPixels(Rawpixels, 1, 1)
            Dim pBlock3 As IPixelBlock3 = DirectCast(pCursor.NextBlock(PixelColumn, PixelRow, 1, 1), IPixelBlock3)

            Do Until pBlock3 Is Nothing
                skipPixel = False

                For BandIndex = 0 To dgvInputs.Rows.Count - 1
                    pVal = InputRaster.GetPixelValue(BandIndex, PixelColumn, PixelRow)

                    If pVal Is Nothing Then
                        skipPixel = True
                        Exit For
                    End If

                    ' Every entry is overwritten on each cell before the fit, so values from the
                    ' previous cell never leak into this one.
                    PixelValues(BandIndex) = pVal
                Next

                If skipPixel = False Then
                    DependentVector = Extreme.Mathematics.Vector.Create(PixelValues)
                    SRM = GetUnivariateModel(DependentVector, IndependentVector)

                    pixelData = GetSimpleRegressionModelValue(SRM, AnalysisType, ParameterIndex, ResidualErrorIndex, CIIndex)
                    ' Fitted cells are written with whatever value comes back, with no m_NoData
                    ' substitution as in the power-law pass; only cells with a missing band get
                    ' m_NoData.
                    WritePixel(OutputRaster, PixelColumn, PixelRow, pixelData, False)
                Else
                    WritePixel(OutputRaster, PixelColumn, PixelRow, m_NoData, False)
                End If

                pBlock3 = DirectCast(pCursor.NextBlock(PixelColumn, PixelRow, 1, 1), IPixelBlock3)
                SetProgress(PixelColumn, PixelRow)
            Loop

            AddMsg("Finished Analysis: " & RasDS.BrowseName, True, True)
        Catch pEx As Exception
            LogError(pEx)
        End Try
    End Sub

#End Region

#Region "Curve Fitting Code"

    ''' <summary>
    ''' Chooses the curve from the first checked option in the order linear, polynomial,
    ''' exponential, power, four-parameter logistic. With none checked the result is Nothing.
    ''' DependVector supplies the observations and IndVector the x values.
    ''' </summary>
    Private Function GetUnivariateModel(ByVal DependVector As Extreme.Mathematics.Vector, ByVal IndVector As Extreme.Mathematics.Vector) As UnivariateModel
        Try
            Dim returnValue As UnivariateModel = Nothing

            If radLinear.Checked = True Then
                Dim OLSRM As SimpleRegressionModel = New SimpleRegressionModel(DependVector, IndVector)
                OLSRM.Compute()
                returnValue = OLSRM

            ElseIf radPolynomial.Checked = True Then
                ' The degree is read from the text box on every call, so non-numeric text throws
                ' here and the method returns Nothing for that cell; CInt rounds, so "2.6" gives
                ' degree 3.
                Dim MPRM As PolynomialRegressionModel = New PolynomialRegressionModel(DependVector, IndVector, CInt(tbxDegrees.Text))
                MPRM.Compute()
                returnValue = MPRM

            ElseIf radExponential.Checked = True Then
                Dim NRM As NonlinearRegressionModel = New NonlinearRegressionModel(DependVector, IndVector)
                Dim Expo As ExponentialCurve = New ExponentialCurve
                NRM.Curve = Expo
                ' Options must be applied before Compute so that they govern this fit.
                SetNonLinearFitOptions(NRM)
                NRM.Compute()

                ' With convergence required, a fit that ends with any other optimizer status gives
                ' Nothing and becomes NoData; otherwise the model is returned whatever its status.
                If chkRequireConvergence.Checked = True Then
                    If NRM.Optimizer.Status = AlgorithmStatus.Converged Then
                        returnValue = NRM
                    Else
                        returnValue = Nothing
                    End If
                Else
                    returnValue = NRM
                End If

            ElseIf radPower.Checked = True Then
                Dim NRM As NonlinearRegressionModel = New NonlinearRegressionModel(DependVector, IndVector)
                ' The same option and convergence rules as the exponential branch apply to this
                ' curve.
                Dim PowerCurve As New FoxPowerLawCurve()
                NRM.Curve = PowerCurve
                SetNonLinearFitOptions(NRM)
                NRM.Compute()

                If chkRequireConvergence.Checked = True Then
                    If NRM.Optimizer.Status = AlgorithmStatus.Converged Then
                        returnValue = NRM
                    Else
                        returnValue = Nothing
                    End If
                Else
                    returnValue = NRM
                End If

            ElseIf radFourParmLogistic.Checked = True Then
                Dim NRM As NonlinearRegressionModel = New NonlinearRegressionModel(DependVector, IndVector)
                ' The same option and convergence rules as the other nonlinear branches apply
                ' here.
                Dim FourPLC As New FourParameterLogisticCurve
                NRM.Curve = FourPLC
                SetNonLinearFitOptions(NRM)
                NRM.Compute()

                If chkRequireConvergence.Checked = True Then
                    If NRM.Optimizer.Status = AlgorithmStatus.Converged Then
                        returnValue = NRM
                    Else
                        returnValue = Nothing
                    End If
                Else
                    returnValue = NRM
                End If
            End If

            Return returnValue
        Catch pEx As Exception
            LogError(pEx)
            Return Nothing
        End Try
    End Function

#End Region

#Region "Form Generic Code"

    ''' <summary>
    ''' Returns the literal text "Default" for empty, Nothing or non-numeric input, and otherwise
    ''' returns the numeric text, optionally rounded to an integer and made non-negative. Example:
    ''' "-3.7" with AsInteger and Positive gives "4". Text too large for Int32 overflows, is logged,
    ''' and also gives "Default".
    ''' </summary>
    Private Function GetNumericElseDefault(ByVal Val As String, Optional ByVal AsInteger As Boolean = False, Optional ByVal Positive As Boolean = False) As String
        Try
            If String.IsNullOrEmpty(Val) = True Then Val = "Default"

            ' "Default" itself passes through untouched, so callers can feed the result back in.
            If Val <> "Default" Then
                If Not IsNumeric(Val) Then
                    Val = "Default"
                Else
                    If AsInteger = True Then
                        If Positive = True Then
                            ' Conversion to Int32 rounds to nearest with halves to even, so "2.5"
                            ' becomes "2" and "-3.7" becomes -4 before Abs makes it "4".
                            Val = CType(Math.Abs(CType(Val, Int32)), String)
                        Else
                            Val = CType(CType(Val, Int32), String)
                        End If
                    End If

                    ' This also runs after the integer step, where the value is already
                    ' non-negative, so for example "4" stays "4".
                    If Positive = True Then
                        Val = CType(Math.Abs(CType(Val, Double)), String)
                    End If
                End If
            End If

            Return Val
        Catch pEx As Exception
            LogError(pEx)
            Return "Default"
        End Try
    End Function

    ''' <summary>
    ''' Fills the first slot while it is still empty, then appends by growing the array one element
    ''' at a time. m_BandNames must already hold at least one element, and in Visual Basic a Nothing
    ''' slot also compares equal to "".
    ''' </summary>
    Private Sub AddBandName(ByVal Name As String)
        Try
            If m_BandNames(0) = "" Then
                m_BandNames(0) = Name
            Else
                ' The upper bound becomes the old length, so 2 elements grow to 3 and the new name
                ' goes at index 2; each append copies the existing names.
                ReDim Preserve m_BandNames(m_BandNames.Length)
                m_BandNames(m_BandNames.Length - 1) = Name
            End If
        Catch pEx As Exception
            LogError(pEx)
        End Try
    End Sub

#End Region

#End Region

End Class
