' Handles the curve-fit form's control events and keeps its grids and settings consistent with
' each other. The constructor captures the ArcMap application, its focused map and a FoxTOCLayers
' helper. Load then checks for a Spatial Analyst license, clears m_Loading, fills cboRaster and
' builds the parameter grids. Choosing a model through a radio button or the degree box rebuilds
' dtParameters and dtFit through AddParametersToDGV and switches the nonlinear-only groups on or
' off. Edits to bounds, starting values and iteration counts pass through GetNumericElseDefault
' and CheckFitParameters so that each minimum stays at or below its maximum, and EnableOK decides
' whether OK is available on the settings tab.
Imports System.Runtime.InteropServices

Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports Extreme
Imports Extreme.Numerics

Partial Public Class FoxCurveFitForm
    Inherits System.Windows.Forms.Form


#Region "Form Control Events"

#Region "ArcMap Control Events"

    Private Sub dgvFit_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvFit.CellValueChanged
        Try
            ' Header cells report an index of -1, so edits outside the data rows and columns are
            ' ignored.
            If e.RowIndex > -1 And e.ColumnIndex > -1 Then
                Dim DGVValue As Object = dgvFit.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
                ' A cleared cell goes back to the "Default" marker. Writing that value raises this
                ' event again, and the next check ends that second pass at once.
                If IsDBNull(DGVValue) Then
                    dgvFit.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = "Default"
                    Exit Sub
                End If
                If DGVValue = "Default" Then Exit Sub

                ' Anything else is normalised by GetNumericElseDefault before the row's bounds and
                ' starting value are reconciled by CheckFitParameters.
                dgvFit.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = GetNumericElseDefault(DGVValue, False, False)
                CheckFitParameters()
            End If
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Private Sub dgvInputs_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvInputs.CellEndEdit
        Try
            Dim DGVValue As Object = dgvInputs.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
            ' Input cells must hold numbers; any other entry is overwritten and the message box
            ' tells the user why.
            If Not IsNumeric(DGVValue) Then
                dgvInputs.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = vbNull
                tbxMsg.Text = "Invalid value."
            End If
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Private Sub dgvInputs_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvInputs.LostFocus
        Try
            ' Leaving the grid drops its row highlight, so no stale selection remains when focus
            ' returns.
            DGVRemoveRowSelection(dgvInputs)
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Private Sub dgvInputs_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles dgvInputs.RowsAdded
        Try
            ' The residual table mirrors dgvInputs one row per input, so it is rebuilt whenever
            ' that grid grows or shrinks.
            AddResidualsToDGV()
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Private Sub dgvInputs_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles dgvInputs.RowsRemoved
        Try
            AddResidualsToDGV()
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Private Sub FoxCurveFitForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' The form cannot work without a checked-out Spatial Analyst license, so it hides
            ' itself, pumps pending messages so the hide is painted, warns the user and closes.
            Dim pStatus = GetSpatialAnalystLicense()
            If pStatus <> esriLicenseStatus.esriLicenseCheckedOut Then
                Me.Hide()
                Application.DoEvents()
                MsgBox("A Spatial Analyst license is not available", vbOKOnly)
                Me.Close()
            End If

            ' AddParametersToDGV and AddResidualsToDGV do nothing while m_Loading is True, so it
            ' is cleared before the grids are filled below.
            m_Loading = False

            m_TOC.PopulateComboWithLayers(cboRaster)

            AddParametersToDGV()

            cboConvergenceCriteria.SelectedIndex = 0
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Public Sub New(ByVal theApplication As IApplication)
        Try
            InitializeComponent()
            m_ArcMap = theApplication
            m_MapDocument = CType(m_ArcMap.Document, IMxDocument)
            m_Map = m_MapDocument.FocusMap
            ' The FoxTOCLayers helper is built from the map document here, and Load later uses it
            ' to list layers in cboRaster.
            m_TOC = New FoxTOCLayers(m_MapDocument, False, False, False, False, True)
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Private Sub TC_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TC.SelectedIndexChanged
        Try
            ' The settings tab is the only tab where OK can be enabled.
            If TC.SelectedTab Is pgSettings Then
                Call EnableOK()
            Else
                btnOK.Enabled = False
            End If
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Private Sub TC_Selecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles TC.Selecting
        Try
            ' Tab changes are refused while m_Running is set, which keeps the user on the current
            ' page during a run.
            If m_Running Then e.Cancel = True
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Private Sub tbxAbsTolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxAbsTolerance.KeyPress
        Try
            ' Pressing Enter moves focus to the minimum-iterations box instead of inserting a
            ' character.
            If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Enter) Then
                tbxIterationsMin.Focus()
            End If
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Private Sub tbxAbsTolerance_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxAbsTolerance.Leave
        Try
            ' Leaving the box normalises its text through GetNumericElseDefault.
            tbxAbsTolerance.Text = GetNumericElseDefault(tbxAbsTolerance.Text, False, True)
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Private Sub tbxDegrees_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxDegrees.Enter
        Try
            ' Entering the degree box only makes sense for a polynomial, so that model is selected
            ' automatically.
            radPolynomial.Checked = True
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Private Sub tbxDegrees_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxDegrees.LostFocus
        Try
            ' A blank degree box falls back to 2, the lowest degree the TextChanged handler
            ' accepts.
            If tbxDegrees.Text = "" Then tbxDegrees.Text = 2
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Private Sub tbxDegrees_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxDegrees.TextChanged
        Try

            ' If the last typed character is not a digit, or is "." or "-", every occurrence of
            ' that character is removed. For example, "-3-" ends in "-", so both dashes go and "3"
            ' remains, while "4." becomes "4". An empty box makes Substring throw; the catch logs
            ' it, and LostFocus later restores 2.
            If Not IsNumeric(tbxDegrees.Text.Substring(tbxDegrees.Text.Length - 1)) Or tbxDegrees.Text.Substring(tbxDegrees.Text.Length - 1) = "." Or tbxDegrees.Text.Substring(tbxDegrees.Text.Length - 1) = "-" Then
                tbxDegrees.Text = tbxDegrees.Text.Replace(tbxDegrees.Text.Substring(tbxDegrees.Text.Length - 1), "")
            End If

            Dim Degrees = CLng(tbxDegrees.Text)
            ' Degrees below 2 are raised to 2, so typing "1" turns into "2".
            If Degrees < 2 Then tbxDegrees.Text = 2

            ' Rewriting Text moves the caret, so it is put back at the end before the parameter
            ' rows are rebuilt for the new degree.
            tbxDegrees.SelectionStart = tbxDegrees.Text.Length
            AddParametersToDGV()
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Private Sub tbxDegrees_Validated(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If CDbl(tbxDegrees.Text) < 0 Then tbxDegrees.Text = 0
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Private Sub tbxIterationsMin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxIterationsMin.KeyPress
        Try
            If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Enter) Then
                tbxIterationsMax.Focus()
            End If
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Private Sub tbxIterationsMin_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxIterationsMin.Leave
        Try
            tbxIterationsMin.Text = GetNumericElseDefault(tbxIterationsMin.Text, True, True)
            ' After normalisation, a numeric count below 1 is raised to 1. CheckFitParameters then
            ' swaps the minimum and maximum iterations if they are out of order.
            If IsNumeric(tbxIterationsMin.Text) Then If CInt(tbxIterationsMin.Text) < 1 Then tbxIterationsMin.Text = 1
            CheckFitParameters()
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Private Sub tbxIterationsMax_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxIterationsMax.KeyPress
        Try
            ' Enter returns focus to the minimum-iterations box.
            If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Enter) Then
                tbxIterationsMin.Focus()
            End If
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Private Sub tbxIterationsMax_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxIterationsMax.Leave
        Try
            tbxIterationsMax.Text = GetNumericElseDefault(tbxIterationsMax.Text, True, True)
            ' Applies the same lower limit of 1 and the same ordering check as the minimum box.
            If IsNumeric(tbxIterationsMax.Text) Then If CInt(tbxIterationsMax.Text) < 1 Then tbxIterationsMax.Text = 1
            CheckFitParameters()
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Private Sub tbxNoData_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxNoData.Leave
        Try

            ' The value is first stored as a Double and then clamped to roughly the Single range.
            ' For example, "5E+40" becomes 3.4E+38 in both the box and m_NoData.
            If IsNumeric(tbxNoData.Text) Then
                ' A value beyond the Single range is clamped below.
                m_NoData = CDbl(tbxNoData.Text)
                Dim MinValue As Single = Single.Parse("-3.4E+38", Globalization.CultureInfo.InvariantCulture)
                Dim MaxValue As Single = Single.Parse("3.4E+38", Globalization.CultureInfo.InvariantCulture)
                If m_NoData > MaxValue Then
                    tbxNoData.Text = MaxValue
                    m_NoData = MaxValue
                End If
                If m_NoData < MinValue Then
                    tbxNoData.Text = MinValue
                    m_NoData = MinValue
                End If
            Else
                ' Non-numeric text, and any failure in the catch below, resets both the box and
                ' m_NoData to -999999999.
                tbxNoData.Text = -999999999
                m_NoData = -999999999
            End If

        Catch ex As Exception
            LogError(ex)
            tbxNoData.Text = -999999999
            m_NoData = -999999999
        End Try
    End Sub

    Private Sub tbxRelTolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxRelTolerance.KeyPress
        Try
            If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Enter) Then
                tbxIterationsMin.Focus()
            End If
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Private Sub tbxRelTolerance_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxRelTolerance.Leave
        Try
            tbxRelTolerance.Text = GetNumericElseDefault(tbxRelTolerance.Text, False, True)
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

