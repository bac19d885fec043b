Partial Class FoxCurveFitForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FoxCurveFitForm))
        Me.cboRaster = New System.Windows.Forms.ComboBox
        Me.btnAddRaster = New System.Windows.Forms.Button
        Me.lblRaster = New System.Windows.Forms.Label
        Me.dgvInputs = New System.Windows.Forms.DataGridView
        Me.colInputXValue = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colInputsRastername = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colInputsCboIndex = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DS = New System.Data.DataSet
        Me.dtRasterInputs = New System.Data.DataTable
        Me.dcRasterName = New System.Data.DataColumn
        Me.dcIndependentValue = New System.Data.DataColumn
        Me.dcCboIndex = New System.Data.DataColumn
        Me.dtResiduals = New System.Data.DataTable
        Me.dcResidualCheck = New System.Data.DataColumn
        Me.dcResidualName = New System.Data.DataColumn
        Me.dtFit = New System.Data.DataTable
        Me.dcFitName = New System.Data.DataColumn
        Me.dcFitLowerBound = New System.Data.DataColumn
        Me.dcFitUpperBound = New System.Data.DataColumn
        Me.dcFitInitialValue = New System.Data.DataColumn
        Me.dtParameters = New System.Data.DataTable
        Me.dcParmName = New System.Data.DataColumn
        Me.dcParmValue = New System.Data.DataColumn
        Me.dcParmSE = New System.Data.DataColumn
        Me.dcParmPVal = New System.Data.DataColumn
        Me.dcParmTStat = New System.Data.DataColumn
        Me.radLinear = New System.Windows.Forms.RadioButton
        Me.TC = New System.Windows.Forms.TabControl
        Me.pgInput = New System.Windows.Forms.TabPage
        Me.btnAddAllRasters = New System.Windows.Forms.Button
        Me.pgFunction = New System.Windows.Forms.TabPage
        Me.gbxFunction = New System.Windows.Forms.GroupBox
        Me.panFunction = New System.Windows.Forms.Panel
        Me.radExponential = New System.Windows.Forms.RadioButton
        Me.radFourParmLogistic = New System.Windows.Forms.RadioButton
        Me.radPower = New System.Windows.Forms.RadioButton
        Me.tbxDegrees = New System.Windows.Forms.TextBox
        Me.radPolynomial = New System.Windows.Forms.RadioButton
        Me.lbldegrees = New System.Windows.Forms.Label
        Me.pbxExponential = New System.Windows.Forms.PictureBox
        Me.pbxLinear = New System.Windows.Forms.PictureBox
        Me.pbxPolynomial = New System.Windows.Forms.PictureBox
        Me.pbxPower = New System.Windows.Forms.PictureBox
        Me.pbxLog = New System.Windows.Forms.PictureBox
        Me.pgFit = New System.Windows.Forms.TabPage
        Me.gbxTolerance = New System.Windows.Forms.GroupBox
        Me.chkRequireConvergence = New System.Windows.Forms.CheckBox
        Me.cboConvergenceCriteria = New System.Windows.Forms.ComboBox
        Me.lblConvergenceCriterion = New System.Windows.Forms.Label
        Me.tbxRelTolerance = New System.Windows.Forms.TextBox
        Me.lblRelTolerance = New System.Windows.Forms.Label
        Me.tbxAbsTolerance = New System.Windows.Forms.TextBox
        Me.lblAbsTolerance = New System.Windows.Forms.Label
        Me.gbxIterations = New System.Windows.Forms.GroupBox
        Me.tbxIterationsMax = New System.Windows.Forms.TextBox
        Me.tbxIterationsMin = New System.Windows.Forms.TextBox
        Me.lblMin = New System.Windows.Forms.Label
        Me.lblMax = New System.Windows.Forms.Label
        Me.gbxParameters = New System.Windows.Forms.GroupBox
        Me.dgvFit = New System.Windows.Forms.DataGridView
        Me.colFitName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colFitLowerBound = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colFitUpperBound = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colFitInitialValue = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.pgOutput = New System.Windows.Forms.TabPage
        Me.gbxOutputs = New System.Windows.Forms.GroupBox
        Me.panOutputs = New System.Windows.Forms.Panel
        Me.chkResSumSquares = New System.Windows.Forms.CheckBox
        Me.tbxNoData = New System.Windows.Forms.TextBox
        Me.lblNoData = New System.Windows.Forms.Label
        Me.dgvResidualErrors = New System.Windows.Forms.DataGridView
        Me.colResidualCheck = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.colResidualName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.lblResidual = New System.Windows.Forms.Label
        Me.radDouble = New System.Windows.Forms.RadioButton
        Me.lblPrecision = New System.Windows.Forms.Label
        Me.radSingle = New System.Windows.Forms.RadioButton
        Me.dgvParameters = New System.Windows.Forms.DataGridView
        Me.colParmName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colParmValue = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.colParmSE = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.colParmPVal = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.colParmTStat = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.lblParameters = New System.Windows.Forms.Label
        Me.chkStandardError = New System.Windows.Forms.CheckBox
        Me.chkAIC = New System.Windows.Forms.CheckBox
        Me.chkBayesianInformationCriterion = New System.Windows.Forms.CheckBox
        Me.chkLogLiklihood = New System.Windows.Forms.CheckBox
        Me.chkPValue = New System.Windows.Forms.CheckBox
        Me.chkFStatistic = New System.Windows.Forms.CheckBox
        Me.chkCV = New System.Windows.Forms.CheckBox
        Me.chkAdjustedRSquared = New System.Windows.Forms.CheckBox
        Me.chkRSquared = New System.Windows.Forms.CheckBox
        Me.gbxDirectory = New System.Windows.Forms.GroupBox
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.tbxDir = New System.Windows.Forms.TextBox
        Me.pgSettings = New System.Windows.Forms.TabPage
        Me.tbxSettings = New System.Windows.Forms.RichTextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.PBRow = New System.Windows.Forms.ProgressBar
        Me.tbxMsg = New System.Windows.Forms.TextBox
        Me.FBD = New System.Windows.Forms.FolderBrowserDialog
        Me.PBColumn = New System.Windows.Forms.ProgressBar
        Me.PBAnalysis = New System.Windows.Forms.ProgressBar
        Me.lblSettingsProgressColumn = New System.Windows.Forms.Label
        Me.lblSettingsProgressRow = New System.Windows.Forms.Label
        Me.lblSettingsProgressAnalysis = New System.Windows.Forms.Label
        Me.lblSettingsProgressColumnLable = New System.Windows.Forms.Label
        Me.lblSettingsProgressRowLabel = New System.Windows.Forms.Label
        Me.lblSettingsProgresAnalysisLabel = New System.Windows.Forms.Label
        CType(Me.dgvInputs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtRasterInputs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtResiduals, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtFit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtParameters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TC.SuspendLayout()
        Me.pgInput.SuspendLayout()
        Me.pgFunction.SuspendLayout()
        Me.gbxFunction.SuspendLayout()
        Me.panFunction.SuspendLayout()
        CType(Me.pbxExponential, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxLinear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxPolynomial, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxPower, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pgFit.SuspendLayout()
        Me.gbxTolerance.SuspendLayout()
        Me.gbxIterations.SuspendLayout()
        Me.gbxParameters.SuspendLayout()
        CType(Me.dgvFit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pgOutput.SuspendLayout()
        Me.gbxOutputs.SuspendLayout()
        Me.panOutputs.SuspendLayout()
        CType(Me.dgvResidualErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvParameters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxDirectory.SuspendLayout()
        Me.pgSettings.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboRaster
        '
        Me.cboRaster.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboRaster.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRaster.FormattingEnabled = True
        Me.cboRaster.Location = New System.Drawing.Point(6, 22)
        Me.cboRaster.MaxDropDownItems = 100
        Me.cboRaster.Name = "cboRaster"
        Me.cboRaster.Size = New System.Drawing.Size(312, 21)
        Me.cboRaster.TabIndex = 0
        '
        'btnAddRaster
        '
        Me.btnAddRaster.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddRaster.Location = New System.Drawing.Point(324, 20)
        Me.btnAddRaster.Name = "btnAddRaster"
        Me.btnAddRaster.Size = New System.Drawing.Size(26, 23)
        Me.btnAddRaster.TabIndex = 1
        Me.btnAddRaster.Text = "+"
        Me.btnAddRaster.UseVisualStyleBackColor = True
        '
        'lblRaster
        '
        Me.lblRaster.AutoSize = True
        Me.lblRaster.Location = New System.Drawing.Point(6, 7)
        Me.lblRaster.Name = "lblRaster"
        Me.lblRaster.Size = New System.Drawing.Size(89, 13)
        Me.lblRaster.TabIndex = 2
        Me.lblRaster.Text = "Add Raster Layer"
        '
        'dgvInputs
        '
        Me.dgvInputs.AllowUserToAddRows = False
        Me.dgvInputs.AllowUserToResizeRows = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.Silver
        Me.dgvInputs.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvInputs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvInputs.AutoGenerateColumns = False
        Me.dgvInputs.BackgroundColor = System.Drawing.SystemColors.ControlDarkDark
        Me.dgvInputs.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvInputs.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colInputXValue, Me.colInputsRastername, Me.colInputsCboIndex})
        Me.dgvInputs.DataMember = "RasterInputs"
        Me.dgvInputs.DataSource = Me.DS
        Me.dgvInputs.Location = New System.Drawing.Point(6, 49)
        Me.dgvInputs.Name = "dgvInputs"
        Me.dgvInputs.RowHeadersWidth = 30
        Me.dgvInputs.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvInputs.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvInputs.Size = New System.Drawing.Size(390, 275)
        Me.dgvInputs.TabIndex = 3
        '
        'colInputXValue
        '
        Me.colInputXValue.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colInputXValue.DataPropertyName = "Independent Value"
        Me.colInputXValue.FillWeight = 50.0!
        Me.colInputXValue.HeaderText = "X Values"
        Me.colInputXValue.Name = "colInputXValue"
        '
        'colInputsRastername
        '
        Me.colInputsRastername.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colInputsRastername.DataPropertyName = "RasterName"
        Me.colInputsRastername.FillWeight = 50.0!
        Me.colInputsRastername.HeaderText = "Y Values"
        Me.colInputsRastername.Name = "colInputsRastername"
        Me.colInputsRastername.ReadOnly = True
        '
        'colInputsCboIndex
        '
        Me.colInputsCboIndex.DataPropertyName = "CboIndex"
        Me.colInputsCboIndex.HeaderText = "Index"
        Me.colInputsCboIndex.Name = "colInputsCboIndex"
        Me.colInputsCboIndex.ReadOnly = True
        Me.colInputsCboIndex.Visible = False
        '
        'DS
        '
        Me.DS.DataSetName = "NewDataSet"
        Me.DS.Tables.AddRange(New System.Data.DataTable() {Me.dtRasterInputs, Me.dtResiduals, Me.dtFit, Me.dtParameters})
        '
        'dtRasterInputs
        '
        Me.dtRasterInputs.Columns.AddRange(New System.Data.DataColumn() {Me.dcRasterName, Me.dcIndependentValue, Me.dcCboIndex})
        Me.dtRasterInputs.TableName = "RasterInputs"
        '
        'dcRasterName
        '
        Me.dcRasterName.AllowDBNull = False
        Me.dcRasterName.ColumnName = "RasterName"
        '
        'dcIndependentValue
        '
        Me.dcIndependentValue.ColumnName = "Independent Value"
        '
        'dcCboIndex
        '
        Me.dcCboIndex.ColumnName = "cboIndex"
        Me.dcCboIndex.DataType = GetType(Integer)
        '
        'dtResiduals
        '
        Me.dtResiduals.Columns.AddRange(New System.Data.DataColumn() {Me.dcResidualCheck, Me.dcResidualName})
        Me.dtResiduals.TableName = "Residuals"
        '
        'dcResidualCheck
        '
        Me.dcResidualCheck.Caption = ""
        Me.dcResidualCheck.ColumnName = "colResidualCheck"
        Me.dcResidualCheck.DataType = GetType(Boolean)
        '
        'dcResidualName
        '
        Me.dcResidualName.Caption = "Residual Error"
        Me.dcResidualName.ColumnName = "colResidualName"
        Me.dcResidualName.ReadOnly = True
        '
        'dtFit
        '
        Me.dtFit.Columns.AddRange(New System.Data.DataColumn() {Me.dcFitName, Me.dcFitLowerBound, Me.dcFitUpperBound, Me.dcFitInitialValue})
        Me.dtFit.TableName = "Fit"
        '
        'dcFitName
        '
        Me.dcFitName.Caption = "Name"
        Me.dcFitName.ColumnName = "colFitName"
        '
        'dcFitLowerBound
        '
        Me.dcFitLowerBound.Caption = "Lower Bound"
        Me.dcFitLowerBound.ColumnName = "colFitLowerBound"
        '
        'dcFitUpperBound
        '
        Me.dcFitUpperBound.Caption = "Upper Bound"
        Me.dcFitUpperBound.ColumnName = "colFitUpperBound"
        '
        'dcFitInitialValue
        '
        Me.dcFitInitialValue.Caption = "Initial Value"
        Me.dcFitInitialValue.ColumnName = "colFitInitialValue"
        '
        'dtParameters
        '
        Me.dtParameters.Columns.AddRange(New System.Data.DataColumn() {Me.dcParmName, Me.dcParmValue, Me.dcParmSE, Me.dcParmPVal, Me.dcParmTStat})
        Me.dtParameters.TableName = "Parameters"
        '
        'dcParmName
        '
        Me.dcParmName.ColumnName = "colParmName"
        Me.dcParmName.ReadOnly = True
        '
        'dcParmValue
        '
        Me.dcParmValue.Caption = "Value"
        Me.dcParmValue.ColumnName = "colParmValue"
        Me.dcParmValue.DataType = GetType(Boolean)
        '
        'dcParmSE
        '
        Me.dcParmSE.Caption = "Standard Error"
        Me.dcParmSE.ColumnName = "colParmSE"
        Me.dcParmSE.DataType = GetType(Boolean)
        '
        'dcParmPVal
        '
        Me.dcParmPVal.Caption = "P Value"
        Me.dcParmPVal.ColumnName = "colParmPVal"
        Me.dcParmPVal.DataType = GetType(Boolean)
        '
        'dcParmTStat
        '
        Me.dcParmTStat.Caption = "T-Statistic"
        Me.dcParmTStat.ColumnName = "colParmTStat"
        Me.dcParmTStat.DataType = GetType(Boolean)
        '
        'radLinear
        '
        Me.radLinear.AutoSize = True
        Me.radLinear.Checked = True
        Me.radLinear.Location = New System.Drawing.Point(6, 163)
        Me.radLinear.Name = "radLinear"
        Me.radLinear.Size = New System.Drawing.Size(54, 17)
        Me.radLinear.TabIndex = 6
        Me.radLinear.TabStop = True
        Me.radLinear.Text = "Linear"
        Me.radLinear.UseVisualStyleBackColor = True
        '
        'TC
        '
        Me.TC.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TC.Controls.Add(Me.pgInput)
        Me.TC.Controls.Add(Me.pgFunction)
        Me.TC.Controls.Add(Me.pgFit)
        Me.TC.Controls.Add(Me.pgOutput)
        Me.TC.Controls.Add(Me.pgSettings)
        Me.TC.Location = New System.Drawing.Point(0, 0)
        Me.TC.Name = "TC"
        Me.TC.SelectedIndex = 0
        Me.TC.Size = New System.Drawing.Size(410, 356)
        Me.TC.TabIndex = 7
        '
        'pgInput
        '
        Me.pgInput.BackColor = System.Drawing.Color.Transparent
        Me.pgInput.Controls.Add(Me.btnAddAllRasters)
        Me.pgInput.Controls.Add(Me.cboRaster)
        Me.pgInput.Controls.Add(Me.btnAddRaster)
        Me.pgInput.Controls.Add(Me.dgvInputs)
        Me.pgInput.Controls.Add(Me.lblRaster)
        Me.pgInput.Location = New System.Drawing.Point(4, 22)
        Me.pgInput.Name = "pgInput"
        Me.pgInput.Padding = New System.Windows.Forms.Padding(3)
        Me.pgInput.Size = New System.Drawing.Size(402, 330)
        Me.pgInput.TabIndex = 0
        Me.pgInput.Text = "Input"
        Me.pgInput.UseVisualStyleBackColor = True
        '
        'btnAddAllRasters
        '
        Me.btnAddAllRasters.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddAllRasters.Location = New System.Drawing.Point(356, 20)
        Me.btnAddAllRasters.Name = "btnAddAllRasters"
        Me.btnAddAllRasters.Size = New System.Drawing.Size(40, 23)
        Me.btnAddAllRasters.TabIndex = 4
        Me.btnAddAllRasters.Text = "+ All"
        Me.btnAddAllRasters.UseVisualStyleBackColor = True
        '
        'pgFunction
        '
        Me.pgFunction.BackColor = System.Drawing.Color.Transparent
        Me.pgFunction.Controls.Add(Me.gbxFunction)
        Me.pgFunction.Location = New System.Drawing.Point(4, 22)
        Me.pgFunction.Name = "pgFunction"
        Me.pgFunction.Padding = New System.Windows.Forms.Padding(3)
        Me.pgFunction.Size = New System.Drawing.Size(402, 330)
        Me.pgFunction.TabIndex = 1
        Me.pgFunction.Text = "Function"
        Me.pgFunction.UseVisualStyleBackColor = True
        '
        'gbxFunction
        '
        Me.gbxFunction.BackColor = System.Drawing.Color.Transparent
        Me.gbxFunction.Controls.Add(Me.panFunction)
        Me.gbxFunction.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbxFunction.Location = New System.Drawing.Point(3, 3)
        Me.gbxFunction.Name = "gbxFunction"
        Me.gbxFunction.Size = New System.Drawing.Size(396, 324)
        Me.gbxFunction.TabIndex = 7
        Me.gbxFunction.TabStop = False
        Me.gbxFunction.Text = "Fit data points to the following curve:"
        '
        'panFunction
        '
        Me.panFunction.AutoScroll = True
        Me.panFunction.BackColor = System.Drawing.Color.Transparent
        Me.panFunction.Controls.Add(Me.radExponential)
        Me.panFunction.Controls.Add(Me.radFourParmLogistic)
        Me.panFunction.Controls.Add(Me.radPower)
        Me.panFunction.Controls.Add(Me.radLinear)
        Me.panFunction.Controls.Add(Me.tbxDegrees)
        Me.panFunction.Controls.Add(Me.radPolynomial)
        Me.panFunction.Controls.Add(Me.lbldegrees)
        Me.panFunction.Controls.Add(Me.pbxExponential)
        Me.panFunction.Controls.Add(Me.pbxLinear)
        Me.panFunction.Controls.Add(Me.pbxPolynomial)
        Me.panFunction.Controls.Add(Me.pbxPower)
        Me.panFunction.Controls.Add(Me.pbxLog)
        Me.panFunction.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panFunction.Location = New System.Drawing.Point(3, 16)
        Me.panFunction.Name = "panFunction"
        Me.panFunction.Size = New System.Drawing.Size(390, 305)
        Me.panFunction.TabIndex = 14
        '
        'radExponential
        '
        Me.radExponential.AutoSize = True
        Me.radExponential.Location = New System.Drawing.Point(6, 5)
        Me.radExponential.Name = "radExponential"
        Me.radExponential.Size = New System.Drawing.Size(80, 17)
        Me.radExponential.TabIndex = 11
        Me.radExponential.Text = "Exponential"
        Me.radExponential.UseVisualStyleBackColor = True
        '
        'radFourParmLogistic
        '
        Me.radFourParmLogistic.AutoSize = True
        Me.radFourParmLogistic.Location = New System.Drawing.Point(6, 66)
        Me.radFourParmLogistic.Name = "radFourParmLogistic"
        Me.radFourParmLogistic.Size = New System.Drawing.Size(136, 17)
        Me.radFourParmLogistic.TabIndex = 13
        Me.radFourParmLogistic.Text = "Four Parameter Logistic"
        Me.radFourParmLogistic.UseVisualStyleBackColor = True
        '
        'radPower
        '
        Me.radPower.AutoSize = True
        Me.radPower.Location = New System.Drawing.Point(6, 298)
        Me.radPower.Name = "radPower"
        Me.radPower.Size = New System.Drawing.Size(55, 17)
        Me.radPower.TabIndex = 12
        Me.radPower.Text = "Power"
        Me.radPower.UseVisualStyleBackColor = True
        '
        'tbxDegrees
        '
        Me.tbxDegrees.Location = New System.Drawing.Point(92, 227)
        Me.tbxDegrees.Name = "tbxDegrees"
        Me.tbxDegrees.Size = New System.Drawing.Size(22, 20)
        Me.tbxDegrees.TabIndex = 10
        Me.tbxDegrees.Text = "2"
        '
        'radPolynomial
        '
        Me.radPolynomial.AutoSize = True
        Me.radPolynomial.Location = New System.Drawing.Point(6, 228)
        Me.radPolynomial.Name = "radPolynomial"
        Me.radPolynomial.Size = New System.Drawing.Size(87, 17)
        Me.radPolynomial.TabIndex = 7
        Me.radPolynomial.Text = "Polynomial of"
        Me.radPolynomial.UseVisualStyleBackColor = True
        '
        'lbldegrees
        '
        Me.lbldegrees.AutoSize = True
        Me.lbldegrees.Location = New System.Drawing.Point(117, 230)
        Me.lbldegrees.Name = "lbldegrees"
        Me.lbldegrees.Size = New System.Drawing.Size(45, 13)
        Me.lbldegrees.TabIndex = 9
        Me.lbldegrees.Text = "degrees"
        '
        'pbxExponential
        '
        Me.pbxExponential.Image = My.Resources.Resources.exponential_eq
        Me.pbxExponential.Location = New System.Drawing.Point(27, 28)
        Me.pbxExponential.Name = "pbxExponential"
        Me.pbxExponential.Size = New System.Drawing.Size(66, 34)
        Me.pbxExponential.TabIndex = 14
        Me.pbxExponential.TabStop = False
        '
        'pbxLinear
        '
        Me.pbxLinear.ErrorImage = Nothing
        Me.pbxLinear.Image = My.Resources.Resources.linear_eq
        Me.pbxLinear.InitialImage = Nothing
        Me.pbxLinear.Location = New System.Drawing.Point(27, 186)
        Me.pbxLinear.Name = "pbxLinear"
        Me.pbxLinear.Size = New System.Drawing.Size(87, 32)
        Me.pbxLinear.TabIndex = 15
        Me.pbxLinear.TabStop = False
        '
        'pbxPolynomial
        '
        Me.pbxPolynomial.Image = My.Resources.Resources.polynomial_eq
        Me.pbxPolynomial.Location = New System.Drawing.Point(27, 251)
        Me.pbxPolynomial.Name = "pbxPolynomial"
        Me.pbxPolynomial.Size = New System.Drawing.Size(358, 41)
        Me.pbxPolynomial.TabIndex = 17
        Me.pbxPolynomial.TabStop = False
        '
        'pbxPower
        '
        Me.pbxPower.Image = My.Resources.Resources.power_law_eq
        Me.pbxPower.Location = New System.Drawing.Point(27, 320)
        Me.pbxPower.Name = "pbxPower"
        Me.pbxPower.Size = New System.Drawing.Size(48, 34)
        Me.pbxPower.TabIndex = 18
        Me.pbxPower.TabStop = False
        '
        'pbxLog
        '
        Me.pbxLog.Image = My.Resources.Resources.logistic_eq
        Me.pbxLog.Location = New System.Drawing.Point(27, 89)
        Me.pbxLog.Name = "pbxLog"
        Me.pbxLog.Size = New System.Drawing.Size(155, 83)
        Me.pbxLog.TabIndex = 16
        Me.pbxLog.TabStop = False
        '
        'pgFit
        '
        Me.pgFit.Controls.Add(Me.gbxTolerance)
        Me.pgFit.Controls.Add(Me.gbxIterations)
        Me.pgFit.Controls.Add(Me.gbxParameters)
        Me.pgFit.Location = New System.Drawing.Point(4, 22)
        Me.pgFit.Name = "pgFit"
        Me.pgFit.Size = New System.Drawing.Size(402, 330)
        Me.pgFit.TabIndex = 4
        Me.pgFit.Text = "Nonlinear Optimization"
        Me.pgFit.UseVisualStyleBackColor = True
        '
        'gbxTolerance
        '
        Me.gbxTolerance.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxTolerance.Controls.Add(Me.chkRequireConvergence)
        Me.gbxTolerance.Controls.Add(Me.cboConvergenceCriteria)
        Me.gbxTolerance.Controls.Add(Me.lblConvergenceCriterion)
        Me.gbxTolerance.Controls.Add(Me.tbxRelTolerance)
        Me.gbxTolerance.Controls.Add(Me.lblRelTolerance)
        Me.gbxTolerance.Controls.Add(Me.tbxAbsTolerance)
        Me.gbxTolerance.Controls.Add(Me.lblAbsTolerance)
        Me.gbxTolerance.Location = New System.Drawing.Point(3, 227)
        Me.gbxTolerance.Name = "gbxTolerance"
        Me.gbxTolerance.Size = New System.Drawing.Size(396, 106)
        Me.gbxTolerance.TabIndex = 2
        Me.gbxTolerance.TabStop = False
        Me.gbxTolerance.Text = "Tolerances and Convergence Criteria"
        '
        'chkRequireConvergence
        '
        Me.chkRequireConvergence.AutoSize = True
        Me.chkRequireConvergence.Location = New System.Drawing.Point(11, 74)
        Me.chkRequireConvergence.Name = "chkRequireConvergence"
        Me.chkRequireConvergence.Size = New System.Drawing.Size(130, 17)
        Me.chkRequireConvergence.TabIndex = 13
        Me.chkRequireConvergence.Text = "Require Convergence"
        Me.chkRequireConvergence.UseVisualStyleBackColor = True
        '
        'cboConvergenceCriteria
        '
        Me.cboConvergenceCriteria.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboConvergenceCriteria.FormattingEnabled = True
        Me.cboConvergenceCriteria.Items.AddRange(New Object() {"Default", "Within Absolute Tolerance ", "Within Relative Tolerance", "Within Either Tolerance"})
        Me.cboConvergenceCriteria.Location = New System.Drawing.Point(123, 46)
        Me.cboConvergenceCriteria.Name = "cboConvergenceCriteria"
        Me.cboConvergenceCriteria.Size = New System.Drawing.Size(254, 21)
        Me.cboConvergenceCriteria.TabIndex = 12
        '
        'lblConvergenceCriterion
        '
        Me.lblConvergenceCriterion.AutoSize = True
        Me.lblConvergenceCriterion.Location = New System.Drawing.Point(8, 49)
        Me.lblConvergenceCriterion.Name = "lblConvergenceCriterion"
        Me.lblConvergenceCriterion.Size = New System.Drawing.Size(109, 13)
        Me.lblConvergenceCriterion.TabIndex = 11
        Me.lblConvergenceCriterion.Text = "Convergence Criteria:"
        '
        'tbxRelTolerance
        '
        Me.tbxRelTolerance.Location = New System.Drawing.Point(308, 19)
        Me.tbxRelTolerance.Name = "tbxRelTolerance"
        Me.tbxRelTolerance.Size = New System.Drawing.Size(69, 20)
        Me.tbxRelTolerance.TabIndex = 10
        Me.tbxRelTolerance.Text = "Default"
        '
        'lblRelTolerance
        '
        Me.lblRelTolerance.AutoSize = True
        Me.lblRelTolerance.Location = New System.Drawing.Point(200, 22)
        Me.lblRelTolerance.Name = "lblRelTolerance"
        Me.lblRelTolerance.Size = New System.Drawing.Size(100, 13)
        Me.lblRelTolerance.TabIndex = 9
        Me.lblRelTolerance.Text = "Relative Tolerance:"
        '
        'tbxAbsTolerance
        '
        Me.tbxAbsTolerance.Location = New System.Drawing.Point(116, 19)
        Me.tbxAbsTolerance.Name = "tbxAbsTolerance"
        Me.tbxAbsTolerance.Size = New System.Drawing.Size(69, 20)
        Me.tbxAbsTolerance.TabIndex = 8
        Me.tbxAbsTolerance.Text = "Default"
        '
        'lblAbsTolerance
        '
        Me.lblAbsTolerance.AutoSize = True
        Me.lblAbsTolerance.Location = New System.Drawing.Point(8, 22)
        Me.lblAbsTolerance.Name = "lblAbsTolerance"
        Me.lblAbsTolerance.Size = New System.Drawing.Size(102, 13)
        Me.lblAbsTolerance.TabIndex = 7
        Me.lblAbsTolerance.Text = "Absolute Tolerance:"
        '
        'gbxIterations
        '
        Me.gbxIterations.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxIterations.Controls.Add(Me.tbxIterationsMax)
        Me.gbxIterations.Controls.Add(Me.tbxIterationsMin)
        Me.gbxIterations.Controls.Add(Me.lblMin)
        Me.gbxIterations.Controls.Add(Me.lblMax)
        Me.gbxIterations.Location = New System.Drawing.Point(3, 171)
        Me.gbxIterations.Name = "gbxIterations"
        Me.gbxIterations.Size = New System.Drawing.Size(396, 50)
        Me.gbxIterations.TabIndex = 1
        Me.gbxIterations.TabStop = False
        Me.gbxIterations.Text = "Iterations"
        '
        'tbxIterationsMax
        '
        Me.tbxIterationsMax.Location = New System.Drawing.Point(213, 20)
        Me.tbxIterationsMax.Name = "tbxIterationsMax"
        Me.tbxIterationsMax.Size = New System.Drawing.Size(62, 20)
        Me.tbxIterationsMax.TabIndex = 7
        Me.tbxIterationsMax.Text = "Default"
        '
        'tbxIterationsMin
        '
        Me.tbxIterationsMin.Location = New System.Drawing.Point(74, 19)
        Me.tbxIterationsMin.Name = "tbxIterationsMin"
        Me.tbxIterationsMin.Size = New System.Drawing.Size(62, 20)
        Me.tbxIterationsMin.TabIndex = 4
        Me.tbxIterationsMin.Text = "Default"
        '
        'lblMin
        '
        Me.lblMin.AutoSize = True
        Me.lblMin.Location = New System.Drawing.Point(50, 23)
        Me.lblMin.Name = "lblMin"
        Me.lblMin.Size = New System.Drawing.Size(27, 13)
        Me.lblMin.TabIndex = 8
        Me.lblMin.Text = "Min:"
        '
        'lblMax
        '
        Me.lblMax.AutoSize = True
        Me.lblMax.Location = New System.Drawing.Point(186, 23)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(30, 13)
        Me.lblMax.TabIndex = 9
        Me.lblMax.Text = "Max:"
        '
        'gbxParameters
        '
        Me.gbxParameters.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxParameters.Controls.Add(Me.dgvFit)
        Me.gbxParameters.Location = New System.Drawing.Point(3, 3)
        Me.gbxParameters.Name = "gbxParameters"
        Me.gbxParameters.Size = New System.Drawing.Size(396, 164)
        Me.gbxParameters.TabIndex = 0
        Me.gbxParameters.TabStop = False
        Me.gbxParameters.Text = "Parameter Constraints and Initial Values"
        '
        'dgvFit
        '
        Me.dgvFit.AllowUserToAddRows = False
        Me.dgvFit.AllowUserToDeleteRows = False
        Me.dgvFit.AllowUserToResizeRows = False
        Me.dgvFit.AutoGenerateColumns = False
        Me.dgvFit.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFit.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colFitName, Me.colFitLowerBound, Me.colFitUpperBound, Me.colFitInitialValue})
        Me.dgvFit.DataMember = "Fit"
        Me.dgvFit.DataSource = Me.DS
        Me.dgvFit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvFit.Location = New System.Drawing.Point(3, 16)
        Me.dgvFit.Name = "dgvFit"
        Me.dgvFit.RowHeadersVisible = False
        Me.dgvFit.RowHeadersWidth = 30
        Me.dgvFit.Size = New System.Drawing.Size(390, 145)
        Me.dgvFit.TabIndex = 0
        '
        'colFitName
        '
        Me.colFitName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colFitName.DataPropertyName = "colFitName"
        Me.colFitName.FillWeight = 25.0!
        Me.colFitName.HeaderText = "Name"
        Me.colFitName.Name = "colFitName"
        Me.colFitName.ReadOnly = True
        Me.colFitName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        '
        'colFitLowerBound
        '
        Me.colFitLowerBound.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colFitLowerBound.DataPropertyName = "colFitLowerBound"
        Me.colFitLowerBound.FillWeight = 25.0!
        Me.colFitLowerBound.HeaderText = "Lower Bound"
        Me.colFitLowerBound.Name = "colFitLowerBound"
        Me.colFitLowerBound.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        '
        'colFitUpperBound
        '
        Me.colFitUpperBound.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colFitUpperBound.DataPropertyName = "colFitUpperBound"
        Me.colFitUpperBound.FillWeight = 25.0!
        Me.colFitUpperBound.HeaderText = "Upper Bound"
        Me.colFitUpperBound.Name = "colFitUpperBound"
        Me.colFitUpperBound.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        '
        'colFitInitialValue
        '
        Me.colFitInitialValue.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colFitInitialValue.DataPropertyName = "colFitInitialValue"
        Me.colFitInitialValue.FillWeight = 25.0!
        Me.colFitInitialValue.HeaderText = "Initial Value"
        Me.colFitInitialValue.Name = "colFitInitialValue"
        Me.colFitInitialValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        '
        'pgOutput
        '
        Me.pgOutput.BackColor = System.Drawing.Color.Transparent
        Me.pgOutput.Controls.Add(Me.gbxOutputs)
        Me.pgOutput.Controls.Add(Me.gbxDirectory)
        Me.pgOutput.Location = New System.Drawing.Point(4, 22)
        Me.pgOutput.Name = "pgOutput"
        Me.pgOutput.Size = New System.Drawing.Size(402, 330)
        Me.pgOutput.TabIndex = 2
        Me.pgOutput.Text = "Output"
        Me.pgOutput.UseVisualStyleBackColor = True
        '
        'gbxOutputs
        '
        Me.gbxOutputs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxOutputs.Controls.Add(Me.panOutputs)
        Me.gbxOutputs.Location = New System.Drawing.Point(3, 69)
        Me.gbxOutputs.Name = "gbxOutputs"
        Me.gbxOutputs.Size = New System.Drawing.Size(396, 258)
        Me.gbxOutputs.TabIndex = 4
        Me.gbxOutputs.TabStop = False
        Me.gbxOutputs.Text = "Desired Raster Outputs"
        '
        'panOutputs
        '
        Me.panOutputs.AutoScroll = True
        Me.panOutputs.BackColor = System.Drawing.Color.Transparent
        Me.panOutputs.Controls.Add(Me.chkResSumSquares)
        Me.panOutputs.Controls.Add(Me.tbxNoData)
        Me.panOutputs.Controls.Add(Me.lblNoData)
        Me.panOutputs.Controls.Add(Me.dgvResidualErrors)
        Me.panOutputs.Controls.Add(Me.lblResidual)
        Me.panOutputs.Controls.Add(Me.radDouble)
        Me.panOutputs.Controls.Add(Me.lblPrecision)
        Me.panOutputs.Controls.Add(Me.radSingle)
        Me.panOutputs.Controls.Add(Me.dgvParameters)
        Me.panOutputs.Controls.Add(Me.lblParameters)
        Me.panOutputs.Controls.Add(Me.chkStandardError)
        Me.panOutputs.Controls.Add(Me.chkAIC)
        Me.panOutputs.Controls.Add(Me.chkBayesianInformationCriterion)
        Me.panOutputs.Controls.Add(Me.chkLogLiklihood)
        Me.panOutputs.Controls.Add(Me.chkPValue)
        Me.panOutputs.Controls.Add(Me.chkFStatistic)
        Me.panOutputs.Controls.Add(Me.chkCV)
        Me.panOutputs.Controls.Add(Me.chkAdjustedRSquared)
        Me.panOutputs.Controls.Add(Me.chkRSquared)
        Me.panOutputs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panOutputs.Location = New System.Drawing.Point(3, 16)
        Me.panOutputs.Name = "panOutputs"
        Me.panOutputs.Padding = New System.Windows.Forms.Padding(5)
        Me.panOutputs.Size = New System.Drawing.Size(390, 239)
        Me.panOutputs.TabIndex = 0
        '
        'chkResSumSquares
        '
        Me.chkResSumSquares.AutoSize = True
        Me.chkResSumSquares.Location = New System.Drawing.Point(16, 588)
        Me.chkResSumSquares.Name = "chkResSumSquares"
        Me.chkResSumSquares.Size = New System.Drawing.Size(147, 17)
        Me.chkResSumSquares.TabIndex = 26
        Me.chkResSumSquares.Text = "Residual Sum Of Squares"
        Me.chkResSumSquares.UseVisualStyleBackColor = True
        '
        'tbxNoData
        '
        Me.tbxNoData.Location = New System.Drawing.Point(37, 63)
        Me.tbxNoData.Name = "tbxNoData"
        Me.tbxNoData.Size = New System.Drawing.Size(70, 20)
        Me.tbxNoData.TabIndex = 25
        Me.tbxNoData.Text = "-999999999"
        '
        'lblNoData
        '
        Me.lblNoData.AutoSize = True
        Me.lblNoData.Location = New System.Drawing.Point(13, 45)
        Me.lblNoData.Name = "lblNoData"
        Me.lblNoData.Size = New System.Drawing.Size(80, 13)
        Me.lblNoData.TabIndex = 24
        Me.lblNoData.Text = "No Data Value:"
        '
        'dgvResidualErrors
        '
        Me.dgvResidualErrors.AllowUserToAddRows = False
        Me.dgvResidualErrors.AllowUserToDeleteRows = False
        Me.dgvResidualErrors.AutoGenerateColumns = False
        Me.dgvResidualErrors.BackgroundColor = System.Drawing.SystemColors.ControlDarkDark
        Me.dgvResidualErrors.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvResidualErrors.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colResidualCheck, Me.colResidualName})
        Me.dgvResidualErrors.DataMember = "Residuals"
        Me.dgvResidualErrors.DataSource = Me.DS
        Me.dgvResidualErrors.Location = New System.Drawing.Point(16, 454)
        Me.dgvResidualErrors.Name = "dgvResidualErrors"
        Me.dgvResidualErrors.RowHeadersVisible = False
        Me.dgvResidualErrors.RowHeadersWidth = 30
        Me.dgvResidualErrors.Size = New System.Drawing.Size(318, 125)
        Me.dgvResidualErrors.TabIndex = 23
        '
        'colResidualCheck
        '
        Me.colResidualCheck.DataPropertyName = "colResidualCheck"
        Me.colResidualCheck.HeaderText = ""
        Me.colResidualCheck.Name = "colResidualCheck"
        Me.colResidualCheck.Width = 40
        '
        'colResidualName
        '
        Me.colResidualName.DataPropertyName = "colResidualName"
        Me.colResidualName.HeaderText = "Residual Error"
        Me.colResidualName.Name = "colResidualName"
        Me.colResidualName.ReadOnly = True
        Me.colResidualName.Width = 275
        '
        'lblResidual
        '
        Me.lblResidual.AutoSize = True
        Me.lblResidual.Location = New System.Drawing.Point(15, 432)
        Me.lblResidual.Name = "lblResidual"
        Me.lblResidual.Size = New System.Drawing.Size(81, 13)
        Me.lblResidual.TabIndex = 22
        Me.lblResidual.Text = "Residual Errors:"
        '
        'radDouble
        '
        Me.radDouble.AutoSize = True
        Me.radDouble.Location = New System.Drawing.Point(143, 25)
        Me.radDouble.Name = "radDouble"
        Me.radDouble.Size = New System.Drawing.Size(105, 17)
        Me.radDouble.TabIndex = 4
        Me.radDouble.Text = "Double Precision"
        Me.radDouble.UseVisualStyleBackColor = True
        '
        'lblPrecision
        '
        Me.lblPrecision.AutoSize = True
        Me.lblPrecision.Location = New System.Drawing.Point(13, 5)
        Me.lblPrecision.Name = "lblPrecision"
        Me.lblPrecision.Size = New System.Drawing.Size(128, 13)
        Me.lblPrecision.TabIndex = 21
        Me.lblPrecision.Text = "Output Product Precision:"
        '
        'radSingle
        '
        Me.radSingle.AutoSize = True
        Me.radSingle.Checked = True
        Me.radSingle.Location = New System.Drawing.Point(37, 25)
        Me.radSingle.Name = "radSingle"
        Me.radSingle.Size = New System.Drawing.Size(100, 17)
        Me.radSingle.TabIndex = 3
        Me.radSingle.TabStop = True
        Me.radSingle.Text = "Single Precision"
        Me.radSingle.UseVisualStyleBackColor = True
        '
        'dgvParameters
        '
        Me.dgvParameters.AllowUserToAddRows = False
        Me.dgvParameters.AllowUserToDeleteRows = False
        Me.dgvParameters.AutoGenerateColumns = False
        Me.dgvParameters.BackgroundColor = System.Drawing.SystemColors.ControlDarkDark
        Me.dgvParameters.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvParameters.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colParmName, Me.colParmValue, Me.colParmSE, Me.colParmPVal, Me.colParmTStat})
        Me.dgvParameters.DataMember = "Parameters"
        Me.dgvParameters.DataSource = Me.DS
        Me.dgvParameters.Location = New System.Drawing.Point(16, 271)
        Me.dgvParameters.Name = "dgvParameters"
        Me.dgvParameters.RowHeadersVisible = False
        Me.dgvParameters.RowHeadersWidth = 30
        Me.dgvParameters.Size = New System.Drawing.Size(318, 125)
        Me.dgvParameters.TabIndex = 19
        '
        'colParmName
        '
        Me.colParmName.DataPropertyName = "colParmName"
        Me.colParmName.HeaderText = "Name"
        Me.colParmName.Name = "colParmName"
        Me.colParmName.ReadOnly = True
        Me.colParmName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.colParmName.Width = 57
        '
        'colParmValue
        '
        Me.colParmValue.DataPropertyName = "colParmValue"
        Me.colParmValue.HeaderText = "Value"
        Me.colParmValue.Name = "colParmValue"
        Me.colParmValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.colParmValue.Width = 56
        '
        'colParmSE
        '
        Me.colParmSE.DataPropertyName = "colParmSE"
        Me.colParmSE.HeaderText = "Standard Error"
        Me.colParmSE.Name = "colParmSE"
        Me.colParmSE.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.colParmSE.Width = 72
        '
        'colParmPVal
        '
        Me.colParmPVal.DataPropertyName = "colParmPVal"
        Me.colParmPVal.HeaderText = "P Value"
        Me.colParmPVal.Name = "colParmPVal"
        Me.colParmPVal.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.colParmPVal.Width = 61
        '
        'colParmTStat
        '
        Me.colParmTStat.DataPropertyName = "colParmTStat"
        Me.colParmTStat.HeaderText = "T-Statistic"
        Me.colParmTStat.Name = "colParmTStat"
        Me.colParmTStat.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.colParmTStat.Width = 69
        '
        'lblParameters
        '
        Me.lblParameters.AutoSize = True
        Me.lblParameters.Location = New System.Drawing.Point(13, 252)
        Me.lblParameters.Name = "lblParameters"
        Me.lblParameters.Size = New System.Drawing.Size(63, 13)
        Me.lblParameters.TabIndex = 18
        Me.lblParameters.Text = "Parameters:"
        '
        'chkStandardError
        '
        Me.chkStandardError.AutoSize = True
        Me.chkStandardError.Location = New System.Drawing.Point(16, 611)
        Me.chkStandardError.Name = "chkStandardError"
        Me.chkStandardError.Size = New System.Drawing.Size(94, 17)
        Me.chkStandardError.TabIndex = 10
        Me.chkStandardError.Text = "Standard Error"
        Me.chkStandardError.UseVisualStyleBackColor = True
        '
        'chkAIC
        '
        Me.chkAIC.AutoSize = True
        Me.chkAIC.Location = New System.Drawing.Point(16, 112)
        Me.chkAIC.Name = "chkAIC"
        Me.chkAIC.Size = New System.Drawing.Size(181, 17)
        Me.chkAIC.TabIndex = 8
        Me.chkAIC.Text = "Akaike Information Criterion (AIC)"
        Me.chkAIC.UseVisualStyleBackColor = True
        '
        'chkBayesianInformationCriterion
        '
        Me.chkBayesianInformationCriterion.AutoSize = True
        Me.chkBayesianInformationCriterion.Location = New System.Drawing.Point(16, 135)
        Me.chkBayesianInformationCriterion.Name = "chkBayesianInformationCriterion"
        Me.chkBayesianInformationCriterion.Size = New System.Drawing.Size(191, 17)
        Me.chkBayesianInformationCriterion.TabIndex = 7
        Me.chkBayesianInformationCriterion.Text = "Bayesian Information Criterion (BIC)"
        Me.chkBayesianInformationCriterion.UseVisualStyleBackColor = True
        '
        'chkLogLiklihood
        '
        Me.chkLogLiklihood.AutoSize = True
        Me.chkLogLiklihood.Location = New System.Drawing.Point(16, 203)
        Me.chkLogLiklihood.Name = "chkLogLiklihood"
        Me.chkLogLiklihood.Size = New System.Drawing.Size(91, 17)
        Me.chkLogLiklihood.TabIndex = 6
        Me.chkLogLiklihood.Text = "Log-likelihood"
        Me.chkLogLiklihood.UseVisualStyleBackColor = True
        '
        'chkPValue
        '
        Me.chkPValue.AutoSize = True
        Me.chkPValue.Location = New System.Drawing.Point(16, 226)
        Me.chkPValue.Name = "chkPValue"
        Me.chkPValue.Size = New System.Drawing.Size(63, 17)
        Me.chkPValue.TabIndex = 4
        Me.chkPValue.Text = "P Value"
        Me.chkPValue.UseVisualStyleBackColor = True
        '
        'chkFStatistic
        '
        Me.chkFStatistic.AutoSize = True
        Me.chkFStatistic.Location = New System.Drawing.Point(16, 180)
        Me.chkFStatistic.Name = "chkFStatistic"
        Me.chkFStatistic.Size = New System.Drawing.Size(72, 17)
        Me.chkFStatistic.TabIndex = 3
        Me.chkFStatistic.Text = "F Statistic"
        Me.chkFStatistic.UseVisualStyleBackColor = True
        '
        'chkCV
        '
        Me.chkCV.AutoSize = True
        Me.chkCV.Location = New System.Drawing.Point(16, 158)
        Me.chkCV.Name = "chkCV"
        Me.chkCV.Size = New System.Drawing.Size(155, 17)
        Me.chkCV.TabIndex = 2
        Me.chkCV.Text = "Coefficient of Variation (CV)"
        Me.chkCV.UseVisualStyleBackColor = True
        '
        'chkAdjustedRSquared
        '
        Me.chkAdjustedRSquared.AutoSize = True
        Me.chkAdjustedRSquared.Location = New System.Drawing.Point(16, 89)
        Me.chkAdjustedRSquared.Name = "chkAdjustedRSquared"
        Me.chkAdjustedRSquared.Size = New System.Drawing.Size(121, 17)
        Me.chkAdjustedRSquared.TabIndex = 1
        Me.chkAdjustedRSquared.Text = "Adjusted R Squared"
        Me.chkAdjustedRSquared.UseVisualStyleBackColor = True
        '
        'chkRSquared
        '
        Me.chkRSquared.AutoSize = True
        Me.chkRSquared.Location = New System.Drawing.Point(16, 407)
        Me.chkRSquared.Name = "chkRSquared"
        Me.chkRSquared.Size = New System.Drawing.Size(77, 17)
        Me.chkRSquared.TabIndex = 0
        Me.chkRSquared.Text = "R Squared"
        Me.chkRSquared.UseVisualStyleBackColor = True
        '
        'gbxDirectory
        '
        Me.gbxDirectory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxDirectory.Controls.Add(Me.btnBrowse)
        Me.gbxDirectory.Controls.Add(Me.tbxDir)
        Me.gbxDirectory.Location = New System.Drawing.Point(3, 5)
        Me.gbxDirectory.Name = "gbxDirectory"
        Me.gbxDirectory.Size = New System.Drawing.Size(396, 58)
        Me.gbxDirectory.TabIndex = 3
        Me.gbxDirectory.TabStop = False
        Me.gbxDirectory.Text = "Directory"
        '
        'btnBrowse
        '
        Me.btnBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowse.Location = New System.Drawing.Point(309, 20)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(81, 25)
        Me.btnBrowse.TabIndex = 2
        Me.btnBrowse.Text = "Browse"
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'tbxDir
        '
        Me.tbxDir.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbxDir.BackColor = System.Drawing.SystemColors.Window
        Me.tbxDir.Location = New System.Drawing.Point(6, 23)
        Me.tbxDir.Name = "tbxDir"
        Me.tbxDir.ReadOnly = True
        Me.tbxDir.Size = New System.Drawing.Size(297, 20)
        Me.tbxDir.TabIndex = 0
        '
        'pgSettings
        '
        Me.pgSettings.BackColor = System.Drawing.SystemColors.Control
        Me.pgSettings.Controls.Add(Me.tbxSettings)
        Me.pgSettings.Location = New System.Drawing.Point(4, 22)
        Me.pgSettings.Name = "pgSettings"
        Me.pgSettings.Padding = New System.Windows.Forms.Padding(4)
        Me.pgSettings.Size = New System.Drawing.Size(402, 330)
        Me.pgSettings.TabIndex = 3
        Me.pgSettings.Text = "Settings Summary"
        '
        'tbxSettings
        '
        Me.tbxSettings.BackColor = System.Drawing.SystemColors.Window
        Me.tbxSettings.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbxSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbxSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxSettings.Location = New System.Drawing.Point(4, 4)
        Me.tbxSettings.Name = "tbxSettings"
        Me.tbxSettings.ReadOnly = True
        Me.tbxSettings.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.tbxSettings.Size = New System.Drawing.Size(394, 322)
        Me.tbxSettings.TabIndex = 0
        Me.tbxSettings.Text = ""
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(4, 457)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(402, 27)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'PBRow
        '
        Me.PBRow.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PBRow.Location = New System.Drawing.Point(81, 429)
        Me.PBRow.Name = "PBRow"
        Me.PBRow.Size = New System.Drawing.Size(325, 10)
        Me.PBRow.TabIndex = 9
        '
        'tbxMsg
        '
        Me.tbxMsg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbxMsg.BackColor = System.Drawing.SystemColors.Window
        Me.tbxMsg.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbxMsg.Location = New System.Drawing.Point(4, 362)
        Me.tbxMsg.Multiline = True
        Me.tbxMsg.Name = "tbxMsg"
        Me.tbxMsg.ReadOnly = True
        Me.tbxMsg.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbxMsg.Size = New System.Drawing.Size(402, 49)
        Me.tbxMsg.TabIndex = 10
        '
        'FBD
        '
        Me.FBD.Description = "Select an output directory, the tool will create a unique folder within this dir" & _
            "ectory with the naming convention: CF-#."
        Me.FBD.SelectedPath = "C:\Temp"
        '
        'PBColumn
        '
        Me.PBColumn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PBColumn.Location = New System.Drawing.Point(81, 416)
        Me.PBColumn.Name = "PBColumn"
        Me.PBColumn.Size = New System.Drawing.Size(325, 10)
        Me.PBColumn.TabIndex = 11
        '
        'PBAnalysis
        '
        Me.PBAnalysis.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PBAnalysis.Location = New System.Drawing.Point(81, 442)
        Me.PBAnalysis.Name = "PBAnalysis"
        Me.PBAnalysis.Size = New System.Drawing.Size(325, 10)
        Me.PBAnalysis.TabIndex = 12
        '
        'lblSettingsProgressColumn
        '
        Me.lblSettingsProgressColumn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSettingsProgressColumn.AutoSize = True
        Me.lblSettingsProgressColumn.BackColor = System.Drawing.SystemColors.Control
        Me.lblSettingsProgressColumn.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSettingsProgressColumn.Location = New System.Drawing.Point(57, 416)
        Me.lblSettingsProgressColumn.Name = "lblSettingsProgressColumn"
        Me.lblSettingsProgressColumn.Size = New System.Drawing.Size(16, 9)
        Me.lblSettingsProgressColumn.TabIndex = 13
        Me.lblSettingsProgressColumn.Text = "0%"
        Me.lblSettingsProgressColumn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSettingsProgressRow
        '
        Me.lblSettingsProgressRow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSettingsProgressRow.AutoSize = True
        Me.lblSettingsProgressRow.BackColor = System.Drawing.SystemColors.Control
        Me.lblSettingsProgressRow.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSettingsProgressRow.Location = New System.Drawing.Point(57, 428)
        Me.lblSettingsProgressRow.Margin = New System.Windows.Forms.Padding(0)
        Me.lblSettingsProgressRow.Name = "lblSettingsProgressRow"
        Me.lblSettingsProgressRow.Size = New System.Drawing.Size(16, 9)
        Me.lblSettingsProgressRow.TabIndex = 14
        Me.lblSettingsProgressRow.Text = "0%"
        Me.lblSettingsProgressRow.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSettingsProgressAnalysis
        '
        Me.lblSettingsProgressAnalysis.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSettingsProgressAnalysis.AutoSize = True
        Me.lblSettingsProgressAnalysis.BackColor = System.Drawing.SystemColors.Control
        Me.lblSettingsProgressAnalysis.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSettingsProgressAnalysis.Location = New System.Drawing.Point(57, 441)
        Me.lblSettingsProgressAnalysis.Margin = New System.Windows.Forms.Padding(0)
        Me.lblSettingsProgressAnalysis.Name = "lblSettingsProgressAnalysis"
        Me.lblSettingsProgressAnalysis.Size = New System.Drawing.Size(16, 9)
        Me.lblSettingsProgressAnalysis.TabIndex = 15
        Me.lblSettingsProgressAnalysis.Text = "0%"
        Me.lblSettingsProgressAnalysis.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSettingsProgressColumnLable
        '
        Me.lblSettingsProgressColumnLable.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSettingsProgressColumnLable.AutoSize = True
        Me.lblSettingsProgressColumnLable.BackColor = System.Drawing.SystemColors.Control
        Me.lblSettingsProgressColumnLable.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSettingsProgressColumnLable.Location = New System.Drawing.Point(2, 416)
        Me.lblSettingsProgressColumnLable.Margin = New System.Windows.Forms.Padding(0)
        Me.lblSettingsProgressColumnLable.Name = "lblSettingsProgressColumnLable"
        Me.lblSettingsProgressColumnLable.Size = New System.Drawing.Size(49, 9)
        Me.lblSettingsProgressColumnLable.TabIndex = 16
        Me.lblSettingsProgressColumnLable.Text = "Current Row"
        Me.lblSettingsProgressColumnLable.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSettingsProgressRowLabel
        '
        Me.lblSettingsProgressRowLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSettingsProgressRowLabel.AutoSize = True
        Me.lblSettingsProgressRowLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblSettingsProgressRowLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSettingsProgressRowLabel.Location = New System.Drawing.Point(2, 428)
        Me.lblSettingsProgressRowLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.lblSettingsProgressRowLabel.Name = "lblSettingsProgressRowLabel"
        Me.lblSettingsProgressRowLabel.Size = New System.Drawing.Size(53, 9)
        Me.lblSettingsProgressRowLabel.TabIndex = 17
        Me.lblSettingsProgressRowLabel.Text = "Current Ouput"
        Me.lblSettingsProgressRowLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSettingsProgresAnalysisLabel
        '
        Me.lblSettingsProgresAnalysisLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSettingsProgresAnalysisLabel.AutoSize = True
        Me.lblSettingsProgresAnalysisLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblSettingsProgresAnalysisLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSettingsProgresAnalysisLabel.Location = New System.Drawing.Point(2, 441)
        Me.lblSettingsProgresAnalysisLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.lblSettingsProgresAnalysisLabel.Name = "lblSettingsProgresAnalysisLabel"
        Me.lblSettingsProgresAnalysisLabel.Size = New System.Drawing.Size(53, 9)
        Me.lblSettingsProgresAnalysisLabel.TabIndex = 18
        Me.lblSettingsProgresAnalysisLabel.Text = "Total Analysis"
        Me.lblSettingsProgresAnalysisLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FoxCurveFitForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(409, 487)
        Me.Controls.Add(Me.lblSettingsProgresAnalysisLabel)
        Me.Controls.Add(Me.lblSettingsProgressRowLabel)
        Me.Controls.Add(Me.lblSettingsProgressColumnLable)
        Me.Controls.Add(Me.lblSettingsProgressAnalysis)
        Me.Controls.Add(Me.lblSettingsProgressRow)
        Me.Controls.Add(Me.lblSettingsProgressColumn)
        Me.Controls.Add(Me.PBAnalysis)
        Me.Controls.Add(Me.PBColumn)
        Me.Controls.Add(Me.tbxMsg)
        Me.Controls.Add(Me.PBRow)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.TC)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(425, 525)
        Me.Name = "FoxCurveFitForm"
        Me.Text = "  Curve Fit"
        CType(Me.dgvInputs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtRasterInputs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtResiduals, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtFit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtParameters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TC.ResumeLayout(False)
        Me.pgInput.ResumeLayout(False)
        Me.pgInput.PerformLayout()
        Me.pgFunction.ResumeLayout(False)
        Me.gbxFunction.ResumeLayout(False)
        Me.panFunction.ResumeLayout(False)
        Me.panFunction.PerformLayout()
        CType(Me.pbxExponential, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxLinear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxPolynomial, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxPower, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pgFit.ResumeLayout(False)
        Me.gbxTolerance.ResumeLayout(False)
        Me.gbxTolerance.PerformLayout()
        Me.gbxIterations.ResumeLayout(False)
        Me.gbxIterations.PerformLayout()
        Me.gbxParameters.ResumeLayout(False)
        CType(Me.dgvFit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pgOutput.ResumeLayout(False)
        Me.gbxOutputs.ResumeLayout(False)
        Me.panOutputs.ResumeLayout(False)
        Me.panOutputs.PerformLayout()
        CType(Me.dgvResidualErrors, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvParameters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxDirectory.ResumeLayout(False)
        Me.gbxDirectory.PerformLayout()
        Me.pgSettings.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
