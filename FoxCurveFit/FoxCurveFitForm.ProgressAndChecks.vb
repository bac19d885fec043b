Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesRaster

Partial Public Class FoxCurveFitForm
    Inherits System.Windows.Forms.Form

    'Formats percent value so you can not return more than 100 and less than zero
    Private Function FormattPBValue(ByVal Count As Long, ByVal Total As Long) As Long

        Try

            'Format the value
            Dim PBValue As Integer = 0
            If Total = 0 Then Return 0
            ' Long / Long yields a Double. Assigning it to an Integer rounds it, so 1 of 3 gives
            ' 33. The Total = 0 check above prevents an infinite value that would overflow that
            ' conversion.
            PBValue = (Count / Total) * 100

            'Make sure you are not returning less than zero or more than 100
            If PBValue > 100 Then
                Return 100
            ElseIf PBValue < 0 Then
                Return 0
            Else
                Return PBValue
            End If

        Catch ex As Exception
            LogError(ex)
            Return 0
        End Try

    End Function

    'Gets a string of the selected function type from the Settings tab
    Private Function GetFunctionType() As String

        Try

            ' The checks run in order and the last checked button wins. No checked button gives an
            ' empty string.
            Dim FunctionType As String = ""
            If radLinear.Checked Then FunctionType = radLinear.Text.ToLower

            If radPolynomial.Checked Then
                Dim Suffix As String = tbxDegrees.Text
                ' Only "2" and "3" get special suffixes. For example, "4" gives "4th degree
                ' polynomial".
                Select Case tbxDegrees.Text
                    Case "2" : Suffix += "nd"
                    Case "3" : Suffix += "rd"
                    Case Else : Suffix += "th"
                End Select
                FunctionType = Suffix & " degree polynomial"
            End If

            If radExponential.Checked Then FunctionType = radExponential.Text.ToLower
            If radPower.Checked Then FunctionType = radPower.Text.ToLower
            If radFourParmLogistic.Checked Then FunctionType = radFourParmLogistic.Text.ToLower
            Return FunctionType

        Catch ex As Exception
            LogError(ex)
            Return ""
        End Try

    End Function

    'Returns the number of characters in the longest X-value
    Private Function GetLongestXValueLength() As Long

        Try

            Dim MaxLength As Long = 0
            Dim Index As Long = 0
            Dim R As DataRow = Nothing

            If dtRasterInputs.Rows.Count > 0 Then
                For Index = 0 To dtRasterInputs.Rows.Count - 1
                    R = dtRasterInputs.Rows(Index)
                    ' A null cell converts to an empty string, which has length 0. An empty table
                    ' returns 0.
                    MaxLength = Math.Max(R(dcIndependentValue).ToString.Length, MaxLength)
                Next
            End If

            Return MaxLength

        Catch ex As Exception
            LogError(ex)
            Return 0
        End Try

    End Function

    'Tests if you have any rasters added that does not have a number for the independent value
    'Returns -1 if error, else number of incomplete rasters
    Private Function GetNumberOfRastersWithoutValue() As Integer

        Try

            Dim Row As DataRow = Nothing
            Dim Count As Integer = 0
            For Each Row In dtRasterInputs.Rows
                ' Detached rows are no longer in the table and are not counted.
                If Row.RowState <> DataRowState.Detached Then
                    ' The column is looked up by name here, while dcIndependentValue is used
                    ' elsewhere. IsNumeric is false for an empty or null cell.
                    If Not IsNumeric(Row.Item("Independent Value")) Then
                        ' Only the name of the last raster without a value is kept.
                        m_RasterWithOutIndependentVariableValue = CStr(Row.Item("RasterName"))
                        Count += 1
                    End If
                End If
            Next

            ' A result of -1 means an error, so callers must tell it apart from a count of 0.
            Return Count

        Catch ex As Exception
            LogError(ex)
            Return -1
        End Try

    End Function

    'Returns percent complete value for the analysis part (completed outputs plus rows of the current output)
    Private Function GetPBAnalysisValue(ByVal Row As Long, ByVal TotalRows As Long) As Integer

        Try

            ' Each output gets an equal share of 100 percent. Example: 4 outputs with 1 completed,
            ' at row 50 of 200, gives 25 + 25 * 0.25 = 31.25, shown as 31. If
            ' m_TotalNumberOfOutputs is 0 the share is infinite, CInt overflows, and the catch
            ' returns 0.
            Dim AnalysisPercent As Double = 100 / m_TotalNumberOfOutputs
            Dim CompletedOutputPercent As Double = AnalysisPercent * m_CurrentNumberOfOutputs
            Dim CurrentOutputPercent As Double = 0
            ' Row 0 adds nothing for the current output. This also keeps TotalRows out of the
            ' division until a row has been processed.
            If Row > 0 Then CurrentOutputPercent = AnalysisPercent * (Row / TotalRows)
            ' CInt rounds half to even, so 2.5 becomes 2 and 3.5 becomes 4.
            Dim PBAnalysisValue As Integer = CInt(CompletedOutputPercent + CurrentOutputPercent)

            'Make sure value is between 0 and 100
            If PBAnalysisValue > 100 Then
                PBAnalysisValue = 100
            ElseIf PBAnalysisValue < 0 Then
                PBAnalysisValue = 0
            End If

            Return PBAnalysisValue

        Catch ex As Exception
            LogError(ex)
            Return 0
        End Try

    End Function

    'Returns the required number of inputs based on the function selected
    Private Function GetRequiredNumberOfInputs() As Object

        Try

            ' This is Nothing if no function button is checked or an error was logged. Callers
            ' must test for Nothing before using it as a number.
            Dim NumberOfInputs As Object = Nothing
            If radLinear.Checked Then NumberOfInputs = 2
            ' A degree of 3 needs 4 inputs. Non-integer text makes CInt throw, and the function
            ' then returns Nothing.
            If radPolynomial.Checked Then NumberOfInputs = CInt(tbxDegrees.Text) + 1
            If radExponential.Checked Then NumberOfInputs = 3
            If radPower.Checked Then NumberOfInputs = 3
            If radFourParmLogistic.Checked Then NumberOfInputs = 5
            Return NumberOfInputs

        Catch ex As Exception
            LogError(ex)
            Return Nothing
        End Try

    End Function

    'Gets a Spatial Analyst license
    Public Function GetSpatialAnalystLicense() As esriLicenseStatus

        Try

            Dim ProductCode As esriLicenseProductCode = esriLicenseProductCode.esriLicenseProductCodeAdvanced
            Dim licenseInitializer As IAoInitialize = New AoInitialize()
            Dim licenseStatus As esriLicenseStatus = esriLicenseStatus.esriLicenseUnavailable
            ' Each step runs only if the previous one succeeded. The returned status is from the
            ' last step reached. Initialize has to come before CheckOutExtension.
            licenseStatus = licenseInitializer.IsProductCodeAvailable(ProductCode)
            If licenseStatus = esriLicenseStatus.esriLicenseAvailable Then
                licenseStatus = licenseInitializer.IsExtensionCodeAvailable(ProductCode, esriLicenseExtensionCode.esriLicenseExtensionCodeSpatialAnalyst)
                If licenseStatus = esriLicenseStatus.esriLicenseAvailable Then
                    licenseStatus = licenseInitializer.Initialize(ProductCode)
                    ' When the extension checks out, the result is esriLicenseCheckedOut, not
                    ' esriLicenseAvailable.
                    If licenseStatus = esriLicenseStatus.esriLicenseCheckedOut Then licenseStatus = licenseInitializer.CheckOutExtension(esriLicenseExtensionCode.esriLicenseExtensionCodeSpatialAnalyst)
                End If
            End If
            Return licenseStatus

        Catch ex As Exception
            LogError(ex)
            Return esriLicenseStatus.esriLicenseFailure
        End Try

    End Function

    'Returns true of any of the rows has custom initial/lower/upperbounds values
    Private Function HasCustomConstraints() As Boolean
        Try

            Dim CustomConstraints As Boolean = False
            Dim DR As DataRow = Nothing
            For Each DR In dtFit.Rows
                ' And evaluates all three comparisons. The loop keeps going after a match, so the
                ' result is True if any row has any non-"Default" value. An empty table gives
                ' False.
                If Not (DR.Item(dcFitLowerBound) = "Default" And DR.Item(dcFitUpperBound) = "Default" And DR.Item(dcFitInitialValue) = "Default") Then
                    CustomConstraints = True
                End If
            Next

            Return CustomConstraints

        Catch ex As Exception
            LogError(ex)
            Return False
        End Try

    End Function

    'Returns true of any of the rows has custom initial value
    Private Function HasInitialGuess() As Boolean
        Try

            Dim InitialGuess As Boolean = False
            Dim DR As DataRow = Nothing
            For Each DR In dtFit.Rows
                ' Any row whose initial value is not "Default" makes this True.
                If Not (DR.Item(dcFitInitialValue) = "Default") Then
                    InitialGuess = True
                End If
            Next

            Return InitialGuess

        Catch ex As Exception
            LogError(ex)
            Return False
        End Try

    End Function

    'Returns true of any of the rows has custom lowerbounds values
    Private Function HasCustomLowerbounds() As Boolean
        Try

            Dim CustomLowerbounds As Boolean = False
            Dim DR As DataRow = Nothing
            For Each DR In dtFit.Rows
                If Not (DR.Item(dcFitLowerBound) = "Default") Then
                    CustomLowerbounds = True
                End If
            Next

            Return CustomLowerbounds

        Catch ex As Exception
            LogError(ex)
            Return False
        End Try

    End Function

    'Returns true of any of the rows has custom upperbounds values
    Private Function HasCustomUpperbounds() As Boolean
        Try

            Dim CustomUpperbounds As Boolean = False
            Dim DR As DataRow = Nothing
            For Each DR In dtFit.Rows
                If Not (DR.Item(dcFitUpperBound) = "Default") Then
                    CustomUpperbounds = True
                End If
            Next

            Return CustomUpperbounds

        Catch ex As Exception
            LogError(ex)
            Return False
        End Try

    End Function

    'Returns true of the raster is already added
    Private Function IsRasterAlreadyAdded(ByVal Index As Long) As Boolean

        Try

            Dim R As DataRow = Nothing
            Dim Found As Boolean = False
            For Each R In dtRasterInputs.Rows
                If R(dcCboIndex) = Index Then
                    Found = True
                    Exit For
                End If
            Next

            Return Found

        Catch ex As Exception
            LogError(ex)
            Return False
        End Try

    End Function

    'Formattes the progressbar value so you don't get errors
    Private Sub SetPBValue(ByRef PB As ProgressBar, ByVal Count As Long, ByVal Total As Long)

        Try

            Dim PBValue As Integer = 0
            If Total = 0 Then
                ' A zero total sets the bar to 0 rather than dividing by zero.
                PB.Value = PBValue
            Else

                'Format the value
                PBValue = (Count / Total) * 100

                'Sett the value in the progressbar
                If PBValue > 100 Then
                    PB.Value = 100
                ElseIf PBValue < 0 Then
                    PB.Value = 0
                Else
                    PB.Value = PBValue
                End If

            End If

        Catch ex As Exception
            LogError(ex)
        End Try

    End Sub

    'Sets the progress in the progress tab. Indicates how many rows and columns is processed
    Private Sub SetProgress(ByVal theColumn As Long, ByVal theRow As Long)

        Try

            'Set the current column progress
            SetPBValue(PBColumn, theColumn, m_CompositeRasterProps.Width)
            ' This reads the bar after SetPBValue has clamped it, so the label always shows 0-100.
            lblSettingsProgressColumn.Text = PBColumn.Value & "%"
            ' Refresh repaints the label immediately instead of waiting for the message loop.
            lblSettingsProgressColumn.Refresh()

            'Prevent disconnect error
            AvoidDisconnectErrors()

            'Set the others only at the end of each row because it affects the speed
            If theColumn = m_CompositeRasterProps.Width - 1 Then

                'Set PB progress values
                SetPBValue(PBRow, theRow, m_CompositeRasterProps.Height)
                ' The analysis percent is already on a 0-100 scale, so a total of 100 makes
                ' SetPBValue pass it through unchanged.
                SetPBValue(PBAnalysis, GetPBAnalysisValue(theRow, m_CompositeRasterProps.Height), 100)

                'Display PB progress values
                lblSettingsProgressRow.Text = PBRow.Value & "%"
                lblSettingsProgressRow.Refresh()
                lblSettingsProgressAnalysis.Text = PBAnalysis.Value & "%"
                lblSettingsProgressAnalysis.Refresh()

            End If

        Catch ex As Exception
            LogError(ex)
        End Try

    End Sub

    'Toggles all checkboxes to the passed value
    Private Sub ToggleCheckboxes(ByVal Value As Boolean)

        Try

            Dim C As Control = Nothing
            Dim CB As CheckBox = Nothing
            Dim DGV As DataGridView = Nothing

            For Each C In panOutputs.Controls

                'Handle checkbox
                If TypeOf C Is CheckBox And C.Enabled Then
                    CB = DirectCast(C, CheckBox)
                    CB.Checked = Value
                Else

                    'Handle datagridview
                    If TypeOf C Is DataGridView And C.Enabled Then

                        'Interate through all rows and columns and set the checkboxes
                        DGV = DirectCast(C, DataGridView)
                        If DGV.RowCount > 0 And DGV.ColumnCount > 0 Then
                            Dim ColumnIndex As Integer = 0
                            Dim DR As DataGridViewRow = Nothing
                            For ColumnIndex = 0 To DGV.ColumnCount - 1
                                ' Only checkbox columns are set. The value is written to every row
                                ' of those columns.
                                If TypeOf DGV.Columns(ColumnIndex) Is DataGridViewCheckBoxColumn Then
                                    For Each DR In DGV.Rows
                                        DR.Cells(ColumnIndex).Value = Value
                                    Next
                                End If
                            Next
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            LogError(ex)
        End Try

    End Sub

End Class