#End Region

#Region "RadioButton Events"

    Private Sub radExponential_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radExponential.CheckedChanged
        Try
            ' CheckedChanged fires both for the button being cleared and for the one being set.
            ' Acting only when Checked is True means each model change rebuilds the grids once.
            If radExponential.Checked = True Then
                Call EnableLinearNonlinearControls()
                Call AddParametersToDGV()
            End If
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Private Sub radFourParmLogistic_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radFourParmLogistic.CheckedChanged
        Try
            If radFourParmLogistic.Checked = True Then
                Call EnableLinearNonlinearControls()
                Call AddParametersToDGV()
            End If
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Private Sub radLinear_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radLinear.CheckedChanged
        Try
            If radLinear.Checked = True Then
                Call EnableLinearNonlinearControls()
                Call AddParametersToDGV()
            End If
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Private Sub radPolynomial_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radPolynomial.CheckedChanged
        Try
            If radPolynomial.Checked = True Then
                Call AddParametersToDGV()
                Call EnableLinearNonlinearControls()
            End If
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Private Sub radPower_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radPower.CheckedChanged
        Try
            If radPower.Checked = True Then
                Call AddParametersToDGV()
                Call EnableLinearNonlinearControls()
            End If
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

#End Region

#End Region

#Region "Sub"


    ''' <summary>
    ''' Rebuilds both the parameter-output table and the fit-settings table for the selected model.
    ''' </summary>
    Private Sub AddParametersToDGV()
        Try
            If m_Loading = False Then
                ' GetNumberOfParameters gives the row count. Each parameter gets one dtParameters
                ' row whose value, standard error, p-value and t-statistic cells hold False until
                ' results are written.
                Dim ParameterCount As Integer = GetNumberOfParameters()

                dtParameters.Rows.Clear()
                dtFit.Rows.Clear()

                Dim ParameterNumber As Integer = 0
                For ParameterNumber = 0 To ParameterCount - 1

                    Dim parmRow As DataRow = dtParameters.NewRow()
                    parmRow(dcParmName) = GetParameterName(ParameterNumber)
                    parmRow(dcParmValue) = False
                    parmRow(dcParmSE) = False
                    parmRow(dcParmPVal) = False
                    parmRow(dcParmTStat) = False
                    dtParameters.Rows.Add(parmRow)

                    ' Only nonlinear models (neither linear nor polynomial) receive a dtFit row
                    ' with lower bound, upper bound and initial value set to "Default". Linear and
                    ' polynomial fits therefore leave dgvFit empty.
                    If radLinear.Checked = False And radPolynomial.Checked = False Then

                        Dim dtFitRow As DataRow = dtFit.NewRow()
                        dtFitRow(dcFitName) = parmRow(dcParmName)
                        dtFitRow(dcFitLowerBound) = "Default"
                        dtFitRow(dcFitUpperBound) = "Default"
                        dtFitRow(dcFitInitialValue) = "Default"
                        dtFit.Rows.Add(dtFitRow)

                    End If

                Next

                ' Both grids are sorted by parameter name after filling, so rows appear in name
                ' order rather than insertion order.
                dgvParameters.Sort(colParmName, System.ComponentModel.ListSortDirection.Ascending)

                If radLinear.Checked = False And radPolynomial.Checked = False Then dgvFit.Sort(colFitName, System.ComponentModel.ListSortDirection.Ascending)
            End If

        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates one residual row per dgvInputs row, unchecked and labelled "Data Point 1", "Data
    ''' Point 2" and so on. For example, three input rows give "Data Point 1" to "Data Point 3".
    ''' </summary>
    Private Sub AddResidualsToDGV()
        Try
            If m_Loading = False Then
                Dim DGVRowCount As Integer = dgvInputs.Rows.Count
                dtResiduals.Rows.Clear()

                Dim i As Integer = 0
                For i = 0 To DGVRowCount - 1
                    Dim dtResidualsRow As DataRow = dtResiduals.NewRow()
                    dtResidualsRow(dcResidualCheck) = False
                    dtResidualsRow(dcResidualName) = "Data Point " & (i + 1)
                    dtResiduals.Rows.Add(dtResidualsRow)
                Next
            End If

        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' With Append, the text is added on a new line; without it, it replaces the box.
    ''' </summary>
    Private Sub AddMsg(ByVal Str As String, Optional ByVal Append As Boolean = True, Optional ByVal WriteToFile As Boolean = True)
        Try
            If Append = True Then
                tbxMsg.Text &= vbCrLf & Str
            Else
                tbxMsg.Text = Str
            End If
            ' Moving the caret to the end and scrolling keeps the newest line visible. Refresh
            ' repaints at once, so messages show even while a long task holds the UI thread.
            tbxMsg.SelectionStart = tbxMsg.Text.Length
            tbxMsg.ScrollToCaret()
            tbxMsg.Refresh()

            ' By default each message is also passed to WriteMessage.
            If WriteToFile = True Then Call WriteMessage(Str)

        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a dtRasterInputs row holding, in column order, the combo item at Index, the text "Null"
    ''' and the index itself, then clears any row highlight in dgvInputs.
    ''' </summary>
    Private Sub AddRaster(ByVal Index As Long)
        Try
            Dim RasterArray(2) As Object
            RasterArray(0) = cboRaster.Items(Index)
            RasterArray(1) = "Null"
            RasterArray(2) = Index
            dtRasterInputs.Rows.Add(RasterArray)

            DGVRemoveRowSelection(dgvInputs)

        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The selection is put at the end before the font and colour are set, so only the appended
    ''' text takes the new formatting. The caret is then moved past it so later typing does not
    ''' inherit that style.
    ''' </summary>
    Private Sub AppendRichText(ByRef RTBX As System.Windows.Forms.RichTextBox, ByVal AppendedText As String, ByVal AppendedFontSize As Single, ByVal AppendedFontStyle As System.Drawing.FontStyle, ByVal AppendedFontColor As System.Drawing.Color)
        Try
            'Set Append at new line at the end of text
            RTBX.SelectionStart = RTBX.TextLength
            'Set FontSize and style
            RTBX.SelectionFont = New Font(RTBX.Font.FontFamily, AppendedFontSize, AppendedFontStyle)
            'Set Color
            RTBX.SelectionColor = AppendedFontColor
            'Add text to richTextBox control
            RTBX.AppendText(AppendedText)
            'Reset  starting Point
            RTBX.SelectionStart = RTBX.TextLength
            RTBX.SelectionLength = 0
            RTBX.ScrollToCaret()
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Pumps the message queue at most once per m_DoEventsIntervalInSecounds, measured from
    ''' m_LastDoEvents. For example, with an interval of 5 and the last pump 6 seconds ago, DoEvents
    ''' runs and the timestamp resets; at 4 seconds nothing happens.
    ''' </summary>
    Private Sub AvoidDisconnectErrors()
        Try
            Dim seconds As Long = DateDiff(DateInterval.Second, m_LastDoEvents, Now)
            If seconds > m_DoEventsIntervalInSecounds Then
                Application.DoEvents()
                m_LastDoEvents = Now
            End If
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Private Sub CheckFitParameters()
        Try
            Dim i As Integer = 0
            Dim ParmMinimum As Object = Nothing
            Dim ParmMaximum As Object = Nothing
            Dim ParmStartingValue As Object = Nothing
            ' Rows are checked only when dgvFit has two or more rows. "Default" cells are not
            ' numeric, so any comparison involving them is skipped.
            If dgvFit.Rows.Count - 1 > 0 Then
                For i = 0 To dgvFit.Rows.Count - 1
                    ParmMinimum = dgvFit.Rows(i).Cells(colFitLowerBound.Index).Value
                    ParmMaximum = dgvFit.Rows(i).Cells(colFitUpperBound.Index).Value
                    ParmStartingValue = dgvFit.Rows(i).Cells(colFitInitialValue.Index).Value
                    If IsNumeric(ParmMinimum) And IsNumeric(ParmMaximum) Then
                        ' A reversed pair is swapped, and the local copies are reloaded so the
                        ' clamps below use the corrected bounds.
                        If CDbl(ParmMinimum) > CDbl(ParmMaximum) Then
                            dgvFit.Rows(i).Cells(colFitLowerBound.Index).Value = ParmMaximum
                            dgvFit.Rows(i).Cells(colFitUpperBound.Index).Value = ParmMinimum
                            ParmMinimum = dgvFit.Rows(i).Cells(colFitLowerBound.Index).Value
                            ParmMaximum = dgvFit.Rows(i).Cells(colFitUpperBound.Index).Value
                        End If
                    End If

                    ' The starting value is then clamped into the bounds. For example, lower 10,
                    ' upper 2 and initial 15 become lower 2 and upper 10; 15 is not below 2 but is
                    ' above 10, so the initial value becomes 10.
                    If IsNumeric(ParmMinimum) And IsNumeric(ParmStartingValue) Then
                        If CDbl(ParmStartingValue) < CDbl(ParmMinimum) Then
                            dgvFit.Rows(i).Cells(colFitInitialValue.Index).Value = ParmMinimum
                        End If
                    End If

                    If IsNumeric(ParmMaximum) And IsNumeric(ParmStartingValue) Then
                        If CDbl(ParmStartingValue) > CDbl(ParmMaximum) Then
                            dgvFit.Rows(i).Cells(colFitInitialValue.Index).Value = ParmMaximum
                        End If
                    End If
                Next
            End If

            ' The same ordering rule applies to the iteration counts: a minimum of 50 and a
            ' maximum of 20 are swapped to 20 and 50.
            ParmMinimum = tbxIterationsMin.Text
            ParmMaximum = tbxIterationsMax.Text
            If IsNumeric(ParmMinimum) And IsNumeric(ParmMaximum) Then
                If CDbl(ParmMinimum) > CDbl(ParmMaximum) Then
                    tbxIterationsMin.Text = ParmMaximum
                    tbxIterationsMax.Text = ParmMinimum
                End If
            End If


        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

