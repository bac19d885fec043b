Imports System.Globalization
Imports System.Reflection
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

' The forms share one X display: the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One test's host and form, behind the licence check: six ESRI ASCII grids in1.asc..in6.asc
''' (3 columns by 2 rows, X = 1..6, value Curve(column, X), pixel (2,1) of in3 without data) in a
''' temporary folder, loaded as the raster layers of the stand-in application's map, and the form
''' built through its constructor, then set up as its Load does after the licence check.
''' </summary>
Public NotInheritable Class Rig
    Implements IDisposable

    Public Shared ReadOnly Xs As Double() = {1, 2, 3, 4, 5, 6}
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "foxcurvefit-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly OutDir As String = Path.Combine(Root, "out")
    Public ReadOnly App As New MxApplication
    Public ReadOnly Map As IMap = App.Document.FocusMap
    Public ReadOnly Form As FoxCurveFitForm

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    Public Sub New(Optional ByVal Curve As Func(Of Integer, Double, Double) = Nothing)
        If Curve Is Nothing Then Curve = Function(c, x) (2 + c) * x + 1
        Dim InDir = Path.Combine(Root, "in")
        Directory.CreateDirectory(InDir)
        Directory.CreateDirectory(OutDir)
        For k = 0 To Xs.Length - 1
            Dim S As New Text.StringBuilder("ncols 3" & vbLf & "nrows 2" & vbLf & "xllcorner 100" & vbLf & "yllcorner 200" & vbLf & "cellsize 10" & vbLf & "NODATA_value -9999" & vbLf)
            For r = 0 To 1
                For c = 0 To 2
                    S.Append(If(k = 2 AndAlso c = 2 AndAlso r = 1, "-9999", Curve(c, Xs(k)).ToString("R", CultureInfo.InvariantCulture))).Append(If(c = 2, vbLf, " "))
                Next
            Next
            File.WriteAllText(Path.Combine(InDir, "in" & (k + 1) & ".asc"), S.ToString())
        Next

        ' The host's part. Map: roads (a feature layer), in1, in2, group{in3, group{in4}}, in5, in6.
        Dim L As New Dictionary(Of String, ILayer)
        Dim Enm = New RasterWorkspaceFactory().OpenFromFile(InDir, 0).Datasets(esriDatasetType.esriDTRasterDataset)
        Dim Ds = Enm.Next()
        While Ds IsNot Nothing
            Dim Layer As New RasterLayer
            Layer.CreateFromRaster(CType(Ds, IRasterDataset).CreateDefaultRaster())
            L(Layer.Name) = Layer
            Ds = Enm.Next()
        End While
        Dim Inner As New GroupLayer With {.Name = "inner"}
        Inner.Add(L("in4.asc"))
        Dim Outer As New GroupLayer With {.Name = "outer"}
        Outer.Add(L("in3.asc"))
        Outer.Add(Inner)
        Map.AddLayer(New FeatureLayer With {.Name = "roads", .DataSourceType = "Shapefile Feature Class", .FeatureClass = New FeatureClass(esriGeometryType.esriGeometryPolyline)})
        For Each Layer In {L("in1.asc"), L("in2.asc"), Outer, L("in5.asc"), L("in6.asc")}
            Map.AddLayer(Layer)
        Next

        Form = New FoxCurveFitForm(App)
        ' A form that is never shown needs a binding context for its bound grids to hold rows.
        Form.BindingContext = New BindingContext()
        ' What Load does once the licence check has passed (Show would run the check and close).
        Invoke([Get]("m_TOC"), "PopulateComboWithLayers", [Get]("cboRaster"))
        [Call]("AddParametersToDGV")
        Ctl(Of ComboBox)("cboConvergenceCriteria").SelectedIndex = 0
    End Sub

    ''' <summary>A field or property of the form, private or not.</summary>
    Public Function [Get](ByVal Name As String) As Object
        Dim P = GetType(FoxCurveFitForm).GetProperty(Name, Flags)
        If P IsNot Nothing Then Return P.GetValue(Form)
        Return GetType(FoxCurveFitForm).GetField(Name, Flags).GetValue(Form)
    End Function

    Public Function Ctl(Of T)(ByVal Name As String) As T
        Return CType([Get](Name), T)
    End Function

    Public Function Table(ByVal Name As String) As DataTable
        Return Ctl(Of DataTable)(Name)
    End Function

    Public Shared Function Invoke(ByVal Target As Object, ByVal Name As String, ParamArray Args As Object()) As Object
        Return Target.GetType().GetMethod(Name, Flags).Invoke(Target, Args)
    End Function

    ''' <summary>Calls one of the form's own methods, private or not.</summary>
    Public Function [Call](ByVal Name As String, ParamArray Args As Object()) As Object
        Return Invoke(Form, Name, Args)
    End Function

    ''' <summary>Runs a control's handler as its event would, e.g. Handle("btnOK_Click").</summary>
    Public Sub Handle(ByVal Handler As String)
        [Call](Handler, Nothing, EventArgs.Empty)
    End Sub

    Public Sub Check(ByVal Name As String, Optional ByVal Value As Boolean = True)
        Ctl(Of RadioButton)(Name).Checked = Value
    End Sub

    ''' <summary>Add all rasters; Mono's bound grid raises no RowsAdded, so its handler is called here.</summary>
    Public Sub AddAll()
        Handle("btnAddAllRasters_Click")
        Dim Dgv = Ctl(Of DataGridView)("dgvInputs")
        [Call]("dgvInputs_RowsAdded", Dgv, New DataGridViewRowsAddedEventArgs(0, Dgv.Rows.Count))
    End Sub

    ''' <summary>The X value of each input: k for ink.asc.</summary>
    Public Sub SetXs()
        For Each Row As DataRow In Table("dtRasterInputs").Rows
            Row("Independent Value") = Xs(CInt(CStr(Row("RasterName")).Substring(2, 1)) - 1)
        Next
    End Sub

    Public Sub Model(ByVal Name As String)
        Check("rad" & Name)
    End Sub

    ''' <summary>The output folder chosen in the folder dialog, as btnBrowse_Click does after OK.</summary>
    Public Sub ChooseFolder()
        Ctl(Of FolderBrowserDialog)("FBD").SelectedPath = OutDir
        [Call]("UniqueFolder")
    End Sub

    ''' <summary>All inputs with X values, the given model, a folder and R squared: OK is ready.</summary>
    Public Function Ready(Optional ByVal ModelName As String = "Linear") As Rig
        AddAll()
        SetXs()
        Model(ModelName)
        ChooseFolder()
        Ctl(Of CheckBox)("chkRSquared").Checked = True
        Return Me
    End Function

    ''' <summary>Selects a tab; Mono raises no SelectedIndexChanged for a form without a window.</summary>
    Public Sub ShowTab(Optional ByVal Index As Integer = 4)
        Ctl(Of TabControl)("TC").SelectedIndex = Index
        Handle("TC_SelectedIndexChanged")
    End Sub

    ''' <summary>
    ''' Holds down (or lets go of) Ctrl for Control.ModifierKeys: nobody presses keys under xvfb, so the
    ''' key state that Mono's X11 driver keeps is set here.
    ''' </summary>
    Public Shared Sub HoldCtrl(ByVal Down As Boolean)
        Dim Asm = GetType(Form).Assembly
        Dim Keyboard = Asm.GetType("System.Windows.Forms.XplatUIX11").GetField("Keyboard", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        Dim State = CType(Asm.GetType("System.Windows.Forms.X11Keyboard").GetField("key_state_table", Flags).GetValue(Keyboard), Byte())
        State(Keys.ControlKey) = If(Down, CByte(&H80), CByte(0))
    End Sub

    Public ReadOnly Property OkEnabled As Boolean
        Get
            Return Ctl(Of Button)("btnOK").Enabled
        End Get
    End Property

    Public ReadOnly Property Summary As String
        Get
            Return Ctl(Of RichTextBox)("tbxSettings").Text
        End Get
    End Property

    Public Function Names(ByVal TableName As String) As String
        Return String.Join(",", Table(TableName).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).OrderBy(Function(s) s, StringComparer.Ordinal))
    End Function

    ''' <summary>An ASCII grid written by the stand-in: its no-data value and cells (column, row).</summary>
    Public Shared Function ReadGrid(ByVal File As String) As Tuple(Of Double, Double(,))
        Dim T = IO.File.ReadAllText(File).Split(New Char() {" "c, ControlChars.Lf, ControlChars.Cr}, StringSplitOptions.RemoveEmptyEntries)
        Dim V(2, 1) As Double
        For i = 0 To 5
            V(i Mod 3, i \ 3) = Double.Parse(T(12 + i), CultureInfo.InvariantCulture)
        Next
        Return Tuple.Create(Double.Parse(T(11), CultureInfo.InvariantCulture), V)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
        Directory.Delete(Root, True)
    End Sub
End Class
