' Stands in for the ArcMap document and application (ESRI.ArcGIS.ArcMapUI): an application holds one
' document, the document holds one focus map; refreshing the view and the contents draws nothing.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework

Namespace Global.ESRI.ArcGIS.ArcMapUI

    Public Interface IMxDocument
        ReadOnly Property FocusMap As IMap
        ReadOnly Property ActiveView As IActiveView
        Sub UpdateContents()
    End Interface

    Public Class MxDocument
        Implements IMxDocument

        Private ReadOnly m_Map As New Map

        Public ReadOnly Property FocusMap As IMap Implements IMxDocument.FocusMap
            Get
                Return m_Map
            End Get
        End Property

        Public ReadOnly Property ActiveView As IActiveView Implements IMxDocument.ActiveView
            Get
                Return m_Map
            End Get
        End Property

        Public Sub UpdateContents() Implements IMxDocument.UpdateContents
        End Sub
    End Class

    ''' <summary>The running ArcMap as the form sees it: a document with an empty map to start.</summary>
    Public Class MxApplication
        Implements IApplication

        Private ReadOnly m_Document As New MxDocument

        Public ReadOnly Property Document As IMxDocument Implements IApplication.Document
            Get
                Return m_Document
            End Get
        End Property
    End Class

End Namespace
