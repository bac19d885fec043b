Imports ESRI.ArcGIS.esriSystem

''' <summary>The form's tabs, driven behind the licence check as the form's handlers join them.</summary>
Public Class FormTabTests

    ''' <summary>
    ''' The status asserted here is the one the licence stub gives for every request, so no other
    ''' result is possible in these tests.
    ''' </summary>
    <Fact>
    Public Sub LicenceCheckRefuses()
        Using R As New Rig
            Assert.Equal(esriLicenseStatus.esriLicenseUnavailable, R.Form.GetSpatialAnalystLicense())
        End Using
    End Sub

    ' ---- Input tab ----

    <Fact>
    Public Sub RasterLayersOfTheMapAreListedWithThoseInGroupLayers()
        Using R As New Rig
            Dim Cbo = R.Ctl(Of ComboBox)("cboRaster")
            ' The layers come as one flat list in map order, with nested layers listed among the
            ' others, and the first one is selected at once.
            Assert.Equal("in1.asc,in2.asc,in3.asc,in4.asc,in5.asc,in6.asc", String.Join(",", Cbo.Items.Cast(Of Object)))
            Assert.Equal(0, Cbo.SelectedIndex)
        End Using
    End Sub

    <Fact>
    Public Sub AddRasterAddsTheSelectedLayerOnce()
        Using R As New Rig
            ' Index 3 is the fourth entry, in4.asc, so its row should carry that name and the
            ' position 3.
            R.Ctl(Of ComboBox)("cboRaster").SelectedIndex = 3
            R.Handle("btnAddRaster_Click")
            ' The second click must not add a duplicate row for a layer already listed.
            R.Handle("btnAddRaster_Click")
            Dim Rows = R.Table("dtRasterInputs").Rows
            Assert.Equal(1, Rows.Count)
            ' The row holds the layer name, its X value ("Null" until one is given) and the
            ' layer's position in the combo box.
            Assert.Equal({"in4.asc", "Null", "3"}, Rows(0).ItemArray.Select(Function(v) CStr(v)).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub AddAllAddsEachLayerOnceWithOneResidualRowEach()
        Using R As New Rig
            R.Ctl(Of ComboBox)("cboRaster").SelectedIndex = 3
            ' One layer is already listed before AddAll, so AddAll must skip it, and the second
            ' AddAll must add nothing.
            R.Handle("btnAddRaster_Click")
            R.AddAll()
            R.AddAll()
            Dim Rows = R.Table("dtRasterInputs").Rows.Cast(Of DataRow)
            Assert.Equal(6, Rows.Count())
            ' The third column keeps each layer's combo position, so six layers give exactly 0 to
            ' 5 in any order.
            Assert.Equal({0, 1, 2, 3, 4, 5}, Rows.Select(Function(dr) CInt(dr(2))).OrderBy(Function(i) i).ToArray())
            ' Name and position agree: position 3 gives "in" & (3 + 1) & ".asc", which is in4.asc.
            Assert.All(Rows, Sub(dr) Assert.Equal("in" & (CInt(dr(2)) + 1) & ".asc", CStr(dr(0))))
            ' The grid shows six rows for six table rows, with no extra blank row.
            Assert.Equal(6, R.Ctl(Of DataGridView)("dgvInputs").Rows.Count)
            ' Each input gets one residual row, numbered from 1 in order.
            Assert.Equal("Data Point 1,Data Point 2,Data Point 3,Data Point 4,Data Point 5,Data Point 6",
                         String.Join(",", R.Table("dtResiduals").Rows.Cast(Of DataRow).Select(Function(dr) CStr(dr(1)))))
        End Using
    End Sub

    <Fact>
    Public Sub NonNumericXValueIsRejected()
        Using R = New Rig().Ready()
            Dim Dgv = R.Ctl(Of DataGridView)("dgvInputs")
            Dim Col = R.Ctl(Of DataGridViewColumn)("colInputXValue").Index
            ' Row 1 is the second input; the value is set in code, and then the end-edit handler
            ' is run for that cell with the same column and row that a real edit would give.
            Dgv.Rows(1).Cells(Col).Value = "two"
            R.Call("dgvInputs_CellEndEdit", Dgv, New DataGridViewCellEventArgs(Col, 1))
            Assert.Equal("Invalid value.", R.Ctl(Of TextBox)("tbxMsg").Text)
            Dim X = R.Table("dtRasterInputs").Rows(1)("Independent Value")
            ' The rejected value becomes the "Null" that marks an input without X.
            Assert.Equal("Null", X)
            ' After the tab is shown again, the input that lost its X keeps OK disabled.
            R.ShowTab()
            Assert.False(R.OkEnabled)
        End Using
    End Sub

    ' ---- Function tab ----

    <Theory>
    <InlineData("Linear", "a,b", 0, True)>
    <InlineData("Polynomial", "a0,a1,a2", 0, True)>
    <InlineData("Exponential", "a,b", 2, True)>
    <InlineData("Power", "a,b", 2, False)>
    <InlineData("FourParmLogistic", "a,b,c,d", 4, False)>
    Public Sub EachModelRebuildsTheParameterRows(ByVal Model As String, ByVal Parameters As String, ByVal BoundRows As Integer, ByVal CVAllowed As Boolean)
        ' Each case gives the model, its parameter names, how many bound rows the fit table should
        ' hold (0 for models fitted without bounds) and whether CV may be chosen.
        Using R As New Rig
            ' Start from another model with every parameter output chosen and CV checked.
            R.Model(If(Model = "Polynomial", "Exponential", "Polynomial"))
            ' Every output cell of every parameter is set, so the test can check that the model
            ' change clears all of them.
            For Each Row As DataRow In R.Table("dtParameters").Rows
                Row("colParmValue") = True
            Next
            R.Ctl(Of CheckBox)("chkCV").Checked = True
            R.Model(Model)
            ' The parameter table is rebuilt for the new model rather than carried over; for Power
            ' the Polynomial rows a0, a1, a2 become a, b.
            Assert.Equal(Parameters, R.Names("dtParameters"))
            ' Each parameter row has four output flags after its name, and all of them start
            ' unchecked.
            Assert.All(R.Table("dtParameters").Rows.Cast(Of DataRow), Sub(row) Assert.Equal({False, False, False, False}, row.ItemArray.Skip(1).Cast(Of Boolean)))
            ' Linear and Polynomial leave the fit table empty; the other models get one row per
            ' parameter, in the same order.
            Assert.Equal(If(BoundRows = 0, "", Parameters), R.Names("dtFit"))
            ' The lower bound, upper bound and start value of each new fit row all begin as
            ' "Default".
            Assert.All(R.Table("dtFit").Rows.Cast(Of DataRow), Sub(row) Assert.Equal({"Default", "Default", "Default"}, row.ItemArray.Skip(1).Cast(Of String)))
            ' The bounds and iteration boxes can be used only when the model has fit rows.
            Assert.Equal(BoundRows > 0, R.Ctl(Of GroupBox)("gbxParameters").Enabled)
            Assert.Equal(BoundRows > 0, R.Ctl(Of GroupBox)("gbxIterations").Enabled)
            ' CV is unchecked after every model change, even where the new model allows it.
            Assert.False(R.Ctl(Of CheckBox)("chkCV").Checked)
            Assert.Equal(CVAllowed, R.Ctl(Of CheckBox)("chkCV").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub PolynomialDegreeBelowTwoGoesBackToTwo()
        Using R As New Rig
            ' Degree n gives the n + 1 parameters a0 to an; here degree 4 gives five of them.
            R.Model("Polynomial")
            Dim Degrees = R.Ctl(Of TextBox)("tbxDegrees")
            Degrees.Text = "4"
            Assert.Equal("a0,a1,a2,a3,a4", R.Names("dtParameters"))
            ' A degree below 2 is raised to 2 in the box itself, and the rows follow it.
            Degrees.Text = "1"
            Assert.Equal("2", Degrees.Text)
            Assert.Equal("a0,a1,a2", R.Names("dtParameters"))
            ' Trailing text is dropped, so "3x" is kept as 3 and gives four parameters.
            Degrees.Text = "3x"
            Assert.Equal("3", Degrees.Text)
            Assert.Equal("a0,a1,a2,a3", R.Names("dtParameters"))
        End Using
    End Sub

    ' ---- Nonlinear Optimization tab ----

    <Fact>
    Public Sub BoundsAreSwappedAndTheStartValueClamped()
        Using R As New Rig
            R.Model("Exponential")
            ' Row 1 of the fit grid is parameter b; its columns are name, lower bound, upper bound
            ' and start value.
            Dim Fit = R.Ctl(Of DataGridView)("dgvFit")
            ' SetCell writes one cell of row b and then runs the value-changed handler for that
            ' cell.
            Dim SetCell = Sub(Col As Integer, Value As Object)
                              Fit.Rows(1).Cells(Col).Value = Value
                              R.Call("dgvFit_CellValueChanged", Fit, New DataGridViewCellEventArgs(Col, 1))
                          End Sub
            Dim Cells = Function() String.Join(" ", Enumerable.Range(0, 4).Select(Function(c) CStr(Fit.Rows(1).Cells(c).Value)))
            ' A lower bound above the upper one is swapped, so 5 and 1 become 1 and 5.
            SetCell(1, "5")
            SetCell(2, "1")
            Assert.Equal("b 1 5 Default", Cells())
            ' A start value outside the bounds is clamped: 7 becomes the upper bound 5, and -3
            ' becomes the lower bound 1.
            SetCell(3, "7")
            Assert.Equal("b 1 5 5", Cells())
            SetCell(3, "-3")
            Assert.Equal("b 1 5 1", Cells())
            ' A non-numeric or empty bound goes back to "Default", but the start value that was
            ' already clamped stays 1.
            SetCell(2, "many")
            SetCell(1, DBNull.Value)
            Assert.Equal("b Default Default 1", Cells())
            ' The edits to row b leave row a unchanged.
            Assert.Equal("a Default Default Default", String.Join(" ", Enumerable.Range(0, 4).Select(Function(c) CStr(Fit.Rows(0).Cells(c).Value))))
        End Using
    End Sub

    <Fact>
    Public Sub IterationLimitsAreWholePositiveAndInOrder()
        Using R As New Rig
            R.Model("Power")
            Dim Min = R.Ctl(Of TextBox)("tbxIterationsMin")
            Dim Max = R.Ctl(Of TextBox)("tbxIterationsMax")
            ' Each pair is the text typed into the minimum box and the text that should remain
            ' after leaving it: 0 becomes 1, -3.6 becomes 4, and non-numeric or empty text becomes
            ' "Default".
            For Each Pair In {({"0", "1"}), ({"-3.6", "4"}), ({"lots", "Default"}), ({"", "Default"})}
                Min.Text = Pair(0)
                R.Handle("tbxIterationsMin_Leave")
                Assert.Equal(Pair(1), Min.Text)
            Next
            ' Leaving the maximum box with a maximum below the minimum swaps the two values, so 50
            ' and 10 become 10 and 50.
            Min.Text = "50"
            Max.Text = "10"
            R.Handle("tbxIterationsMax_Leave")
            Assert.Equal({"10", "50"}, {Min.Text, Max.Text})
            Dim Tolerance = R.Ctl(Of TextBox)("tbxAbsTolerance")
            ' A negative tolerance keeps its size but loses its sign.
            Tolerance.Text = "-0.001"
            R.Handle("tbxAbsTolerance_Leave")
            Assert.Equal("0.001", Tolerance.Text)
        End Using
    End Sub

    ' ---- Output tab ----

    <Fact>
    Public Sub CtrlClickTogglesEveryOutput()
        Using R = New Rig().Ready("Power")
            ' Checks counts every checked box in the outputs panel, every checked flag in the
            ' parameter table and every checked residual row.
            Dim Boxes = R.Ctl(Of Panel)("panOutputs").Controls.OfType(Of CheckBox)().ToList()
            Dim Checks = Function() Boxes.Where(Function(b) b.Checked).Count() +
                R.Table("dtParameters").Rows.Cast(Of DataRow).Sum(Function(row) row.ItemArray.Skip(1).Count(Function(v) CBool(v))) +
                R.Table("dtResiduals").Rows.Cast(Of DataRow).Count(Function(row) CBool(row(0)))
            ' A plain click changes its own box only.
            R.Ctl(Of CheckBox)("chkAIC").Checked = True
            ' The count is two: the one output already chosen when the rig is ready, plus AIC.
            Assert.Equal(2, Checks())
            ' A Ctrl-click sets every enabled output to the clicked box's new state.
            Try
                ' The Finally releases Ctrl even when an assert fails, so that later code does not
                ' run with Ctrl still held.
                Rig.HoldCtrl(True)
                R.Ctl(Of CheckBox)("chkStandardError").Checked = True
                ' Every box but CV (off for the power model), 2 parameters x 4 and 6 residuals.
                Assert.Equal(Boxes.Count - 1 + 8 + 6, Checks())
                ' The power model disables CV, and a Ctrl-click does not set a disabled box.
                Assert.False(R.Ctl(Of CheckBox)("chkCV").Checked)
                R.Ctl(Of CheckBox)("chkAIC").Checked = False
                ' Unchecking with Ctrl held clears everything, including the output that was
                ' chosen at the start.
                Assert.Equal(0, Checks())
            Finally
                Rig.HoldCtrl(False)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub NoDataValueIsKeptUnderACommaDecimalCulture()
        ' Culture is a setting of the thread, so the old one is saved here and restored in the
        ' Finally for the code that runs after this test.
        Dim Culture = Threading.Thread.CurrentThread.CurrentCulture
        Using R As New Rig
            Try
                ' German culture uses a comma as the decimal mark, so the value must be read and
                ' written back without turning into "-9999,0" or a different number.
                Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
                R.Ctl(Of TextBox)("tbxNoData").Text = "-9999"
                R.Handle("tbxNoData_Leave")
                Assert.Equal(-9999.0, R.Form.NoDataValue)
                Assert.Equal("-9999", R.Ctl(Of TextBox)("tbxNoData").Text)
            Finally
                Threading.Thread.CurrentThread.CurrentCulture = Culture
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub OutputFolderIsTheFirstFreeCFNumber()
        Using R As New Rig
            ' With no CF folder yet in the output directory, the first free number is 1.
            R.ChooseFolder()
            Assert.Equal(R.OutDir & "\CF-1", R.Ctl(Of TextBox)("tbxDir").Text)
            ' With CF-1 and CF-2 present, the next choice skips both and gives CF-3.
            Directory.CreateDirectory(Path.Combine(R.OutDir, "CF-1"))
            Directory.CreateDirectory(Path.Combine(R.OutDir, "CF-2"))
            R.ChooseFolder()
            Assert.Equal(R.OutDir & "\CF-3", R.Ctl(Of TextBox)("tbxDir").Text)
        End Using
    End Sub

    ' ---- Settings Summary tab and the OK rule ----

    <Fact>
    Public Sub SettingsSummaryListsInputsFunctionAndOutputs()
        Using R = New Rig().Ready()
            ' The last input loses its X, and the summary must list it as "(X): Null" and not
            ' leave it out.
            R.Table("dtRasterInputs").Rows(5)("Independent Value") = "Null"
            R.ShowTab()
            ' These lines are the defaults of a ready rig: a linear model, single precision, the
            ' no-data value -999999999 and one output product, R squared.
            For Each Line In {"Number of inputs: 6", "(X): 1", "(Y): in1.asc", "(X): Null", "Type: linear", "Minimum number of inputs: 2",
                              "Directory: " & R.OutDir & "\CF-1", "Output product precision: single", "No data value: -999999999",
                              "Number of selected output products: 1", "R squared"}
                Assert.Contains(Line, R.Summary)
            Next
            ' A linear fit has no nonlinear section in the summary.
            Assert.DoesNotContain("Nonlinear Optimization:", R.Summary)
            R.Model("FourParmLogistic")
            ' The iteration maximum and the upper bound of a (row 0, column 2) are both set, so
            ' those two sections are reported as custom while the tolerances stay default.
            R.Ctl(Of TextBox)("tbxIterationsMax").Text = "3"
            R.Ctl(Of DataGridView)("dgvFit").Rows(0).Cells(2).Value = "9"
            R.ShowTab()
            For Each Line In {"Type: four parameter logistic", "Minimum number of inputs: 5", "Parameter constraints and initial values: custom",
                              "Parameter a upper bounds: 9", "Iterations: custom", "Iteration max: 3", "Tolerances and convergence criteria: default"}
                Assert.Contains(Line, R.Summary)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub OkIsEnabledOnlyWhenEverySettingIsGiven()
        Using R = New Rig().Ready()
            Dim Inputs = R.Table("dtRasterInputs")
            Dim Dir = R.Ctl(Of TextBox)("tbxDir")
            Dim Folder = Dir.Text
            ' A degree-6 polynomial has seven parameters, more than the six inputs here, so it
            ' breaks the input-count rule.
            Dim Degree6 As Action = Sub()
                                        R.Model("Polynomial")
                                        R.Ctl(Of TextBox)("tbxDegrees").Text = "6"
                                    End Sub
            ' Each case breaks one requirement, then mends it.
            Dim Cases As New Dictionary(Of String, Action()) From {
                {"an input without X", {Sub() Inputs.Rows(2)("Independent Value") = "Null", Sub() Inputs.Rows(2)("Independent Value") = "3"}},
                {"no folder", {Sub() Dir.Text = "", Sub() Dir.Text = Folder}},
                {"too few inputs", {Degree6, Sub() R.Model("Linear")}},
                {"no output", {Sub() R.Ctl(Of CheckBox)("chkRSquared").Checked = False, Sub() R.Ctl(Of CheckBox)("chkRSquared").Checked = True}},
                {"another tab", {Sub() R.Ctl(Of TabControl)("TC").SelectedIndex = 3, Sub() R.Ctl(Of TabControl)("TC").SelectedIndex = 4}}}
            ' First the untouched setup must allow OK.
            R.ShowTab()
            Assert.True(R.OkEnabled)
            For Each C In Cases
                C.Value(0)()
                ' ShowTab is given the tab that is now selected, so the "another tab" case stays
                ' on tab 3 while the other cases stay on the summary tab.
                R.ShowTab(R.Ctl(Of TabControl)("TC").SelectedIndex)
                Assert.False(R.OkEnabled, C.Key)
                C.Value(1)()
                R.ShowTab(R.Ctl(Of TabControl)("TC").SelectedIndex)
                ' Each case is mended before the next one runs, so only one rule is broken at a
                ' time.
                Assert.True(R.OkEnabled, C.Key & " mended")
            Next
        End Using
    End Sub

End Class
