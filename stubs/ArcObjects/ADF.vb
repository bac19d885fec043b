' Stands in for the ArcObjects command base class (ESRI.ArcGIS.ADF.BaseClasses): the host creates a
' command, hands it the application through OnCreate and calls OnClick when its button is pressed.
Namespace Global.ESRI.ArcGIS.ADF.BaseClasses

    Public MustInherit Class BaseCommand
        ''' <summary>The bitmap of the command's button.</summary>
        Protected m_bitmap As System.Drawing.Bitmap

        Public MustOverride Sub OnCreate(ByVal hook As Object)

        Public MustOverride Sub OnClick()
    End Class

End Namespace
