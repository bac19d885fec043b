Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display

''' <summary>
''' OK: the per-pixel fit of each model on grids with a known answer per pixel (c = column 0..2),
''' read back from the new CF-n folder, and the outputs added to the map.
''' </summary>
Public Class OkTests

    ''' <summary>
    ''' Returns the expected value of each parameter for grid column c, and sets Curve through ByRef
    ''' to y as a function of column and X. For example, a linear fit at column 1 with X = 2 gives
    ''' (2 + 1) * 2 + 1 = 7, with a = 3 and b = 1.
    ''' </summary>
    Private Shared Function ModelCase(ByVal Model As String, ByRef Curve As Func(Of Integer, Double, Double)) As Dictionary(Of String, Func(Of Integer, Double))
        Dim Want As New Dictionary(Of String, Func(Of Integer, Double))
        Select Case Model
            Case "Linear" ' y = a x + b
                Curve = Function(c, x) (2 + c) * x + 1
                Want("a") = Function(c) 2 + c : Want("b") = Function(c) 1
            Case "Polynomial" ' y = a0 + a1 x + a2 x^2
                Curve = Function(c, x) 1 + 2 * x + (3 + c) * x * x
                Want("a0") = Function(c) 1 : Want("a1") = Function(c) 2 : Want("a2") = Function(c) 3 + c
            Case "Exponential" ' y = a exp(b x)
                Curve = Function(c, x) (2 + c) * Math.Exp(0.3 * x)
                Want("a") = Function(c) 2 + c : Want("b") = Function(c) 0.3
            Case "Power" ' y = a x^b
                Curve = Function(c, x) (2 + c) * x ^ 1.5
                Want("a") = Function(c) 2 + c : Want("b") = Function(c) 1.5
            Case "FourParmLogistic" ' y = d + (a - d) / (1 + (x / c)^b)
                ' Here d = 5 + c, a = 1, c = 3 and b = 2. At X = 3, column 0 gives 5 + (1 - 5) / 2
                ' = 3.
                Curve = Function(c, x) (5 + c) + (1 - (5 + c)) / (1 + (x / 3) ^ 2)
                Want("a") = Function(c) 1 : Want("d") = Function(c) 5 + c : Want("c") = Function(c) 3 : Want("b") = Function(c) 2
        End Select
        Return Want
    End Function

    <Theory>
    <InlineData("Linear", "linear", False)>
    <InlineData("Polynomial", "2nd degree polynomial", False)>
    <InlineData("Exponential", "exponential", True)>
    <InlineData("Power", "power", False)>
    <InlineData("FourParmLogistic", "four parameter logistic", False)>
    Public Sub OkFitsEveryPixelAndWritesTheOutputs(ByVal Model As String, ByVal Type As String, ByVal DoublePrecision As Boolean)
        Dim Curve As Func(Of Integer, Double, Double) = Nothing
        Dim Want = ModelCase(Model, Curve)
        Using R = New Rig(Curve).Ready(Model)
            For Each Row As DataRow In R.Table("dtParameters").Rows
                Row("colParmValue") = True
            Next
            R.Table("dtResiduals").Rows(0)("colResidualCheck") = True
            Dim CV = R.Ctl(Of CheckBox)("chkCV")
            ' CV is checked only for the models that enable it, so its output file is expected
            ' only for them.
            CV.Checked = CV.Enabled
            R.Check("radDouble", DoublePrecision)
            R.Ctl(Of TextBox)("tbxNoData").Text = "-9999"
            R.Handle("tbxNoData_Leave")
            R.ShowTab()
            Assert.True(R.OkEnabled)
            ' The layer count before OK marks where the layers added by OK begin.
            Dim LayersBefore = R.Map.LayerCount
            R.Handle("btnOK_Click")

            Dim Folder = Path.Combine(R.OutDir, "CF-1")
            Dim Log = File.ReadAllText(Path.Combine(Folder, "log.txt"))
            Assert.DoesNotContain("ERROR", Log)
            Assert.Contains("Finished:", Log)
            Dim Settings = File.ReadAllText(Path.Combine(Folder, "settings.txt"))
            Assert.Contains("Type: " & Type, Settings)
            Assert.DoesNotContain("printed in red", Settings)
            ' A message after the log is closed is dropped.
            R.Call("WriteMessage", "late")
            Assert.Equal(Log, File.ReadAllText(Path.Combine(Folder, "log.txt")))

            ' An exact fit gives an R squared of 1, a residual of 0 and, where checked, a CV of 0
            ' at every pixel.
            Dim Expected As New Dictionary(Of String, Func(Of Integer, Double)) From {
                {"R Squared.img", Function(c) 1}, {"Residual Error Data Point 1.img", Function(c) 0}}
            If CV.Checked Then Expected("Coefficient of Variation (CV).img") = Function(c) 0
            For Each P In Want
                Expected("Parameter " & P.Key & ", Value.img") = P.Value
            Next
            Dim Files = Directory.GetFiles(Folder, "*.img").Select(Function(f) Path.GetFileName(f))
            Assert.Equal(Expected.Keys.OrderBy(Function(s) s), Files.OrderBy(Function(s) s))
            For Each E In Expected
                Dim G = Rig.ReadGrid(Path.Combine(Folder, E.Key))
                Assert.Equal(-9999.0, G.Item1)
                ' The 3 by 2 grid is walked with c = i Mod 3 and row = i \ 3, so i = 5 is column
                ' 2, row 1, which must come out as no-data.
                For i = 0 To 5
                    Dim c = i Mod 3, row = i \ 3
                    If c = 2 AndAlso row = 1 Then
                        Assert.Equal(G.Item1, G.Item2(c, row))
                    Else
                        ' The tolerance is relative, with a floor of 1: a true value of 0.3 allows
                        ' 0.0001, and a true value of 7 allows 0.0007.
                        Assert.True(Math.Abs(G.Item2(c, row) - E.Value(c)) < 0.0001 * Math.Max(1, Math.Abs(E.Value(c))), E.Key & " at " & c & "," & row & ": " & G.Item2(c, row))
                    End If
                Next
            Next

            ' One layer per output raster, reopened from its file.
            Dim Added = Enumerable.Range(LayersBefore, R.Map.LayerCount - LayersBefore).Select(Function(i) R.Map.Layer(i)).ToList()
            Assert.Equal(Expected.Keys.OrderBy(Function(s) s), Added.Select(Function(l) l.Name).OrderBy(Function(s) s))
            ' Band 0, column 2, row 1 is the no-data pixel, and it must read back as Nothing from
            ' each raster that was reopened.
            Assert.All(Added, Sub(l) Assert.Null(CType(CType(l, IRasterLayer).Raster, IRaster2).GetPixelValue(0, 2, 1)))
            Dim RSquared = CType(CType(Added.Single(Function(l) l.Name = "R Squared.img"), IRasterLayer).Renderer, IRasterStretchMinMax)
            ' The R squared layer is stretched with a custom maximum of 1.
            Assert.True(RSquared.UseCustomStretchMinMax AndAlso RSquared.CustomStretchMax = 1)
        End Using
    End Sub

    <Fact>
    Public Sub ResidualRampIsBlueBelowZeroAndRedAboveIt()
        Dim Blue = RGB(0, 0, 255), Pale = RGB(250, 250, 200), Red = RGB(255, 0, 0)
        ' Near lets each 8-bit colour channel differ by up to 3 from the wanted colour.
        Dim Near = Sub(Want As Integer, Got As Integer) Assert.True({0, 8, 16}.All(Function(s) Math.Abs(((Want >> s) And 255) - ((Got >> s) And 255)) <= 3), Hex(Got))
        Using R As New Rig
            ' The share of the value range above zero: the colours at the bottom and the top.
            For Each C In {Tuple.Create(0.75F, Blue, Red), Tuple.Create(0.0F, Blue, Pale), Tuple.Create(1.0F, Pale, Red)}
                Dim Ramp = CType(R.Call("GetCustomDivergentColorRamp", C.Item1), IColorRamp)
                Near(C.Item2, Ramp.Color(0).RGB)
                Near(C.Item3, Ramp.Color(Ramp.Size - 1).RGB)
                ' Zero falls a quarter of the way up.
                If C.Item1 = 0.75F Then Near(Pale, Ramp.Color(Ramp.Size \ 4).RGB)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub BoundsReachTheFit()
        Dim Curve As Func(Of Integer, Double, Double) = Nothing
        ModelCase("Power", Curve)
        Using R = New Rig(Curve).Ready("Power")
            ' b (true value 1.5) may not exceed 1.2.
            R.Table("dtFit").Select("colFitName = 'b'")(0)("colFitUpperBound") = "1.2"
            R.Table("dtParameters").Select("colParmName = 'b'")(0)("colParmValue") = True
            R.ShowTab()
            R.Handle("btnOK_Click")
            Dim G = Rig.ReadGrid(Path.Combine(R.OutDir, "CF-1", "Parameter b, Value.img"))
            ' Indices 0 to 4 are the five pixels with data; index 5 is the no-data pixel. Each
            ' value must equal 1.2 to five decimal places.
            For i = 0 To 4
                Assert.Equal(1.2, G.Item2(i Mod 3, i \ 3), 5)
            Next
        End Using
    End Sub

End Class
