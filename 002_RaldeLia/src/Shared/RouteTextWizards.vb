' The route, event, text and coordinate wizards' names: written once here, a feature class added to the
' focus map as a layer (MapOutputs.AddToMap) and the map's tables (MapTables: their names, and whether
' a dataset is in the map); the other names point at what the shared layer already holds (the save
' record's replace check, the spatial reference chooser and comparison, ShapeValues.HasM, the layer
' listers and finder, the log writer, the application), one-line delegates.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace RaldeLia
    Public Module MapOutputs
        ''' <summary>Adds a feature class to the map as a layer named as its dataset, on top.</summary>
        Public Sub AddToMap(ByVal fc As IFeatureClass, ByVal map As IMap)
            map.AddLayer(New FeatureLayerClass With {.Name = CType(fc, IDataset).Name, .FeatureClass = fc})
        End Sub
    End Module

    ''' <summary>The tables of the focus map (not drawn: event tables and the like).</summary>
    Public Module MapTables
        Private Function Tables() As IStandaloneTableCollection
            Dim app As IApplication = TryCast(m_application, IApplication)
            If app Is Nothing Then Return Nothing
            Return TryCast(CType(app.Document, IMxDocument).FocusMap, IStandaloneTableCollection)
        End Function

        ''' <summary>The names of the focus map's tables in the order added. filter names no kind here: every table.</summary>
        Public Function Names(ByVal filter As Object) As Collection
            Dim result As New Collection
            Dim all = Tables()
            For i As Integer = 0 To If(all Is Nothing, 0, all.StandaloneTableCount) - 1
                result.Add(all.StandaloneTable(i).Name)
            Next
            Return result
        End Function

        ''' <summary>True when a layer or a table of the focus map shows the dataset baseName in the folder locationPath.</summary>
        Public Function InMap(ByVal locationPath As Object, ByVal baseName As Object, ByVal locationCategory As Object) As Boolean
            If MapDatasets.CheckLayerInMap(locationPath, baseName, locationCategory) Then Return True
            Dim all = Tables()
            Dim folder As String = IO.Path.GetFullPath(CStr(locationPath)).TrimEnd(IO.Path.DirectorySeparatorChar)
            For i As Integer = 0 To If(all Is Nothing, 0, all.StandaloneTableCount) - 1
                Dim dataset As IDataset = TryCast(all.StandaloneTable(i).Table, IDataset)
                If dataset IsNot Nothing AndAlso String.Equals(dataset.Name, CStr(baseName), StringComparison.OrdinalIgnoreCase) AndAlso
                   IO.Path.GetFullPath(dataset.Workspace.PathName).TrimEnd(IO.Path.DirectorySeparatorChar) = folder Then Return True
            Next
            Return False
        End Function
    End Module

    Partial Public NotInheritable Class modGeneral
        Public Shared ReadOnly chargeFeatLyrInToCombo As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(esriGeometryType.esriGeometryPolyline)
        Public Shared ReadOnly getFeatureLayerByName As Func(Of Object, IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
        Public Shared ReadOnly showDataView_s As Action(Of IFeatureClass, IMap) = AddressOf Global.RaldeLia.MapOutputs.AddToMap
    End Class

    Partial Public NotInheritable Class ModConstantesWeb_Batch
        Public Shared ReadOnly Property gcsCAPA_ORIGEN As String = Global.RaldeLia.ResourceText.GetText("gcsCAPA_ORIGEN")
    End Class

    Partial Public NotInheritable Class modVelriVan
        Public Shared ReadOnly Property strHTMLPath As String
            Get
                Return Global.StringLookups.strHTMLPath
            End Get
        End Property
    End Class

    ' OverlayEventsWizard reaches the application as RaldeLia.ModuleMain.CurrentApplication, and so,
    ' in its namespace, its output record as this ModuleMain's OutputInfo.
    Partial Public NotInheritable Class ModuleMain
        Public Class OutputInfo : Inherits Global.ModuleMain.OutputInfo : End Class
        Public Shared ReadOnly Property CurrentApplication As Object
            Get
                Return m_application
            End Get
        End Property
    End Class

    ' The launcher makes each wizard with no arguments: DissolveEventsWizard opens on the dissolve of
    ' events (its code names "DissolveEvent" and "SpatialDissolveEvent"), OverlayEventsWizard on the
    ' overlay of events (its code names "Linear referencing overlay events" and "... dynamic segmentation").
    Partial Class DissolveEventsWizard
        Public Sub New()
            Me.New("DissolveEvent")
        End Sub
    End Class

    Partial Class OverlayEventsWizard
        Public Sub New()
            Me.New("Linear referencing overlay events")
        End Sub
    End Class
End Namespace

Partial Public Module RouteTextWizardNames
    Public ReadOnly PerformPersonalCheckClass As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    Public ReadOnly AddLayer2Map As Action(Of IFeatureClass, IMap) = AddressOf Global.RaldeLia.MapOutputs.AddToMap
    Public ReadOnly ShowSpatialReferenceForm As Func(Of ISpatialReference, Boolean, Boolean, Boolean, Integer, ISpatialReference) = AddressOf Global.RaldeLia.SpatialReferenceChoice.Choose
    Public ReadOnly showAndSetSpatialReferenceByObj As Func(Of ISpatialReference, Boolean, Boolean, Boolean, Integer, ISpatialReference) = AddressOf Global.RaldeLia.SpatialReferenceChoice.Choose
    Public ReadOnly ComparesSpatialReference2 As Func(Of ISpatialReference, ISpatialReference, Boolean) = AddressOf Global.RaldeLia.SameSpatialReference
    Public ReadOnly isEqualsSpatialReference As Func(Of ISpatialReference, ISpatialReference, Boolean) = AddressOf Global.RaldeLia.SameSpatialReference
    Public ReadOnly CheckIfShapeFileIsM As Func(Of IFeatureClass, Boolean) = AddressOf Global.RaldeLia.ShapeValues.HasM
    Public ReadOnly LogFile As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    Public ReadOnly GetTableFromMap As Func(Of Object, Collection) = AddressOf Global.RaldeLia.MapTables.Names
    Public ReadOnly EF_ExistInMap As Func(Of Object, Object, Object, Boolean) = AddressOf Global.RaldeLia.MapTables.InMap
    Public ReadOnly IsRouteLayer As Func(Of Object, Object, Object, Boolean) = AddressOf Global.RaldeLia.MapDatasets.CheckLayerInMap
End Module

Partial Public NotInheritable Class ETWGDB_Module
    Public Shared ReadOnly Property m_application As Object
        Get
            Return Global.RaldeLia.m_application
        End Get
    End Property
End Class
