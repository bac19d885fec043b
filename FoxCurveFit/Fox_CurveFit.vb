' Runs a curve fit over raster inputs from a Windows form and defines a power-law curve for the
' fitter. OK drives each run in order. It picks a new CF-n folder, opens log.txt, writes
' settings.txt and builds a composite raster of the inputs. It keeps that raster's properties,
' creates one empty IMAGINE raster per requested output, runs the batch routine chosen by the
' model radio buttons, and adds the outputs to the map. SaveRaster needs m_CompositeRasterProps
' set first, and WriteMessage and LogError share the open log writer. SetNonLinearFitOptions
' copies tolerance, convergence, iteration, bound and starting-value settings from the form onto a
' nonlinear model.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Windows.Forms
Imports System.Math
Imports System.IO
Imports Extreme
Imports Extreme.Mathematics.Optimization
Imports Extreme.Statistics
Imports Extreme.Mathematics
Imports Extreme.Mathematics.LinearAlgebra
Imports Extreme.Mathematics.Curves

Partial Public Class FoxCurveFitForm
    Inherits System.Windows.Forms.Form

#Region "Class Member Variables"

    Private m_ArcMap As IApplication
    Private m_Canceled As Boolean
    Private m_BandNames() As String
    ''' <summary>
    ''' Supplies the grid (origin, width, height, cell size, spatial reference) shared by every
    ''' output raster. OK must assign it before MakeOutputRasters, because SaveRaster reads it.
    ''' </summary>
    Private m_CompositeRasterProps As IRasterProps 'raster pro of composite raster
    Private m_CurrentNumberOfOutputs As Integer
    Private m_Map As IMap
    Private m_MapDocument As IMxDocument 'for adding outputs to map
    Private m_MessageStream As FileStream
    Private m_MessageStreamWriter As StreamWriter
    ''' <summary>
    ''' Substituted by GetRealSingleValues for missing, NaN or infinite values. It is held as Single
    ''' although NoDataValue exposes it as Double.
    ''' </summary>
    Private m_NoData As Single = -999999999
    Private m_TotalNumberOfOutputs As Integer
    Private m_Running As Boolean

    Friend WithEvents tbxIterationsMin As System.Windows.Forms.TextBox
    Friend WithEvents dtParameters As System.Data.DataTable
    Friend WithEvents dcParmName As System.Data.DataColumn
    Friend WithEvents dcParmValue As System.Data.DataColumn
    Friend WithEvents dcParmSE As System.Data.DataColumn
    Friend WithEvents dcParmPVal As System.Data.DataColumn
    Friend WithEvents dcParmTStat As System.Data.DataColumn
    Friend WithEvents tbxIterationsMax As System.Windows.Forms.TextBox
    Friend WithEvents radSingle As System.Windows.Forms.RadioButton
    Friend WithEvents tbxSettings As System.Windows.Forms.RichTextBox
    Friend WithEvents tbxRelTolerance As System.Windows.Forms.TextBox
    Friend WithEvents tbxAbsTolerance As System.Windows.Forms.TextBox
    Friend WithEvents cboConvergenceCriteria As System.Windows.Forms.ComboBox

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Converts any value to Single. Nothing, NaN, infinity or a failed conversion all give
    ''' m_NoData, and finite values outside ±3.4E+38 are clamped, so 3.402E+38 becomes 3.4E+38 while
    ''' 5 stays 5.
    ''' </summary>
    Private Function GetRealSingleValues(ByVal X) As Object
        Try
            If X Is Nothing Then

                GetRealSingleValues = m_NoData

            Else

                Dim value As Single = CSng(X)
                ' Parsed with the invariant culture so the bounds read the same whatever the
                ' machine's decimal separator.
                Dim MaxValue As Single = Single.Parse("3.4E+38", Globalization.CultureInfo.InvariantCulture)
                Dim MinValue As Single = Single.Parse("-3.4E+38", Globalization.CultureInfo.InvariantCulture)

                If Not Single.IsNaN(value) And Not Single.IsInfinity(value) Then
                    If value > MaxValue Then
                        GetRealSingleValues = MaxValue
                    ElseIf value < MinValue Then
                        GetRealSingleValues = MinValue
                    Else
                        GetRealSingleValues = value
                    End If
                Else
                    GetRealSingleValues = m_NoData
                End If


            End If


        Catch ex As Exception
            LogError(ex)
            GetRealSingleValues = m_NoData
        End Try

    End Function

    ''' <summary>
    ''' Flushes after every line so the log on disk stays complete even if the run stops later.
    ''' Until MakeOutputMessageFile has opened the writer, messages are silently skipped.
    ''' </summary>
    Private Sub WriteMessage(ByVal str As String)
        Try
            If Not m_MessageStreamWriter Is Nothing Then
                m_MessageStreamWriter.WriteLine(str)

                m_MessageStreamWriter.Flush()
            End If


        Catch ex As Exception
            ' The log cannot be written, so it is dropped; else LogError would call back here
            ' without end.
            m_MessageStreamWriter = Nothing
            LogError(ex)
        End Try
    End Sub

    ' opens and holds stream for output file  
    Private Sub MakeOutputMessageFile()

        Try

            ' FileMode.CreateNew throws if log.txt already exists, so this relies on UniqueFolder
            ' having chosen a folder that did not exist. If it fails, the error is logged and the
            ' writer stays Nothing, so no later message reaches a file.
            m_MessageStream = New System.IO.FileStream(tbxDir.Text + "\log.txt", FileMode.CreateNew, FileAccess.Write)

            m_MessageStreamWriter = New System.IO.StreamWriter(m_MessageStream)


        Catch ex As Exception
            LogError(ex)
        End Try

    End Sub
    'Output Rasters for band option 
    'New image file for each band option 
    Private Sub MakeOutputRasters()
        Try


            ' ReDim without Preserve discards the names from any earlier run before this run's
            ' outputs are listed.
            ReDim m_BandNames(0)
            Dim CTL As Control = Nothing
            Dim cbx As CheckBox = Nothing
            Dim i As Integer = 0
            Dim strName As String = ""
            ' Outputs are created in a fixed order: checked boxes in panOutputs control order,
            ' then parameter statistics row by row, then residuals. This is the order of
            ' m_BandNames.
            For Each CTL In panOutputs.Controls

                If TypeOf CTL Is CheckBox Then

                    cbx = CTL

                    If cbx.Checked Then
                        AddBandName(cbx.Text)

                        ' Checkbox outputs get ".img" appended only here; the other names below
                        ' already include it. Each SaveRaster call takes the last entry of
                        ' m_BandNames, so it depends on AddBandName having just stored the name.
                        SaveRaster(m_BandNames(m_BandNames.Length - 1) + ".img")

                    End If

                End If

            Next

            Dim Row As DataRow = Nothing
            If dtParameters.Rows.Count > 0 Then
                For i = 0 To dtParameters.Rows.Count - 1
                    Row = dtParameters.Rows(i)
                    strName = CStr(Row.Item(dcParmName))

                    ' Each parameter row carries four flags, each of which asks for its own raster
                    ' (p value, standard error, t-statistic, value). An exception in any row ends
                    ' the remaining creation and is logged.
                    If CBool(Row.Item(dcParmPVal)) Then
                        AddBandName("Parameter " & strName & ", p Value.img")

                        SaveRaster(m_BandNames(m_BandNames.Length - 1))
                    End If

                    If CBool(Row.Item(dcParmSE)) Then
                        AddBandName("Parameter " & strName & ", Standard Error.img")

                        SaveRaster(m_BandNames(m_BandNames.Length - 1))
                    End If

                    If CBool(Row.Item(dcParmTStat)) Then
                        AddBandName("Parameter " & strName & ", t-statistic.img")

                        SaveRaster(m_BandNames(m_BandNames.Length - 1))
                    End If

                    If CBool(Row.Item(dcParmValue)) Then
                        AddBandName("Parameter " & strName & ", Value.img")

                        SaveRaster(m_BandNames(m_BandNames.Length - 1))
                    End If

                Next
            End If

            If dtResiduals.Rows.Count > 0 Then
                For i = 0 To dtResiduals.Rows.Count - 1
                    Row = dtResiduals.Rows(i)
                    strName = "Residual Error Data Point " & CStr(i + 1) & ".img"

                    ' Residual rasters are numbered from 1, so row index 0 gives "Residual Error
                    ' Data Point 1.img".
                    If CBool(Row.Item(dcResidualCheck)) Then
                        AddBandName("Residual Error Data Point " & CStr(i + 1) & ".img")

                        SaveRaster(m_BandNames(m_BandNames.Length - 1))

                    End If

                Next
            End If

            'make files for the each of the band option 
        Catch eX As Exception
            LogError(eX)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a directory as a raster workspace. On failure it returns Nothing, which makes
    ''' SaveRaster's create call throw and be logged there.
    ''' </summary>
    Private Function MakeRasterWorkSpace(ByVal strDirPath As String) As IWorkspace
        Try

            Dim pWSF As IWorkspaceFactory = New RasterWorkspaceFactory
            Return pWSF.OpenFromFile(strDirPath, Nothing)
        Catch ex As Exception
            LogError(ex)
            Return Nothing
        End Try
    End Function
    Private Sub MakeSettingsFile()
        Try
            ' Removes the on-screen instruction about red text so only the settings themselves are
            ' saved.
            Dim settingsText As String = tbxSettings.Text.Replace("Required settings that are missing a value, are printed in red.", "")
            Dim writer As New StreamWriter(tbxDir.Text + "\settings.txt")
            writer.WriteLine(settingsText)

            writer.Flush()
            writer.Close()
        Catch ex As Exception
            LogError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs one complete fit. The button is disabled first so a second run cannot start while this
    ''' one works.
    ''' </summary>
    Private Sub OK()

        Try

            Me.btnOK.Enabled = False
            Me.m_Running = True

            Me.tbxMsg.Clear()
            ' UniqueFolder must run before CreateDirectory, the log and the settings file, because
            ' all of them use the folder path it writes into tbxDir.Text.
            UniqueFolder()
            System.IO.Directory.CreateDirectory(tbxDir.Text)
            MakeOutputMessageFile()
            MakeSettingsFile()

            AddMsg("Started: " & CStr(Now), False, True)
            AddMsg("Creating Unique Folder: " & tbxDir.Text, True, True)

            m_TotalNumberOfOutputs = GetNumberOfOutputs()

            AddMsg("Creating Composite Raster of Inputs", True, True)
            Dim pRaster As IRaster2 = GetCompositeRaster()

            AddMsg("Retrieving Composite Raster Properties", True, True)
            ' Assigning the IRaster2 to an IRasterProps variable asks the COM object for that
            ' interface. This must precede MakeOutputRasters, whose SaveRaster calls size every
            ' output from it.
            m_CompositeRasterProps = pRaster

            m_CurrentNumberOfOutputs = 0
            MakeOutputRasters()


            ' Only the first checked model runs. With none checked, no model runs but the empty
            ' outputs are still added to the map.
            If Me.radLinear.Checked Then
                BatchRunSimpleRegressionModelAnalyses(pRaster) ' run linear output modes 
            ElseIf Me.radFourParmLogistic.Checked Then
                BatchRunLogisticRegressionModelAnalyses(pRaster) 'run logistic output modes
            ElseIf radPolynomial.Checked Then
                BatchRunPolynomialRegressionModelAnalyses(pRaster)
            ElseIf radExponential.Checked Then
                BatchRunExponentialRegressionModelAnalyses(pRaster)
            ElseIf radPower.Checked Then
                BatchRunPowerLawRegressionModelAnalyses(pRaster)
            End If

            AddModelOutputToMap()

            AddMsg("Finished: " & CStr(Now), True, True)
            ' Closing the writer also closes the underlying log stream; the form closes only when
            ' every step succeeded.
            Me.m_MessageStreamWriter.Close()

            Me.Close()

        Catch eX As Exception
            LogError(eX)
            ' The log is released and OK is enabled again, so another run can start.
            If Not m_MessageStream Is Nothing Then m_MessageStream.Close()
            Me.m_Running = False
            Me.btnOK.Enabled = True
        End Try


    End Sub

    ''' <summary>
    ''' Takes the method name from the last frame of the exception's stack trace. That is the method
    ''' whose Catch received the exception, which may not be where it was thrown.
    ''' </summary>
    Private Sub LogError(ByVal E As Exception)
        Try

            Dim MethodName As String

            'get current method name 
            Dim stackTrace As New StackTrace(E)
            Dim stackFrame As StackFrame = stackTrace.GetFrame(stackTrace.FrameCount - 1)
            MethodName = stackFrame.GetMethod().Name

            'ouput the line and info 
            Dim strExceptionInfo As String = "ERROR" & vbCrLf _
                    & "Method:  " & MethodName & vbCrLf _
                    & "Message:  " & E.Message


            WriteMessage(strExceptionInfo)

        Catch eX As Exception
            LogError(eX)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a permanent single-band IMAGINE dataset in the run folder with the composite
    ''' raster's grid, and returns its default raster. The progress message shows the latest
    ''' m_BandNames entry, which for checkbox outputs lacks the ".img" that Name carries.
    ''' </summary>
    Private Function SaveRaster(ByVal Name As String) As IRaster2

        Try

            AddMsg("Creating Null Raster: " & m_BandNames(m_BandNames.Length - 1), True, True)

            Dim pRasterds As IRasterDataset
            Dim pRWs As IRasterWorkspace2 = MakeRasterWorkSpace(tbxDir.Text)

            pRasterds = Nothing

            ' set up output in DbL 
            If radSingle.Checked Then

                ' Arguments after the cell sizes are the band count (1), the pixel type, the
                ' spatial reference and True for a permanent dataset. The radSingle choice here
                ' must match the pixel type WritePixel uses.
                pRasterds = pRWs.CreateRasterDataset(Name, "IMAGINE Image", m_CompositeRasterProps.Extent.LowerLeft, _
                                                        m_CompositeRasterProps.Width, _
                                                        m_CompositeRasterProps.Height, _
                                                        m_CompositeRasterProps.MeanCellSize.X, _
                                                        m_CompositeRasterProps.MeanCellSize.Y, 1, rstPixelType.PT_FLOAT, m_CompositeRasterProps.SpatialReference, True)

            Else

                pRasterds = pRWs.CreateRasterDataset(Name, "IMAGINE Image", m_CompositeRasterProps.Extent.LowerLeft, _
                                                        m_CompositeRasterProps.Width, _
                                                        m_CompositeRasterProps.Height, _
                                                        m_CompositeRasterProps.MeanCellSize.X, _
                                                        m_CompositeRasterProps.MeanCellSize.Y, 1, rstPixelType.PT_DOUBLE, m_CompositeRasterProps.SpatialReference, True)

            End If


            Return pRasterds.CreateDefaultRaster


        Catch eX As Exception
            LogError(eX)
            Return Nothing

        End Try

    End Function
    ''' <summary>
    ''' Applies the form's fit settings to the model's optimizer. Any entry left as "Default" keeps
    ''' the optimizer's own value.
    ''' </summary>
    Private Sub SetNonLinearFitOptions(ByRef NLRM As NonlinearRegressionModel)
        Try

            Dim curveFitter As NonlinearCurveFitter = NLRM.Curve.GetCurveFitter
            ' Non-numeric text makes CDbl throw, which is logged and skips every later setting in
            ' this method.
            If Not tbxAbsTolerance.Text = "Default" Then
                NLRM.Optimizer.AbsoluteTolerance = CDbl(tbxAbsTolerance.Text)
            End If

            If Not tbxRelTolerance.Text = "Default" Then
                NLRM.Optimizer.RelativeTolerance = CDbl(tbxRelTolerance.Text)
            End If

            ' Index 0 keeps the optimizer's own criterion, and indexes 1 to 3 select absolute,
            ' relative or either tolerance.
            If cboConvergenceCriteria.SelectedIndex > 0 Then
                Select Case cboConvergenceCriteria.SelectedIndex
                    Case 1
                        NLRM.Optimizer.ConvergenceCriterion = ConvergenceCriterion.WithinAbsoluteTolerance
                    Case 2
                        NLRM.Optimizer.ConvergenceCriterion = ConvergenceCriterion.WithinRelativeTolerance
                    Case 3
                        NLRM.Optimizer.ConvergenceCriterion = ConvergenceCriterion.WithinAnyTolerance
                End Select
            End If

            If Not tbxIterationsMin.Text = "Default" Then
                ' The entry scales the optimizer's current count rather than replacing it: a
                ' current 100 and an entry of 2 give 200.
                NLRM.Optimizer.MinIterations = NLRM.Optimizer.MinIterations * CDbl(tbxIterationsMin.Text)
            End If

            If Not tbxIterationsMax.Text = "Default" Then
                ' The evaluation limit is scaled by the same factor as the iteration limit.
                NLRM.Optimizer.MaxIterations = NLRM.Optimizer.MaxIterations * CDbl(tbxIterationsMax.Text)
                NLRM.Optimizer.MaxEvaluations = NLRM.Optimizer.MaxEvaluations * CDbl(tbxIterationsMax.Text)
            End If

            Dim index As Integer = 0
            ' Every bound starts at the full Double range, one slot per dtFit row, so parameters
            ' without a custom bound stay effectively unbounded.
            If HasCustomLowerbounds() Then
                NLRM.Optimizer.LowerBounds = Vector.Create(dtFit.Rows.Count)

                For index = 0 To dtFit.Rows.Count - 1
                    NLRM.Optimizer.LowerBounds(index) = Double.MinValue
                Next index
            End If

            If HasCustomUpperbounds() Then
                NLRM.Optimizer.UpperBounds = Vector.Create(dtFit.Rows.Count)

                For index = 0 To dtFit.Rows.Count - 1
                    NLRM.Optimizer.UpperBounds(index) = Double.MaxValue
                Next index
            End If

            ' Starting values begin as the curve's current parameters, so any row left as
            ' "Default" keeps the curve's own start.
            Dim vec As Vector = Vector.Create(curveFitter.Curve.Parameters.ToArray)
            Dim row As DataRow = Nothing

            For Each row In dtFit.Rows
                Dim name As String = CStr(row.Item(dcFitName))
                ' Bound and start positions come from the parameter name, not from the row order
                ' in dtFit.
                Dim i As Long = GetParameterIndex(name)
                If Not row.Item(dcFitLowerBound) = "Default" Then
                    NLRM.Optimizer.LowerBounds(i) = CDbl(row.Item(dcFitLowerBound))
                End If
                If Not row.Item(dcFitUpperBound) = "Default" Then
                    NLRM.Optimizer.UpperBounds(i) = CDbl(row.Item(dcFitUpperBound))
                End If
                If Not row.Item(dcFitInitialValue) = "Default" Then
                    vec(CInt(i)) = CDbl(row.Item(dcFitInitialValue))
                End If
            Next

            ' The edited starting vector reaches the optimizer only when HasInitialGuess is true.
            If HasInitialGuess() Then
                NLRM.Optimizer.InitialGuess = vec
            End If

        Catch eX As Exception
            LogError(eX)
        End Try

    End Sub
    ' makes a unique folder based on the defined directory
    Private Sub UniqueFolder()
        Try

            Dim current As Long = 1
            Dim base As String = "CF-"

            ' Tries CF-1, CF-2 and so on until a name is free; with CF-1 and CF-2 present it picks
            ' CF-3. The Replace collapses the doubled separator when the selected path already
            ' ends in a backslash, as a drive root does.
            While (System.IO.Directory.Exists((FBD.SelectedPath & "\" + base & current).Replace("\\", "\")))
                current = current + 1
            End While

            tbxDir.Text = (FBD.SelectedPath & "\" + base & current).Replace("\\", "\")


        Catch ex As Exception
            LogError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Writes one value to one cell by building a 1×1 pixel block of the same pixel type as
    ''' SaveRaster chose, then writing it at the given column and row.
    ''' </summary>
    Private Sub WritePixel(ByVal OutRaster As IRaster2, ByVal theColumn As Long, ByVal theRow As Long, ByVal V As Object, Optional ByVal IsInteger As Boolean = False)
        Try
            ' enter a value in a single cell 
            Debug.Print(CStr(theRow) & ", " & CStr(theColumn))
            Dim pixelBlock As IPixelBlock3 = Nothing
            Dim PixArr As Array = Nothing
            Dim pnt As IPnt
            pnt = New DblPnt

            Dim rbc As IRasterBandCollection = OutRaster

            Dim rb As IRasterBand = rbc.Item(0)

            Dim rp As IRawPixels = rb

            Dim noDataMaskArray As Array = Nothing

            pnt.SetCoords(1, 1)

            ' set up output in DbL
            pixelBlock = rp.CreatePixelBlock(pnt)
            If radSingle.Checked = True Then
                pixelBlock.PixelType(0) = rstPixelType.PT_FLOAT
            Else
                pixelBlock.PixelType(0) = rstPixelType.PT_DOUBLE
            End If

            PixArr = pixelBlock.PixelData(0)

            PixArr(0, 0) = V
            pixelBlock.PixelData(0) = PixArr

            If V Is Nothing Then
                noDataMaskArray = pixelBlock.NoDataMask(0)
                noDataMaskArray(0, 0) = Nothing
                pixelBlock.NoDataMask(0) = noDataMaskArray
            End If

            pnt.SetCoords(theColumn, theRow)
            rp.Write(pnt, pixelBlock)

        Catch eX As Exception
            LogError(eX)
        End Try
    End Sub

#End Region

#Region "Public Properties"
    Public Property ArcMapApplication() As IApplication
        Get
            Return m_ArcMap
        End Get
        Set(ByVal Value As IApplication)
            m_ArcMap = Value
        End Set
    End Property
    Public Property Canceled() As Boolean
        Get
            Return m_Canceled
        End Get
        Set(ByVal Value As Boolean)
            m_Canceled = Value
        End Set
    End Property
    Public Property Document() As IMxDocument
        Get
            Return m_MapDocument
        End Get
        Set(ByVal Value As IMxDocument)
            m_MapDocument = Value
        End Set
    End Property
    Public Property Map() As IMap
        Get
            Return m_Map
        End Get
        Set(ByVal Value As IMap)
            m_Map = Value
        End Set
    End Property
    ''' <summary>
    ''' Widens the Single field on read; a Double assigned here is narrowed to Single.
    ''' </summary>
    Public Property NoDataValue() As Double
        Get
            Return m_NoData
        End Get
        Set(ByVal Value As Double)
            m_NoData = Value
        End Set
    End Property

#End Region

End Class

#Region "CurveFit Curves"
''' <summary>
''' Power-law curve y = a·x^b, with Parameters(0) as a and Parameters(1) as b, giving the fitter
''' values, slopes and parameter derivatives.
''' </summary>
Public Class FoxPowerLawCurve
    Inherits NonlinearCurve

#Region "Constructors"
    Public Sub New()
        ' Declares two fit parameters, so index 0 and index 1 are the only valid ones.
        MyBase.New(2)
        Try
            ' Both parameters start at 1, so an untouched curve is y = x.
            Parameters(0) = 1.0
            Parameters(1) = 1.0
        Catch ex As Exception
            ' do not complain about exceptions in empty constructor
        End Try
    End Sub
#End Region

    Public Property Coefficient() As Object
        Get
            Return Parameters(0)
        End Get
        Set(ByVal value As Object)
            Parameters(0) = CDbl(value)
        End Set
    End Property

    Public Property Exponent() As Object
        Get
            Return Parameters(1)
        End Get
        Set(ByVal value As Object)
            Parameters(1) = CDbl(value)
        End Set
    End Property

    ''' <summary>
    ''' With a = 2, b = 3 and x = 2 the value is 2·8 = 16.
    ''' </summary>
    Public Overrides Function ValueAt(ByVal x As Double) As Double
        Dim a As Double = Parameters(0)
        Dim b As Double = Parameters(1)
        Return a * x ^ b
    End Function

    ''' <summary>
    ''' Derivative in x, a·b·x^(b−1); with the same numbers it is 2·3·4 = 24.
    ''' </summary>
    Public Overrides Function SlopeAt(ByVal x As Double) As Double
        Dim a As Double = Parameters(0)
        Dim b As Double = Parameters(1)
        Return (a * b * x ^ (b - 1.0))
    End Function

    ''' <summary>
    ''' Fills ∂y/∂a = x^b and ∂y/∂b = a·ln(x)·x^b, reusing the first result. Math.Log gives NaN for
    ''' negative x and negative infinity at zero, so the second entry is finite only for x &gt; 0.
    ''' </summary>
    Public Overrides Sub FillPartialDerivatives(ByVal x As Double, ByVal derivatives As GeneralVector)
        Dim a As Double = Parameters(0)
        Dim b As Double = Parameters(1)
        derivatives(0) = x ^ b
        derivatives(1) = a * Math.Log(x) * derivatives(0)
    End Sub

End Class
#End Region
