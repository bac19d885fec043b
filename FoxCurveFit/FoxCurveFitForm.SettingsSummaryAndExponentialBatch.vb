' Builds a colored, readable summary of the current curve-fit settings in a rich text box, and
' runs every selected exponential-regression output for one raster while advancing a progress bar.
' WriteSettingsSummary reads the raster input table, the function choice, the nonlinear
' optimization controls and the output controls, printing required values that are missing in dark
' red. It also refreshes m_TotalNumberOfOutputs from GetNumberOfOutputs, and that total is the
' denominator BatchRunExponentialRegressionModelAnalyses passes to SetPBValue. Each batch output
' is a separate ExponentialRegressionModel call followed by an increment of
' m_CurrentNumberOfOutputs. Both methods send any exception to LogError instead of raising it.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesRaster


Partial Public Class FoxCurveFitForm
    Inherits System.Windows.Forms.Form

#Region "Subs"
#Region "Settings Summary"
    ''' <summary>
    ''' Rebuilds the whole summary from the current control and table state, so it can be called
    ''' again after any setting changes; sections are written in a fixed order: inputs, function,
    ''' nonlinear optimization (only for nonlinear functions), then output.
    ''' </summary>
    Private Sub WriteSettingsSummary()
        Try
            ' Every later step appends text, so the box must be emptied first or a second call
            ' would duplicate the summary.
            tbxSettings.Clear()
            ' Stored at form level rather than kept local, because the batch run uses it to scale
            ' the progress bar.
            m_TotalNumberOfOutputs = GetNumberOfOutputs()
            Dim RequiredInputs As Integer = GetRequiredNumberOfInputs()
            Dim Indent As Integer = 5
            ' Length of the longest X value text, used below to pad each X entry so the (Y) column
            ' lines up across rows.
            Dim mLongestXValue As Long = GetLongestXValueLength()

            AppendRichText(tbxSettings, "Required settings that are missing a value, are printed in red." & vbNewLine & vbNewLine, 10, FontStyle.Bold, Color.DarkRed)

            'Write the inputs.
            AppendRichText(tbxSettings, "Inputs:" & vbNewLine, 10, FontStyle.Bold, Color.Black)
            ' Shared loop counter, reused by the parameter and output-product loops further down.
            Dim x As Long = 0
            If dtRasterInputs.Rows.Count > 0 Then
                AppendRichText(tbxSettings, Space(Indent) & "Number of inputs: " & dtRasterInputs.Rows.Count & vbNewLine, 10, FontStyle.Regular, Color.Black)
                For x = 0 To dtRasterInputs.Rows.Count - 1
                    Dim DispName As String = "(X): " & dtRasterInputs.Rows(x).Item(dcIndependentValue)
                    ' Padding equals the longest X length minus this row's X length plus fifteen
                    ' spaces; for example, with a longest X of 6 characters and a value "12.5" of
                    ' 4 characters, 2 + 15 = 17 spaces follow the X entry.
                    Dim VariableWidth As Long = (mLongestXValue - dtRasterInputs.Rows(x).Item(dcIndependentValue).ToString().Length) + (Indent * 3)
                    ' The literal text "Null" marks an input with no independent value; only the X
                    ' part is shown in red, and the raster name is always written in black.
                    If dtRasterInputs.Rows(x).Item(dcIndependentValue) = "Null" Then
                        AppendRichText(tbxSettings, Space(Indent) & DispName & Space(VariableWidth), 10, FontStyle.Regular, Color.DarkRed)
                    Else
                        AppendRichText(tbxSettings, Space(Indent) & DispName & Space(VariableWidth), 10, FontStyle.Regular, Color.Black)
                    End If
                    AppendRichText(tbxSettings, "(Y): " & dtRasterInputs.Rows(x).Item(dcRasterName) & vbNewLine, 10, FontStyle.Regular, Color.Black)
                Next

            Else
                ' An empty input table is itself a missing requirement, so the count of 0 is shown
                ' in red.
                AppendRichText(tbxSettings, Space(Indent) & "Number of inputs: " & dtRasterInputs.Rows.Count & vbNewLine, 10, FontStyle.Regular, Color.DarkRed)
            End If

            'Write the function
            AppendRichText(tbxSettings, vbNewLine & "Function:" & vbNewLine, 10, FontStyle.Bold, Color.Black)
            AppendRichText(tbxSettings, Space(Indent) & "Type: " & GetFunctionType() & vbNewLine, 10, FontStyle.Regular, Color.Black)
            ' The minimum is compared against the row count of the inputs grid, not of
            ' dtRasterInputs; it turns red when the grid has fewer rows than the chosen function
            ' needs.
            If RequiredInputs > dgvInputs.RowCount Then
                AppendRichText(tbxSettings, Space(Indent) & "Minimum number of inputs: " & RequiredInputs & vbNewLine, 10, FontStyle.Regular, Color.DarkRed)
            Else
                AppendRichText(tbxSettings, Space(Indent) & "Minimum number of inputs: " & RequiredInputs & vbNewLine, 10, FontStyle.Regular, Color.Black)
            End If


            ' Linear and polynomial fits need no iterative optimization, so bounds, iterations and
            ' tolerances are reported only for the other function types.
            If Not (radLinear.Checked Or radPolynomial.Checked) Then
                'Write the parameters
                AppendRichText(tbxSettings, vbNewLine & "Nonlinear Optimization:" & vbNewLine, 10, FontStyle.Bold, Color.Black)
                ' With custom constraints, only cells whose text is not "Default" are listed; a
                ' parameter whose three cells are all "Default" prints nothing.
                If HasCustomConstraints() Then
                    AppendRichText(tbxSettings, Space(Indent) & "Parameter constraints and initial values: custom" & vbNewLine, 10, FontStyle.Regular, Color.Black)
                    For x = 0 To dtFit.Rows.Count - 1
                        Dim aRow As DataRow = dtFit.Rows(x)
                        Dim Param As String = aRow.Item(dcFitName)
                        ' "Default" is the sentinel text meaning the optimizer's own value is
                        ' used.
                        If aRow.Item(dcFitLowerBound) <> "Default" Then
                            AppendRichText(tbxSettings, Space(Indent * 2) & "Parameter " & Param & " lower bounds: " & aRow.Item(dcFitLowerBound) & vbNewLine, 10, FontStyle.Regular, Color.Black)
                        End If
                        If aRow.Item(dcFitUpperBound) <> "Default" Then
                            AppendRichText(tbxSettings, Space(Indent * 2) & "Parameter " & Param & " upper bounds: " & aRow.Item(dcFitUpperBound) & vbNewLine, 10, FontStyle.Regular, Color.Black)
                        End If
                        If aRow.Item(dcFitInitialValue) <> "Default" Then
                            AppendRichText(tbxSettings, Space(Indent * 2) & "Parameter " & Param & " initial value: " & aRow.Item(dcFitInitialValue) & vbNewLine, 10, FontStyle.Regular, Color.Black)
                        End If
                    Next
                Else
                    AppendRichText(tbxSettings, Space(Indent) & "Parameter constraints and initial values: default" & vbNewLine, 10, FontStyle.Regular, Color.Black)
                End If

                'Write the iterations
                If Not (tbxIterationsMin.Text = "Default" And tbxIterationsMax.Text = "Default") Then
                    ' Reached when at least one of the two iteration boxes holds something other
                    ' than "Default"; each custom box is then listed on its own.
                    AppendRichText(tbxSettings, Space(Indent) & "Iterations: custom" & vbNewLine, 10, FontStyle.Regular, Color.Black)
                    If tbxIterationsMin.Text <> "Default" Then
                        AppendRichText(tbxSettings, Space(Indent * 2) & "Iteration min: " & tbxIterationsMin.Text & vbNewLine, 10, FontStyle.Regular, Color.Black)
                    End If
                    If tbxIterationsMax.Text <> "Default" Then
                        AppendRichText(tbxSettings, Space(Indent * 2) & "Iteration max: " & tbxIterationsMax.Text & vbNewLine, 10, FontStyle.Regular, Color.Black)
                    End If
                Else
                    AppendRichText(tbxSettings, Space(Indent) & "Iterations: default" & vbNewLine, 10, FontStyle.Regular, Color.Black)
                End If

                'Tolerances and convergence criteria
                If Not (tbxAbsTolerance.Text = "Default" And tbxRelTolerance.Text = "Default" And cboConvergenceCriteria.SelectedIndex = 0 And Not chkRequireConvergence.Checked) Then
                    ' Reached when any of four settings is custom: a tolerance box not reading
                    ' "Default", a convergence criterion other than the first list entry, or
                    ' convergence marked as required.
                    AppendRichText(tbxSettings, Space(Indent) & "Tolerances and convergence criteria: custom" & vbNewLine, 10, FontStyle.Regular, Color.Black)
                    If tbxAbsTolerance.Text <> "Default" Then
                        AppendRichText(tbxSettings, Space(Indent * 2) & "Absolute tolerance: " & tbxAbsTolerance.Text & vbNewLine, 10, FontStyle.Regular, Color.Black)
                    End If
                    If tbxRelTolerance.Text <> "Default" Then
                        AppendRichText(tbxSettings, Space(Indent * 2) & "Relative tolerance: " & tbxRelTolerance.Text & vbNewLine, 10, FontStyle.Regular, Color.Black)
                    End If
                    If cboConvergenceCriteria.SelectedIndex <> 0 Then
                        ' The combo box text is lowercased to match the sentence style of the
                        ' other summary lines.
                        AppendRichText(tbxSettings, Space(Indent * 2) & "Convergence criteria: " & cboConvergenceCriteria.Text.ToLower() & vbNewLine, 10, FontStyle.Regular, Color.Black)
                    End If
                    If chkRequireConvergence.Checked Then
                        AppendRichText(tbxSettings, Space(Indent * 2) & "Convergence required: true" & vbNewLine, 10, FontStyle.Regular, Color.Black)
                    End If
                Else
                    AppendRichText(tbxSettings, Space(Indent) & "Tolerances and convergence criteria: default" & vbNewLine, 10, FontStyle.Regular, Color.Black)
                End If
            End If

            'Get the output settings.
            AppendRichText(tbxSettings, vbNewLine & "Output:" & vbNewLine, 10, FontStyle.Bold, Color.Black)
            ' A blank or whitespace-only directory counts as missing and is printed as NULL in
            ' red.
            If tbxDir.Text.Trim() = "" Then
                AppendRichText(tbxSettings, Space(Indent) & "Directory: NULL" & vbNewLine, 10, FontStyle.Regular, Color.DarkRed)
            Else
                AppendRichText(tbxSettings, Space(Indent) & "Directory: " & tbxDir.Text & vbNewLine, 10, FontStyle.Regular, Color.Black)
            End If
            ' Precision is a two-way choice, so any state other than single is reported as double.
            If radSingle.Checked Then
                AppendRichText(tbxSettings, Space(Indent) & "Output product precision: single" & vbNewLine, 10, FontStyle.Regular, Color.Black)
            Else
                AppendRichText(tbxSettings, Space(Indent) & "Output product precision: double" & vbNewLine, 10, FontStyle.Regular, Color.Black)
            End If
            ' The no-data text is printed as entered, with no check or highlighting.
            AppendRichText(tbxSettings, Space(Indent) & "No data value: " & tbxNoData.Text & vbNewLine, 10, FontStyle.Regular, Color.Black)
            ' A total of zero or less means nothing would be produced, so it is flagged in red.
            If m_TotalNumberOfOutputs <= 0 Then
                AppendRichText(tbxSettings, Space(Indent) & "Number of selected output products: 0" & vbNewLine, 10, FontStyle.Regular, Color.DarkRed)
            Else
                AppendRichText(tbxSettings, Space(Indent) & "Number of selected output products: " & m_TotalNumberOfOutputs & vbNewLine, 10, FontStyle.Regular, Color.Black)
            End If
            ' The names come from GetOutputProductNames, separately from the count above, and the
            ' list is skipped when it is empty.
            Dim mOutputs As List(Of String) = GetOutputProductNames()
            If mOutputs.Count > 0 Then
                AppendRichText(tbxSettings, Space(Indent) & "Selected output products: " & vbNewLine, 10, FontStyle.Regular, Color.Black)
                For x = 0 To mOutputs.Count - 1
                    AppendRichText(tbxSettings, Space(Indent * 2) & mOutputs(x) & vbNewLine, 10, FontStyle.Regular, Color.Black)
                Next
            End If

            'Scroll to Top
            tbxSettings.SelectionStart = 0
            ' The caret is moved to position 0 before scrolling, so the view opens at the top
            ' instead of at the last appended line.
            tbxSettings.ScrollToCaret()
        Catch ex As Exception
            ' Any failure leaves the summary partly written; the error is logged and not raised to
            ' the caller.
            LogError(ex)
        End Try
    End Sub
#End Region
#Region "Batch Run Analyses"
    ''' <summary>
    ''' Produces each checked output for raster R with its own ExponentialRegressionModel call. The
    ''' three trailing integers are a parameter row index, a residual row index and a third value
    ''' that is 0 in every call here. Outputs run in a fixed order: the fit statistics, then
    ''' parameters, residuals, R-squared, residual sum of squares and standard error.
    ''' </summary>
    Private Sub BatchRunExponentialRegressionModelAnalyses(ByVal R As IRaster)
        Try
            Dim x As Integer = 0
            If chkAdjustedRSquared.Checked Then
                ' Overall fit statistics are not tied to a parameter or residual, so both indexes
                ' are 0.
                ExponentialRegressionModel(R, FoxCurveFitAnalysisType.Adjusted_R_Squared, 0, 0, 0)
                ' One increment per output produced, so the bar reaches m_TotalNumberOfOutputs
                ' only if that total counts the same checked items.
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            If chkAIC.Checked Then
                ExponentialRegressionModel(R, FoxCurveFitAnalysisType.Akaike_Information_Criterion, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            If chkBayesianInformationCriterion.Checked Then
                ExponentialRegressionModel(R, FoxCurveFitAnalysisType.Bayesian_Information_Criterion, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            If chkCV.Checked Then
                ExponentialRegressionModel(R, FoxCurveFitAnalysisType.Coefficient_Of_Variation, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            If chkFStatistic.Checked Then
                ExponentialRegressionModel(R, FoxCurveFitAnalysisType.F_Statistic, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            If chkLogLiklihood.Checked Then
                ExponentialRegressionModel(R, FoxCurveFitAnalysisType.Log_likelihood, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            If chkPValue.Checked Then
                ExponentialRegressionModel(R, FoxCurveFitAnalysisType.P_Value, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            If dtParameters.Rows.Count > 0 Then
                Dim aRow As DataRow = Nothing
                ' Each parameter row holds four check columns; every checked one is a separate
                ' output for the parameter at index x.
                For x = 0 To dtParameters.Rows.Count - 1
                    aRow = dtParameters.Rows(x)
                    ' The cell is used directly as the If condition, so each check column is
                    ' expected to hold a value that converts to Boolean.
                    If aRow.Item(dcParmValue) Then
                        ' The parameter index goes in the first integer slot, and the residual
                        ' slot stays 0.
                        ExponentialRegressionModel(R, FoxCurveFitAnalysisType.Parameter_Value, x, 0, 0)
                        m_CurrentNumberOfOutputs += 1
                        SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
                    End If
                    If aRow.Item(dcParmPVal) Then
                        ExponentialRegressionModel(R, FoxCurveFitAnalysisType.Parameter_p_Value, x, 0, 0)
                        m_CurrentNumberOfOutputs += 1
                        SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
                    End If
                    If aRow.Item(dcParmSE) Then
                        ExponentialRegressionModel(R, FoxCurveFitAnalysisType.Parameter_standard_error, x, 0, 0)
                        m_CurrentNumberOfOutputs += 1
                        SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
                    End If
                    If aRow.Item(dcParmTStat) Then
                        ExponentialRegressionModel(R, FoxCurveFitAnalysisType.Parameter_t_statistic, x, 0, 0)
                        m_CurrentNumberOfOutputs += 1
                        SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
                    End If
                Next
            End If
            If dtResiduals.Rows.Count > 0 Then
                Dim aRow As DataRow = Nothing
                ' Each checked residual row is one output; its index x goes in the second integer
                ' slot.
                For x = 0 To dtResiduals.Rows.Count - 1
                    aRow = dtResiduals.Rows(x)
                    If aRow.Item(dcResidualCheck) Then
                        ExponentialRegressionModel(R, FoxCurveFitAnalysisType.Residual_Error, 0, x, 0)
                        m_CurrentNumberOfOutputs += 1
                        SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
                    End If
                Next
            End If
            ' R-squared is produced after the parameter and residual outputs, even though its
            ' check box sits with the other fit statistics.
            If chkRSquared.Checked Then
                ExponentialRegressionModel(R, FoxCurveFitAnalysisType.R_Squared, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            If chkResSumSquares.Checked Then
                ExponentialRegressionModel(R, FoxCurveFitAnalysisType.Residual_Sum_Of_Squares, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
            If chkStandardError.Checked Then
                ExponentialRegressionModel(R, FoxCurveFitAnalysisType.Standard_Error, 0, 0, 0)
                m_CurrentNumberOfOutputs += 1
                SetPBValue(PBAnalysis, m_CurrentNumberOfOutputs, m_TotalNumberOfOutputs)
            End If
        Catch ex As Exception
            ' An exception in any call ends the batch for this raster, so later checked outputs
            ' are not produced and the progress bar is not advanced for them.
            LogError(ex)
        End Try
    End Sub
#End Region
#End Region
End Class
