' Event handlers for the curve-fitting form's buttons and statistic checkboxes, with each
' handler's work wrapped in a Try block whose Catch passes the exception to LogError so that it
' does not escape the handler. Raster buttons work by combobox index: IsRasterAlreadyAdded is
' checked before AddRaster so an index already in the input list is skipped. Browse shows the
' folder dialog and hands off to UniqueFolder, and OK delegates all processing to OK(). Each
' statistic checkbox calls ToggleCheckboxes with its own new state, but only while Ctrl is held,
' so a plain click changes just that box.
Imports System.Xml.Serialization

Imports System.Runtime.InteropServices
Imports System.Math
Imports System.IO
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry


Partial Public Class FoxCurveFitForm
    Inherits System.Windows.Forms.Form

    Private Sub btnAddAllRasters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAllRasters.Click
        ' Loops to Add All Rasters in Combobox
        Try

            ' The loop variable is an Int64 index into cboRaster.Items; with an empty combobox the
            ' range 0 to -1 is empty and nothing is added.
            Dim i As Int64 = 0

            For i = 0 To cboRaster.Items.Count - 1

                ' Checking each index first lets the button be pressed repeatedly: only rasters
                ' not yet added are passed to AddRaster.
                If IsRasterAlreadyAdded(i) = False Then

                    AddRaster(i)

                End If

            Next

        Catch ex As Exception

            LogError(ex)

        End Try

    End Sub

    Private Sub btnAddRaster_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddRaster.Click
        ' Adds Raster to Input DataTable and DataGridView
        Try

            ' The message box is emptied and its colour reset to black so a message or colour left
            ' by an earlier action does not carry over to this add.
            tbxMsg.Clear()
            tbxMsg.ForeColor = Color.Black

            ' Nothing is attempted when the combobox holds no rasters.
            If cboRaster.Items.Count > 0 Then

                If IsRasterAlreadyAdded(cboRaster.SelectedIndex) = False Then

                    AddRaster(cboRaster.SelectedIndex)

                End If

            End If

        Catch ex As Exception

            LogError(ex)

        End Try

    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        ' Browse Button to Select Directory to Retrieve Grid Files and Store Results
        Try

            Dim result As DialogResult

            ' The directory text is cleared before the dialog opens, so after a cancel it stays
            ' empty rather than showing the previous folder.
            tbxDir.Text = ""

            result = FBD.ShowDialog

            If result = DialogResult.OK Then

                ' UniqueFolder runs only after the dialog returns OK.
                UniqueFolder()

            Else

                Return

            End If

        Catch ex As Exception

            LogError(ex)

        End Try


    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' OK Button to Process Curve Fitting and Generate Outputs

        Try

            ' All curve fitting and output generation happens inside OK(); any exception it throws
            ' is caught below and logged.
            OK()


        Catch ex As Exception

            LogError(ex)

        End Try


    End Sub

    Private Sub chkAdjustedRSquared_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAdjustedRSquared.CheckedChanged

        Try
            ' ModifierKeys must equal Keys.Control exactly, so Ctrl alone triggers the group
            ' toggle while Ctrl+Shift or no modifier leaves the other boxes untouched.
            If Control.ModifierKeys = Keys.Control Then

                ' The box's state after the click is passed on, so Ctrl-checking it gives the
                ' group that same checked state and Ctrl-unchecking gives it the unchecked state.
                ToggleCheckboxes(chkAdjustedRSquared.Checked)

            End If

        Catch ex As Exception
            LogError(ex)

        End Try


    End Sub

    Private Sub chkAIC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAIC.CheckedChanged

        Try
            ' This and the following statistic handlers follow the same Ctrl rule, each passing
            ' its own Checked value.
            If Control.ModifierKeys = Keys.Control Then

                ToggleCheckboxes(chkAIC.Checked)

            End If

        Catch ex As Exception
            LogError(ex)

        End Try

    End Sub

    Private Sub chkBayesianInformationCriterion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBayesianInformationCriterion.CheckedChanged

        Try
            If Control.ModifierKeys = Keys.Control Then

                ToggleCheckboxes(chkBayesianInformationCriterion.Checked)

            End If

        Catch ex As Exception
            LogError(ex)

        End Try

    End Sub

    Private Sub chkCV_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCV.CheckedChanged

        Try
            If Control.ModifierKeys = Keys.Control Then

                ToggleCheckboxes(chkCV.Checked)

            End If

        Catch ex As Exception
            LogError(ex)

        End Try


    End Sub

    Private Sub chkFStatistic_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFStatistic.CheckedChanged

        Try
            If Control.ModifierKeys = Keys.Control Then

                ToggleCheckboxes(chkFStatistic.Checked)

            End If

        Catch ex As Exception
            LogError(ex)

        End Try

    End Sub

    Private Sub chkLogLiklihood_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLogLiklihood.CheckedChanged

        Try
            If Control.ModifierKeys = Keys.Control Then

                ToggleCheckboxes(chkLogLiklihood.Checked)

            End If

        Catch ex As Exception
            LogError(ex)

        End Try


    End Sub

    Private Sub chkPValue_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPValue.CheckedChanged

        Try
            If Control.ModifierKeys = Keys.Control Then

                ToggleCheckboxes(chkPValue.Checked)

            End If

        Catch ex As Exception
            LogError(ex)

        End Try


    End Sub

    Private Sub chkResSumSquares_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkResSumSquares.CheckedChanged


        Try
            If Control.ModifierKeys = Keys.Control Then

                ToggleCheckboxes(chkResSumSquares.Checked)

            End If

        Catch ex As Exception
            LogError(ex)

        End Try


    End Sub

    Private Sub chkRSquared_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRSquared.CheckedChanged

        Try
            If Control.ModifierKeys = Keys.Control Then

                ToggleCheckboxes(chkRSquared.Checked)

            End If

        Catch ex As Exception
            LogError(ex)

        End Try


    End Sub

    Private Sub chkStandardError_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStandardError.CheckedChanged

        Try
            ' As with the other statistic boxes, a click without Ctrl changes only this checkbox.
            If Control.ModifierKeys = Keys.Control Then

                ToggleCheckboxes(chkStandardError.Checked)

            End If

        Catch ex As Exception
            LogError(ex)

        End Try

    End Sub


End Class
