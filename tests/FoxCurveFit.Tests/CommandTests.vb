Imports ESRI.ArcGIS.ArcMapUI

''' <summary>Issue 6: ArcMap's start of the tool, through FoxCurveFitCommand as the host calls it.</summary>
Public Class CommandTests

    <Fact>
    Public Sub CommandOpensTheFormOnTheHostApplicationWhoseLicenceCheckRefuses()
        Dim App As New MxApplication
        Dim Command As New FoxCurveFitCommand()
        Command.OnCreate(App)
        ' Load shows a modal message box: nobody clicks it here, so a timer on this thread closes it.
        Dim Message As String = Nothing
        Dim Opened As FoxCurveFitForm = Nothing
        Dim Ticker As New Timer With {.Interval = 100}
        AddHandler Ticker.Tick,
            Sub()
                Dim Forms = Application.OpenForms.Cast(Of Form)().ToList()
                If Opened Is Nothing Then Opened = Forms.OfType(Of FoxCurveFitForm)().FirstOrDefault()
                For Each Box In Forms.Where(Function(f) f.GetType().Name.Contains("MessageBox"))
                    Message = String.Join("|", Box.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                        Where(Function(f) f.FieldType Is GetType(String)).Select(Function(f) CStr(f.GetValue(Box))))
                    Box.Close()
                Next
            End Sub
        Ticker.Start()
        Try
            Command.OnClick()
            If Opened Is Nothing Then Opened = Application.OpenForms.OfType(Of FoxCurveFitForm)().FirstOrDefault()
            Assert.Contains("A Spatial Analyst license is not available", Message)
            Assert.NotNull(Opened)
            Assert.Same(App, Opened.ArcMapApplication)
            ' Closed from its Load: off the screen and disposed (Mono keeps it in OpenForms all the same).
            Assert.False(Opened.Visible)
            Assert.True(Opened.IsDisposed)
        Finally
            Ticker.Dispose()
            If Opened IsNot Nothing AndAlso Not Opened.IsDisposed Then Opened.Dispose()
        End Try
    End Sub

End Class
