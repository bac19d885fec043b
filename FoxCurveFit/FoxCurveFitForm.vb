' Holds the designer-generated half of the curve-fit form: the control fields it exposes and the
' form's shared state, covering input, parameter, residual and progress grids and labels,
' tolerance and no-data settings, and DoEvents timing. Dispose frees the designer's component
' container before handing off to the base Form.
Option Strict On
Option Explicit On

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports System.IO

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FoxCurveFitForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base Form is still disposed even if disposing the
        ' component container throws.
        Try
            ' When disposing is False the call comes from the finalizer, so other managed objects
            ' such as the container must not be touched; components stays Nothing if no
            ' container-based component was ever added.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This releases the form's own window and control resources, whatever happened above.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods with Handles clauses bind to these controls, and Friend makes them
    ''' reachable from other code in the same assembly.
    ''' </summary>
    Friend WithEvents UpperBoundDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents InitialValueDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvParameters As System.Windows.Forms.DataGridView
    Friend WithEvents lblParameters As System.Windows.Forms.Label
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents lblMin As System.Windows.Forms.Label
    Friend WithEvents colInputXValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colInputsRastername As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colInputsCboIndex As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFitName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFitLowerBound As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFitUpperBound As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFitInitialValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents radDouble As System.Windows.Forms.RadioButton
    Friend WithEvents lblPrecision As System.Windows.Forms.Label
    Friend WithEvents dgvResidualErrors As System.Windows.Forms.DataGridView
    Friend WithEvents lblResidual As System.Windows.Forms.Label
    ''' <summary>
    ''' Unlike the grid columns around it, this is a System.Data.DataColumn, so it belongs to a
    ''' DataTable rather than directly to a DataGridView.
    ''' </summary>
    Friend WithEvents dcResidualName As System.Data.DataColumn
    Friend WithEvents lblSettingsProgressColumn As System.Windows.Forms.Label
    Friend WithEvents lblSettingsProgressRow As System.Windows.Forms.Label
    Friend WithEvents lblSettingsProgressAnalysis As System.Windows.Forms.Label
    Friend WithEvents colParmName As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' The value, SE, P value and T statistic columns are check box columns, so their cells hold
    ''' Boolean state, while colParmName next to them holds text.
    ''' </summary>
    Friend WithEvents colParmValue As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colParmSE As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colParmPVal As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colParmTStat As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents lblSettingsProgressColumnLable As System.Windows.Forms.Label
    Friend WithEvents lblSettingsProgressRowLabel As System.Windows.Forms.Label
    Friend WithEvents lblSettingsProgresAnalysisLabel As System.Windows.Forms.Label
    Friend WithEvents colResidualCheck As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colResidualName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tbxNoData As System.Windows.Forms.TextBox
    Friend WithEvents lblNoData As System.Windows.Forms.Label
    Friend WithEvents gbxTolerance As System.Windows.Forms.GroupBox
    Friend WithEvents lblRelTolerance As System.Windows.Forms.Label
    Friend WithEvents lblAbsTolerance As System.Windows.Forms.Label
    Friend WithEvents lblConvergenceCriterion As System.Windows.Forms.Label
    Friend WithEvents chkResSumSquares As System.Windows.Forms.CheckBox
    Friend WithEvents chkRequireConvergence As System.Windows.Forms.CheckBox

    ' Class level variables
    ' Used to manage the length of time a DoEvents is run, in a loop
    Private m_DoEventsIntervalInSecounds As Int64
    ' Text of a raster that currently has no independent variable value
    Private m_RasterWithOutIndependentVariableValue As String
    ' Fox TOC layers
    Private m_TOC As FoxTOCLayers
    ' Is the form currently loading
    Private m_Loading As Boolean
    ''' <summary>
    ''' DateTime is a value type, so until it is assigned this field holds DateTime.MinValue rather
    ''' than Nothing.
    ''' </summary>
    Private m_LastDoEvents As System.DateTime
    ''' <summary>
    ''' Typed as Object, this field can hold any value or Nothing, and under Option Strict On it
    ''' needs an explicit conversion before it can be used as a number.
    ''' </summary>
    Private m_RSquaredValueForNonLinearLessThan0 As System.Object

End Class
