Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry

Namespace RaldeLia
    ''' <summary>
    ''' The layers of the focus map as the wizards list and find them: the names of the feature
    ''' layers of some geometry types, a feature layer by its name, and the unit name of a spatial
    ''' reference for the unit labels.
    ''' </summary>
    Public Module MapLayers
        ''' <summary>The focus map of the host's document (ETGWCommand.OnCreate sets the application).</summary>
        Public Function FocusMap() As IMap
            Dim app As IApplication = TryCast(m_application, IApplication)
            If app Is Nothing Then Return Nothing
            Return CType(app.Document, IMxDocument).FocusMap
        End Function

        Private Iterator Function FeatureLayers() As IEnumerable(Of IFeatureLayer)
            Dim map As IMap = FocusMap()
            If map Is Nothing Then Return
            For i As Integer = 0 To map.LayerCount - 1
                Dim layer As IFeatureLayer = TryCast(map.Layer(i), IFeatureLayer)
                If layer IsNot Nothing AndAlso layer.FeatureClass IsNot Nothing Then Yield layer
            Next
        End Function

        ''' <summary>
        ''' The geometry types a filter names: a geometry type, or a text holding numbers of types
        ''' or the words multipoint, point, polyline or line, polygon or area, multipatch (any case,
        ''' "1,3,4", "PolygonPolyline", "esriGeometryPolyline"). No type named means every type.
        ''' </summary>
        Public Function ShapeTypes(ByVal filter As Object) As List(Of esriGeometryType)
            Dim types As New List(Of esriGeometryType)
            If TypeOf filter Is esriGeometryType OrElse (filter IsNot Nothing AndAlso Not TypeOf filter Is String AndAlso IsNumeric(filter)) Then
                types.Add(CType(CInt(filter), esriGeometryType))
                Return types
            End If
            Dim text As String = If(filter Is Nothing, "", filter.ToString().ToLowerInvariant())
            For Each token As String In text.Split({","c, ";"c, " "c}, StringSplitOptions.RemoveEmptyEntries)
                If IsNumeric(token) Then types.Add(CType(CInt(token), esriGeometryType))
            Next
            Dim words() As String = {"multipoint", "multipatch", "polyline", "polygon", "area", "point", "line"}
            Dim kinds() As esriGeometryType = {esriGeometryType.esriGeometryMultipoint, esriGeometryType.esriGeometryMultiPatch,
                esriGeometryType.esriGeometryPolyline, esriGeometryType.esriGeometryPolygon, esriGeometryType.esriGeometryPolygon,
                esriGeometryType.esriGeometryPoint, esriGeometryType.esriGeometryPolyline}
            ' Longer words first, each removed once counted, so "multipoint" is not also a point.
            For i As Integer = 0 To words.Length - 1
                If text.Contains(words(i)) Then
                    If Not types.Contains(kinds(i)) Then types.Add(kinds(i))
                    text = text.Replace(words(i), " ")
                End If
            Next
            Return types
        End Function

        ''' <summary>The names of the focus map's feature layers of the types the filter names, top first.</summary>
        Public Function Names(ByVal filter As Object) As Collection
            Dim types As List(Of esriGeometryType) = ShapeTypes(filter)
            Dim result As New Collection
            For Each layer As IFeatureLayer In FeatureLayers()
                If types.Count = 0 OrElse types.Contains(layer.FeatureClass.ShapeType) Then result.Add(layer.Name)
            Next
            Return result
        End Function

        ''' <summary>The focus map's feature layer of this name, Nothing when there is none.</summary>
        Public Function Find(ByVal name As Object) As IFeatureLayer
            Return FeatureLayers().FirstOrDefault(Function(l) l.Name = CStr(name))
        End Function

        ''' <summary>True when a feature layer of the focus map shows the dataset baseName in the folder locationPath.</summary>
        Public Function IsOpen(ByVal locationPath As Object, ByVal baseName As Object) As Boolean
            Return FeatureLayers().Any(Function(l)
                                           Dim data = TryCast(l.FeatureClass, ESRI.ArcGIS.Geodatabase.IDataset)
                                           Return data IsNot Nothing AndAlso data.Workspace IsNot Nothing AndAlso
                                               String.Equals(data.Name, CStr(baseName), StringComparison.OrdinalIgnoreCase) AndAlso
                                               IO.Path.GetFullPath(data.Workspace.PathName).TrimEnd("/"c) = IO.Path.GetFullPath(CStr(locationPath)).TrimEnd("/"c)
                                       End Function)
        End Function

        ''' <summary>The name of the unit of a spatial reference: linear when projected, angular when geographic.</summary>
        Public Function UnitName(ByVal spatialReference As Object) As String
            Dim projected As IProjectedCoordinateSystem = TryCast(spatialReference, IProjectedCoordinateSystem)
            If projected IsNot Nothing Then Return projected.CoordinateUnit.Name
            Dim geographic As IGeographicCoordinateSystem = TryCast(spatialReference, IGeographicCoordinateSystem)
            If geographic IsNot Nothing Then Return geographic.CoordinateUnit.Name
            Return "Unknown"
        End Function

        ''' <summary>The geometry type of a feature layer's class.</summary>
        Public Function ET_CheckFeatureGeometry(ByVal layer As IFeatureLayer) As esriGeometryType
            Return layer.FeatureClass.ShapeType
        End Function

        ''' <summary>The name of a geometry type: "Polygon" for esriGeometryPolygon.</summary>
        Public Function ET_CheckGeometryTypeNumberName(ByVal type As esriGeometryType) As String
            Return type.ToString().Replace("esriGeometry", "")
        End Function
    End Module
End Namespace