#Region "dgv"
    ''' <summary>
    ''' Unselects each selected row, leaving the grid with no highlighted rows.
    ''' </summary>
    Private Sub DGVRemoveRowSelection(ByRef DGV As DataGridView)
        Try
            Dim Row As DataGridViewRow = Nothing
            For Each Row In DGV.SelectedRows
                Row.Selected = False
            Next

        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub
#End Region

    Private Sub EnableLinearNonlinearControls()
        Try
            ' Linear and polynomial fits need no iteration, tolerance or parameter-bound settings,
            ' so those groups are disabled and dgvFit's headers are hidden for them.
            gbxIterations.Enabled = Not (radLinear.Checked = True Or radPolynomial.Checked = True)
            gbxTolerance.Enabled = Not (radLinear.Checked = True Or radPolynomial.Checked = True)
            gbxParameters.Enabled = Not (radLinear.Checked = True Or radPolynomial.Checked = True)
            dgvFit.ColumnHeadersVisible = Not (radLinear.Checked = True Or radPolynomial.Checked = True)
            ' chkCV is always cleared on a model change, and it can only be checked again when
            ' neither the four-parameter logistic nor the power model is selected.
            chkCV.Checked = False
            chkCV.Enabled = radFourParmLogistic.Checked = False And radPower.Checked = False
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    Private Sub EnableOK()
        Try
            ' The settings summary is rewritten on each call, whatever the outcome.
            Dim NoRastersWithoutValue = GetNumberOfRastersWithoutValue()
            Dim TotalNumberOfInputDimensions As Integer = GetRequiredNumberOfInputs()

            WriteSettingsSummary()
            ' OK is enabled only when no raster lacks a value, an output directory is given,
            ' dgvInputs has at least as many rows as GetRequiredNumberOfInputs requires, at least
            ' one output is requested, and the settings tab is showing.
            If NoRastersWithoutValue = 0 And tbxDir.Text <> "" And dgvInputs.RowCount >= TotalNumberOfInputDimensions And m_TotalNumberOfOutputs > 0 And TC.SelectedTab Is pgSettings Then
                btnOK.Enabled = True
            Else
                btnOK.Enabled = False
            End If
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

#End Region

End Class
