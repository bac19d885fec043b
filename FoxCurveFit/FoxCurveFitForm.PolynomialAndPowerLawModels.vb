' Computes regression statistics pixel by pixel over a stack of raster bands and writes each
' requested statistic to its own output raster. A batch routine walks the form's checkboxes and
' the parameter and residual tables in a fixed order. It calls a per-raster routine once for each
' selected output, then advances the shared output counter and the progress bar. The per-raster
' routine steps through the input one pixel at a time, fits a model to that pixel's band values
' against a shared independent vector, and asks a value picker for the one statistic chosen by the
' analysis type and index. Power-law batches run the same checklist through a separate routine,
' and their value picker can discard fits whose optimizer did not converge.
Imports System.Drawing
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.ADF

Imports Extreme.Mathematics
Imports Extreme.Mathematics.Curves
Imports Extreme.Statistics
Imports Extreme.Statistics.Distributions

Partial Public Class FoxCurveFitForm
    Inherits System.Windows.Forms.Form

#Region "Polynomial Regression Processes"

    ''' <summary>
    ''' Runs one polynomial analysis per selected output, in a fixed order: whole-model statistics
    ''' from adjusted R² through p-value, then per-parameter outputs, then per-residual outputs,
    ''' then R², residual sum of squares and standard error. After each call
    ''' m_CurrentNumberOfOutputs goes up by one and the bar is set against m_TotalNumberOfOutputs,
    ''' so the total must count the same selections for the bar to reach its end. An exception
    ''' raised here is logged and ends the batch, skipping every later output.
    ''' </summary>
    Private Sub BatchRunPolynomialRegressionModelAnalyses(R As IRaster)
        Try
            Dim iPara As Integer = 0


            If chkAdjustedRSquared.Checked Then
                ' The index arguments are zero for whole-model statistics; only the parameter and
                ' residual outputs below use them.
                PolynomialRegressionModel(R, FoxCurveFitAnalysisType.Adjusted_R_Squared, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            If chkAIC.Checked Then
                PolynomialRegressionModel(R, FoxCurveFitAnalysisType.Akaike_Information_Criterion, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            If chkBayesianInformationCriterion.Checked Then
                PolynomialRegressionModel(R, FoxCurveFitAnalysisType.Bayesian_Information_Criterion, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            If chkCV.Checked Then
                PolynomialRegressionModel(R, FoxCurveFitAnalysisType.Coefficient_Of_Variation, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            If chkFStatistic.Checked Then
                PolynomialRegressionModel(R, FoxCurveFitAnalysisType.F_Statistic, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            If chkLogLiklihood.Checked Then
                PolynomialRegressionModel(R, FoxCurveFitAnalysisType.Log_likelihood, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            If chkPValue.Checked Then
                PolynomialRegressionModel(R, FoxCurveFitAnalysisType.P_Value, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            ' Each row of dtParameters stands for one model parameter, and its row position is
            ' passed as ParameterIndex, so row 0 reads Parameters(0), row 1 reads Parameters(1),
            ' and so on. A row with all four boxes set yields four rasters, written in the order
            ' value, p-value, standard error, t-statistic.
            If dtParameters.Rows.Count > 0 Then
                Dim P As System.Data.DataRow = Nothing
                For iPara = 0 To dtParameters.Rows.Count - 1
                    P = dtParameters.Rows(iPara)
                    ' The checkbox cell comes back as an Object and is converted to Boolean for
                    ' the test.
                    If P.Item(dcParmValue) Then
                        PolynomialRegressionModel(R, FoxCurveFitAnalysisType.Parameter_Value, iPara, 0, 0)
                        m_CurrentNumberOfOutputs += 1
                        Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
                    End If
                    If P.Item(dcParmPVal) Then
                        PolynomialRegressionModel(R, FoxCurveFitAnalysisType.Parameter_p_Value, iPara, 0, 0)
                        m_CurrentNumberOfOutputs += 1
                        Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
                    End If
                    If P.Item(dcParmSE) Then
                        PolynomialRegressionModel(R, FoxCurveFitAnalysisType.Parameter_standard_error, iPara, 0, 0)
                        m_CurrentNumberOfOutputs += 1
                        Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
                    End If
                    If P.Item(dcParmTStat) Then
                        PolynomialRegressionModel(R, FoxCurveFitAnalysisType.Parameter_t_statistic, iPara, 0, 0)
                        m_CurrentNumberOfOutputs += 1
                        Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
                    End If
                Next
            End If
            ' Each checked row of dtResiduals produces a raster of the residual at that row's
            ' position, passed as ResidualErrorIndex; checking only row 2, for example, writes
            ' each pixel's Residuals(2).
            If dtResiduals.Rows.Count > 0 Then
                Dim Res As System.Data.DataRow = Nothing
                For iRes = 0 To dtResiduals.Rows.Count - 1
                    Res = dtResiduals.Rows(iRes)
                    If Res.Item(dcResidualCheck) Then
                        PolynomialRegressionModel(R, FoxCurveFitAnalysisType.Residual_Error, 0, iRes, 0)
                        m_CurrentNumberOfOutputs += 1
                        Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
                    End If
                Next
            End If
            If chkRSquared.Checked Then
                PolynomialRegressionModel(R, FoxCurveFitAnalysisType.R_Squared, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            If chkResSumSquares.Checked Then
                PolynomialRegressionModel(R, FoxCurveFitAnalysisType.Residual_Sum_Of_Squares, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            If chkStandardError.Checked Then
                PolynomialRegressionModel(R, FoxCurveFitAnalysisType.Standard_Error, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Picks one statistic out of a fitted polynomial model. ParameterIndex is read only for the
    ''' four parameter cases, and ResidualErrorIndex only for Residual_Error; an analysis type with
    ''' no matching Case returns Nothing. Because this runs once per pixel, an exception such as an
    ''' index beyond the model's parameters or residuals is logged and Nothing is returned for that
    ''' pixel, and the raster keeps going.
    ''' </summary>
    Private Function GetPolynomialRegressionModelValue(ByVal PRM As Extreme.Statistics.PolynomialRegressionModel, AnalysisType As FoxCurveFitAnalysisType, ParameterIndex As Integer, ResidualErrorIndex As Integer, CIIndex As Integer) As Object
        Try
            Dim Res As Object = Nothing
            Select Case AnalysisType
                Case FoxCurveFitAnalysisType.Adjusted_R_Squared
                    Res = PRM.AdjustedRSquared
                Case FoxCurveFitAnalysisType.Akaike_Information_Criterion
                    Res = PRM.GetAkaikeInformationCriterion
                Case FoxCurveFitAnalysisType.Bayesian_Information_Criterion
                    Res = PRM.GetBayesianInformationCriterion
                Case FoxCurveFitAnalysisType.Coefficient_Of_Variation
                    Res = PRM.CoefficientOfVariation
                Case FoxCurveFitAnalysisType.F_Statistic
                    Res = PRM.FStatistic
                Case FoxCurveFitAnalysisType.Log_likelihood
                    Res = PRM.GetLogLikelihood
                ' Visual Basic names are case-insensitive, so this p_Value label matches the
                ' P_Value member passed in by the batch routines.
                Case FoxCurveFitAnalysisType.p_Value
                    Res = PRM.PValue
                Case FoxCurveFitAnalysisType.Parameter_p_Value
                    Res = PRM.Parameters(ParameterIndex).PValue
                Case FoxCurveFitAnalysisType.Parameter_standard_error
                    Res = PRM.Parameters(ParameterIndex).StandardError
                Case FoxCurveFitAnalysisType.Parameter_t_statistic
                    Res = PRM.Parameters(ParameterIndex).Statistic
                Case FoxCurveFitAnalysisType.Parameter_Value
                    Res = PRM.Parameters(ParameterIndex).Value
                Case FoxCurveFitAnalysisType.R_Squared
                    Res = PRM.RSquared
                Case FoxCurveFitAnalysisType.Standard_Error
                    Res = PRM.StandardError
                Case FoxCurveFitAnalysisType.Residual_Error
                    ' Residuals holds one entry per observation, that is, one per input band row,
                    ' so the index must be below dgvInputs.Rows.Count.
                    Res = PRM.Residuals.GetValue(ResidualErrorIndex)
                Case FoxCurveFitAnalysisType.Residual_Sum_Of_Squares
                    Res = PRM.ResidualSumOfSquares
            End Select
            Return Res
        Catch ex As Exception
            LogError(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Fills one output raster with one statistic; the output raster is looked up from the analysis
    ''' type and the indices. Each call refits every pixel, so a batch with n selected outputs fits
    ''' each pixel n times.
    ''' </summary>
    Private Sub PolynomialRegressionModel(InputRaster As ESRI.ArcGIS.DataSourcesRaster.IRaster2, AnalysisType As FoxCurveFitAnalysisType, ParameterIndex As Integer, ResidualErrorIndex As Integer, CIIndex As Integer)
        Try
            Dim pOutputRaster As ESRI.ArcGIS.DataSourcesRaster.IRaster2 = GetRasterByAnalysisType(AnalysisType, ParameterIndex, ResidualErrorIndex, CIIndex)
            Dim pOutputDataset As IDataset = pOutputRaster.RasterDataset
            AddMsg("Starting Analysis: " + pOutputDataset.BrowseName, True, True)
            Dim pRaster As IRasterBandCollection = InputRaster
            ' C and R are the column and row set by the cursor; B first names the band that seeds
            ' the cursor and is then reused as the loop counter over input bands.
            Dim C As Long = 0
            Dim R As Long = 0
            Dim B As Long = 0
            Dim YVct As Extreme.Mathematics.Vector = Nothing
            ' The independent vector is built once and shared by every pixel's fit; yData gets one
            ' slot per row of dgvInputs, and slot B is filled from band B.
            Dim XVct As Extreme.Mathematics.Vector = GetIndependentVector()
            Dim yData(dgvInputs.Rows.Count - 1) As Double
            Dim pPixelBlockCursor As ESRI.ArcGIS.DataSourcesRaster.IPixelBlockCursor = New ESRI.ArcGIS.DataSourcesRaster.PixelBlockCursorClass()
            Dim TestPixelValue As Object = Nothing
            Dim NextPixel As Boolean = False
            Dim PRM As Extreme.Statistics.PolynomialRegressionModel = Nothing
            Dim Val As Object = Nothing

            Dim pRawPixels As IRawPixels = pRaster.Item(B)
            ' A 1 by 1 block size makes each NextBlock call return a single pixel and write its
            ' column and row into C and R, so the loop visits the raster pixel by pixel. Only band
            ' 0 drives the cursor; the other bands are read at the same C and R.
            pPixelBlockCursor.InitByRawPixels(pRawPixels, 1, 1)
            Dim pPixelBlock As IPixelBlock3 = pPixelBlockCursor.NextBlock(C, R, 1, 1)
            Do Until pPixelBlock Is Nothing
                NextPixel = False
                ' Reads the pixel from each input band in turn; if any band gives Nothing, the
                ' remaining bands are not read and the pixel is flagged. With three input rows and
                ' Nothing from band 1, band 2 is skipped and the output gets m_NoData.
                For B = 0 To dgvInputs.Rows.Count - 1
                    TestPixelValue = InputRaster.GetPixelValue(B, C, R)
                    If TestPixelValue Is Nothing Then
                        NextPixel = True
                        Exit For
                    Else
                        ' CDbl throws on a value it cannot convert; that exception reaches the
                        ' outer Catch and stops the remaining pixels of this raster.
                        yData(B) = CDbl(TestPixelValue)
                    End If
                Next
                If NextPixel = False Then
                    YVct = Vector.Create(yData)
                    ' The pixel's band values and the shared independent vector go to
                    ' GetUnivariateModel, and the resulting model goes to the value picker, which
                    ' chooses the statistic.
                    PRM = GetUnivariateModel(YVct, XVct)
                    Val = GetPolynomialRegressionModelValue(PRM, AnalysisType, ParameterIndex, ResidualErrorIndex, CIIndex)
                    ' Val is Nothing when the value picker failed or had no case for the analysis
                    ' type.
                    WritePixel(pOutputRaster, C, R, Val, False)
                Else
                    WritePixel(pOutputRaster, C, R, m_NoData, False)
                End If
                ' A Nothing block after the last pixel ends the loop.
                pPixelBlock = pPixelBlockCursor.NextBlock(C, R, 1, 1)
                Call SetProgress(C, R)
            Loop
            AddMsg("Finished Analysis: " + pOutputDataset.BrowseName, True, True)
        Catch ex As Exception
            ' An exception anywhere stops this output raster only; the calling batch still
            ' increments its counter and moves on to the next output.
            LogError(ex)
        End Try
    End Sub

#End Region

#Region "Power Law Regression Processes"

    ''' <summary>
    ''' Same checklist and counting as the polynomial batch, but per-parameter outputs are written
    ''' in the order p-value, standard error, t-statistic, value. Coefficient_Of_Variation is still
    ''' requested when its box is checked, although the power-law value picker has no case for it.
    ''' </summary>
    Private Sub BatchRunPowerLawRegressionModelAnalyses(R As IRaster)
        Try
            Dim iPara As Integer = 0

            If chkAdjustedRSquared.Checked Then
                PowerLawRegressionModel(R, FoxCurveFitAnalysisType.Adjusted_R_Squared, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            If chkAIC.Checked Then
                PowerLawRegressionModel(R, FoxCurveFitAnalysisType.Akaike_Information_Criterion, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            If chkBayesianInformationCriterion.Checked Then
                PowerLawRegressionModel(R, FoxCurveFitAnalysisType.Bayesian_Information_Criterion, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            If chkCV.Checked Then
                PowerLawRegressionModel(R, FoxCurveFitAnalysisType.Coefficient_Of_Variation, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            If chkFStatistic.Checked Then
                PowerLawRegressionModel(R, FoxCurveFitAnalysisType.F_Statistic, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            If chkLogLiklihood.Checked Then
                PowerLawRegressionModel(R, FoxCurveFitAnalysisType.Log_likelihood, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            If chkPValue.Checked Then
                PowerLawRegressionModel(R, FoxCurveFitAnalysisType.P_Value, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            ' Each dtParameters row position again becomes ParameterIndex, as in the polynomial
            ' batch.
            Dim P As System.Data.DataRow = Nothing
            If dtParameters.Rows.Count > 0 Then
                For iPara = 0 To dtParameters.Rows.Count - 1
                    P = dtParameters.Rows(iPara)
                    If P.Item(dcParmPVal) Then
                        PowerLawRegressionModel(R, FoxCurveFitAnalysisType.Parameter_p_Value, iPara, 0, 0)
                        m_CurrentNumberOfOutputs += 1
                        Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
                    End If
                    If P.Item(dcParmSE) Then
                        PowerLawRegressionModel(R, FoxCurveFitAnalysisType.Parameter_standard_error, iPara, 0, 0)
                        m_CurrentNumberOfOutputs += 1
                        Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
                    End If
                    If P.Item(dcParmTStat) Then
                        PowerLawRegressionModel(R, FoxCurveFitAnalysisType.Parameter_t_statistic, iPara, 0, 0)
                        m_CurrentNumberOfOutputs += 1
                        Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
                    End If
                    If P.Item(dcParmValue) Then
                        PowerLawRegressionModel(R, FoxCurveFitAnalysisType.Parameter_Value, iPara, 0, 0)
                        m_CurrentNumberOfOutputs += 1
                        Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
                    End If
                Next
            End If
            If dtResiduals.Rows.Count > 0 Then
                Dim Res As System.Data.DataRow = Nothing
                For iRes = 0 To dtResiduals.Rows.Count - 1
                    Res = dtResiduals.Rows(iRes)
                    If Res.Item(dcResidualCheck) Then
                        PowerLawRegressionModel(R, FoxCurveFitAnalysisType.Residual_Error, 0, iRes, 0)
                        m_CurrentNumberOfOutputs += 1
                        Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
                    End If
                Next
            End If
            If chkRSquared.Checked Then
                PowerLawRegressionModel(R, FoxCurveFitAnalysisType.R_Squared, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            If chkResSumSquares.Checked Then
                PowerLawRegressionModel(R, FoxCurveFitAnalysisType.Residual_Sum_Of_Squares, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            If chkStandardError.Checked Then
                PowerLawRegressionModel(R, FoxCurveFitAnalysisType.Standard_Error, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                Call SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Picks one statistic from a fitted nonlinear model, with the same index rules as the
    ''' polynomial picker. It has no Coefficient_Of_Variation case, so that analysis type returns
    ''' Nothing. An exception, such as a parameter index beyond the model's parameter count, is
    ''' logged and Nothing is returned.
    ''' </summary>
    Private Function GetPowerLawRegressionModelValue(ByVal PLRM As NonlinearRegressionModel, AnalysisType As FoxCurveFitAnalysisType, ParameterIndex As Integer, ResidualErrorIndex As Integer, CIIndex As Integer) As Object
        Try
            Dim Res As Object = Nothing
            ' When convergence is required, any optimizer status other than Converged returns
            ' Nothing before any statistic is read. Both operands of And are evaluated, so Status is
            ' read even when the box is unchecked.
            If PLRM.Optimizer.Status <> AlgorithmStatus.Converged And chkRequireConvergence.Checked Then
                Return Res
            End If

            ' A model that passes the convergence test, or any model when the box is unchecked, is
            ' read here even if its optimizer stopped without converging.
            Select Case AnalysisType
                Case FoxCurveFitAnalysisType.Adjusted_R_Squared
                    Res = PLRM.AdjustedRSquared
                Case FoxCurveFitAnalysisType.Akaike_Information_Criterion
                    Res = PLRM.GetAkaikeInformationCriterion
                Case FoxCurveFitAnalysisType.Bayesian_Information_Criterion
                    Res = PLRM.GetBayesianInformationCriterion
                Case FoxCurveFitAnalysisType.F_Statistic
                    Res = PLRM.FStatistic
                Case FoxCurveFitAnalysisType.Log_likelihood
                    Res = PLRM.GetLogLikelihood
                Case FoxCurveFitAnalysisType.p_Value
                    Res = PLRM.PValue
                Case FoxCurveFitAnalysisType.Parameter_p_Value
                    Res = PLRM.Parameters(ParameterIndex).PValue
                Case FoxCurveFitAnalysisType.Parameter_standard_error
                    Res = PLRM.Parameters(ParameterIndex).StandardError
                Case FoxCurveFitAnalysisType.Parameter_t_statistic
                    Res = PLRM.Parameters(ParameterIndex).Statistic
                Case FoxCurveFitAnalysisType.Parameter_Value
                    Res = PLRM.Parameters(ParameterIndex).Value
                Case FoxCurveFitAnalysisType.R_Squared
                    Res = PLRM.RSquared
                Case FoxCurveFitAnalysisType.Standard_Error
                    Res = PLRM.StandardError
                Case FoxCurveFitAnalysisType.Residual_Error
                    ' Residuals has one entry per observation, so ResidualErrorIndex must be less
                    ' than the number of input band rows.
                    Res = PLRM.Residuals.GetValue(ResidualErrorIndex)
                Case FoxCurveFitAnalysisType.Residual_Sum_Of_Squares
                    Res = PLRM.ResidualSumOfSquares
            End Select
            Return Res
        Catch ex As Exception
            LogError(ex)
            Return Nothing
        End Try
    End Function

#End Region

End Class
