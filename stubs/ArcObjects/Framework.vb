' Stands in for the ArcMap application object (ESRI.ArcGIS.Framework) that the host hands to the
' form: it gives the map document.
Namespace Global.ESRI.ArcGIS.Framework

    Public Interface IApplication
        ReadOnly Property Document As ESRI.ArcGIS.ArcMapUI.IMxDocument
    End Interface

End Namespace
