Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Framework

''' <summary>
''' The ArcMap command that starts FoxCurveFit: ArcMap hands it the application and calls OnClick
''' when the button is pressed.
''' </summary>
Public NotInheritable Class FoxCurveFitCommand
    Inherits BaseCommand

    Private m_Application As IApplication

    Public Sub New()
        MyBase.m_bitmap = My.Resources.CF
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        m_Application = CType(hook, IApplication)
    End Sub

    Public Overrides Sub OnClick()
        Dim form As New FoxCurveFitForm(m_Application)
        form.Show()
    End Sub
End Class
