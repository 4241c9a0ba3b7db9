' The names under which the wizards list and find the layers of the focus map and name the unit of a
' spatial reference, each a delegate to RaldeLia.MapLayers. A lister whose wizard fixes the geometry
' (its argument being a text or a variable the wizard does not ship) passes that geometry.
Partial Public Module LayerListers
    ''' <summary>
    ''' The lambda takes a filter only to fit Func(Of Object, Collection) and never reads it.
    ''' Whatever a caller passes, even a polygon geometry type, the call still asks Names for point
    ''' layers.
    ''' </summary>
    Public ReadOnly pColNames As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)
    ''' <summary>
    ''' This lister hands its argument to Names unchanged, so the caller's filter decides which
    ''' layers come back. Every field here written as Function(filter) Names(filter) behaves the
    ''' same way.
    ''' </summary>
    Public ReadOnly cArcGisLayers As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
    Public ReadOnly cf_GetLayerNames As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
    ''' <summary>
    ''' AddressOf binds UnitName directly rather than through a lambda, so the argument goes
    ''' straight to it and its string comes straight back. Every Func(Of Object, String) field here
    ''' declared with AddressOf has this same target, whatever its name.
    ''' </summary>
    Public ReadOnly cf_GetSpatialReferenceUnits As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    ''' <summary>
    ''' Each finder bound with AddressOf Find returns Find's IFeatureLayer for the given argument
    ''' with no check in between. A Nothing result or an exception from Find reaches the caller
    ''' unchanged, since nothing here catches it.
    ''' </summary>
    Public ReadOnly cFeatureLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly cFeatureLayers As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
    Public ReadOnly cGetFeatureLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    ''' <summary>
    ''' Polyline is fixed here, so the caller's filter has no effect on which layers are listed.
    ''' </summary>
    Public ReadOnly CheckSelLayers As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
    Public ReadOnly cLayersfromCombo As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    ''' <summary>
    ''' A literal empty string replaces the caller's argument, so two calls with different filters
    ''' pass Names the same thing.
    ''' </summary>
    Public ReadOnly CollLayersArc As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names("")
    ''' <summary>
    ''' CType casts the argument to IFeatureClass, so an object without that interface throws
    ''' InvalidCastException. Nothing casts to Nothing and then fails when ShapeType is read. The
    ''' enum value itself goes to ET_CheckGeometryTypeNumberName, and this lambda does no formatting
    ''' of its own.
    ''' </summary>
    Public ReadOnly GeoType As Func(Of Object, String) = Function(fc) Global.RaldeLia.MapLayers.ET_CheckGeometryTypeNumberName(CType(fc, ESRI.ArcGIS.Geodatabase.IFeatureClass).ShapeType)
    Public ReadOnly DevuelveCapa_dePolig2 As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly ESRISpatialReferenceDescription As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    Public ReadOnly ET_GetFeatureLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    ''' <summary>
    ''' Despite the Line in its name, the geometry passed is the polygon type, and the caller's
    ''' filter is dropped.
    ''' </summary>
    Public ReadOnly ET_GETLineLayers As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
    Public ReadOnly ET_SpatialReferenceToLinearUnit As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    Public ReadOnly FillCollWithAllLayerNamesInToGivendataType As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
    Public ReadOnly FindLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly findLayersInMap As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
    Public ReadOnly FindSpatialRefLinearUnits As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    Public ReadOnly FindWSPGFCs As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
    Public ReadOnly FL_FromLayerName As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly get_FLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly get_UserLayers As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
    Public ReadOnly GetAllFeatLayersCollection As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names("")
    Public ReadOnly GetCollectionContour2 As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
    Public ReadOnly GetCoordinateSystemDescription As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    Public ReadOnly GetFCListWidthDatasets As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
    Public ReadOnly GetFeatClasses As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
    Public ReadOnly GetFeatLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly GetFeatureLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly GetFeatureLayerA As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly GetFeatureLayerByName As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly GetFeatureLayerFromName As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly GetFeatureLayers As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
    Public ReadOnly getFeatureLayersByType As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
    Public ReadOnly getFeatureLayersFromTOCByString As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly getFLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly getFLayerFromString As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly GetHauptWert As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    Public ReadOnly GetInputFCs As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names("")
    Public ReadOnly GetLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly GetLayerBayName As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly GetLayerByName As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly GetLayerByString As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly GetLayerCollection As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
    ''' <summary>
    ''' The module's GetLayerList always requests polygon layers; compare the GetLayerList in
    ''' GeneralModule further down, which does not.
    ''' </summary>
    Public ReadOnly GetLayerList As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
    Public ReadOnly GetLayerNames As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
    ''' <summary>
    ''' Nothing in this lambda narrows the list beyond the polyline geometry it passes; the argument
    ''' is discarded.
    ''' </summary>
    Public ReadOnly getLayerNamesWithM As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
    ''' <summary>
    ''' Code outside the classes below can call the module's GetLayers unqualified. Inside
    ''' BasiclineModule, modLayers and modPublic, however, their own Shared GetLayers hides it. This
    ''' one passes the filter through while modPublic's fixes polygons, so the same call text can
    ''' list different layers depending on where it is written.
    ''' </summary>
    Public ReadOnly GetLayers As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
    ''' <summary>
    ''' Equals here is the shared Object.Equals(Object, Object), true only when filter is the string
    ''' "TIN" in exactly that casing. "TIN" therefore gives TinNames(), while "tin", Nothing, a
    ''' geometry type or any other value falls to the polyline list.
    ''' </summary>
    Public ReadOnly GetLayersCollection As Func(Of Object, Collection) = Function(filter) If(Equals(filter, "TIN"), Global.RaldeLia.MapLayers.TinNames(), Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline))
    Public ReadOnly GetLayerWithName As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly getLinearUnitname As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    ''' <summary>
    ''' Typed Func(Of Collection), this field takes no argument and is invoked as GetLineLayers().
    ''' Each call asks Names for polyline layers.
    ''' </summary>
    Public ReadOnly GetLineLayers As Func(Of Collection) = Function() Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
    Public ReadOnly GetMapUnits As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    Public ReadOnly GetPointFLayersNames As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
    ''' <summary>
    ''' Despite its singular name, this returns the Collection from Names for point layers, not a
    ''' layer object, and ignores its argument.
    ''' </summary>
    Public ReadOnly GetPointLayer As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)
    ''' <summary>
    ''' As a function with an Optional parameter, this can be called as GetPointLayers() or
    ''' GetPointLayers(x). Either way the argument is ignored and point layers are requested.
    ''' </summary>
    Public Function GetPointLayers(Optional ByVal filter As Object = Nothing) As Collection
        Return Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)
    End Function
    Public ReadOnly GetPolygonLayers As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
    Public ReadOnly getProjectLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly getProjectLayers As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
    Public ReadOnly getSpatialReferenceName As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    Public ReadOnly GetSpatialReferenceUnits As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    Public ReadOnly GetSpatialRefUnits As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    Public ReadOnly getSR As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    Public ReadOnly GetSrefUnits As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    Public ReadOnly GetSRString As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    Public ReadOnly GetTocFeatureLayerNames As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
    Public ReadOnly getUnitication As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    Public ReadOnly GetUnits As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    Public ReadOnly GetUnitsAbbreviation As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    Public ReadOnly getUnitsName As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    Public ReadOnly getUsableUnits As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    ''' <summary>
    ''' The argument is dropped and polyline layers are requested, so the result is the same for
    ''' every filter a caller gives.
    ''' </summary>
    Public ReadOnly IDListFL As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
    Public ReadOnly LayerByName As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly LayerChooser As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names("")
    Public ReadOnly LayerFromString As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly LayersToCombo As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
    Public ReadOnly myReadXY As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    Public ReadOnly nomGetFLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly pcolNomLayers As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
    Public ReadOnly pcolNomLayersOfType As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
    Public ReadOnly pFillLayers As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
    Public ReadOnly pFLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly pGetFeatureLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly pGetFeatureLayerClassFromName As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly PrintUnitDistance As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    Public ReadOnly qiLayerByName As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly returnFeatureLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly ReturnFeatureLayerCML As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public ReadOnly ReturnLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    ''' <summary>
    ''' Despite its singular name, this returns the Collection that Names builds for the caller's
    ''' filter, not a single layer.
    ''' </summary>
    Public ReadOnly returnLayerFromCurrentMap As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
    Public ReadOnly returnSpRefUnit As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    Public ReadOnly ShapeFilesFromTOC As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
    ''' <summary>
    ''' Unlike GeoType, this takes IFeatureClass already typed, so no cast happens. It returns the
    ''' enum's integer value written out as digits through CInt then CStr, not a name for the
    ''' geometry. A Nothing argument fails when ShapeType is read.
    ''' </summary>
    Public ReadOnly FeatureClassType As Func(Of ESRI.ArcGIS.Geodatabase.IFeatureClass, String) = Function(fc) CStr(CInt(fc.ShapeType))
    ''' <summary>
    ''' This parameterless function, called as ShapePolygonLayers(), asks Names for polygon layers
    ''' on each call.
    ''' </summary>
    Public Function ShapePolygonLayers() As Collection
        Return Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
    End Function
    Public ReadOnly TraduceUnidadesLineales As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    Public ReadOnly UnitAbbreviation As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    ''' <summary>
    ''' This field shares its name with the MapLayers method. Code in the root namespace that writes
    ''' UnitName(x) unqualified therefore invokes this delegate, which forwards the same argument to
    ''' that method.
    ''' </summary>
    Public ReadOnly UnitName As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
End Module
Partial Public NotInheritable Class AdditionalFunctions
    Public Shared ReadOnly ET_LayerCollection As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
End Class
Partial Public NotInheritable Class AOUtil
    ''' <summary>
    ''' Whatever the caller passes, polyline layers are requested. The AOUtil finder beside it hands
    ''' its argument to Find directly.
    ''' </summary>
    Public Shared ReadOnly get_FLayers As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
    Public Shared ReadOnly getFLayerfromFLNameUI As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
End Class
Partial Public NotInheritable Class BaseFunctions
    Public Shared ReadOnly GetPolylineLayers As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
    Public Shared ReadOnly OpenPolylineLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
End Class
Partial Public NotInheritable Class BasiclineModule
    ''' <summary>
    ''' This shares its name with the module's GetLayers and, like it, passes the filter unchanged,
    ''' so the two agree; modPublic.GetLayers does not.
    ''' </summary>
    Public Shared ReadOnly GetLayers As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
End Class
Partial Public NotInheritable Class clsGeneral
    Public Shared ReadOnly GetUnits As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
End Class
Partial Public NotInheritable Class clsGP
    Public Shared ReadOnly ET_GetLayers As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
End Class
Partial Public NotInheritable Class ClsMainMapFunctions
    ''' <summary>
    ''' The whole text "point,polyline,polygon" goes to Names as one string argument, replacing the
    ''' caller's filter. Nothing in this lambda splits it.
    ''' </summary>
    Public Shared ReadOnly FillCollListRaster As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names("point,polyline,polygon")
    Public Shared ReadOnly pGetPointerToFeatureLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
End Class
Partial Public NotInheritable Class ClsMap
    ''' <summary>
    ''' This fixes the point geometry, whereas modUtilities.GetLayersFromMap passes the caller's
    ''' filter through. The two same-named fields can therefore differ for one argument.
    ''' </summary>
    Public Shared ReadOnly GetLayersFromMap As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)
    Public Shared ReadOnly ReturnLayerForName As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
End Class
Partial Public NotInheritable Class clsTable
    Public Shared ReadOnly GetFeatureLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    ''' <summary>
    ''' Polygon is fixed in place of the filter, and the result is the same layer-name Collection
    ''' from Names as the other listers; the lambda reads no tables of its own.
    ''' </summary>
    Public Shared ReadOnly GetTablesInMapEX As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
End Class
Partial Public NotInheritable Class clsTopLgyUtil
    Public Shared ReadOnly GetLayerByName As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public Shared ReadOnly GetPolygonLayer As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
End Class
Partial Public NotInheritable Class ComFun
    ''' <summary>
    ''' The empty string replaces the argument, while the module's GetLayerCollection passes its
    ''' filter through. Callers reach the two through different names, ComFun.GetLayerCollection and
    ''' the bare module field.
    ''' </summary>
    Public Shared ReadOnly GetLayerCollection As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names("")
End Class
Partial Public NotInheritable Class ET_FN_LayerFunctions
    Public Shared ReadOnly ET_ReturnLayerNamesCollection As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
    Public Shared ReadOnly ET_ReturnSelFeatLay As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
End Class
Partial Public NotInheritable Class ET_Map
    Public Shared ReadOnly GetActiveLayerFromName As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public Shared ReadOnly GetLayerList As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
    Public Shared ReadOnly GetLayerListByType As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
End Class
Partial Public NotInheritable Class ETStandAloneFunctions10
    ''' <summary>
    ''' The argument is ignored and point layers are requested; nothing here reads a dataset or
    ''' collection from the caller.
    ''' </summary>
    Public Shared ReadOnly TorvaRiaWGetFeatLayerFromDsCol As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)
End Class
Partial Public NotInheritable Class ETUtility
    Public Shared ReadOnly getLayerFromName As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public Shared ReadOnly getVectorLayersList As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names("")
End Class
Partial Public NotInheritable Class General
    Public Shared ReadOnly getSpatialReferenceInfo2 As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
End Class
Partial Public NotInheritable Class GeneralFunctions
    Public Shared ReadOnly GetUnitsDescription As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
End Class
Partial Public NotInheritable Class GeneralModule
    ''' <summary>
    ''' GeneralModule.GetLayerList replaces the filter with an empty string. ET_Map.GetLayerList,
    ''' NativeFunctions.GetLayerList and the module's GetLayerList all fix polygons, so equal names
    ''' here do not mean equal behavior.
    ''' </summary>
    Public Shared ReadOnly GetLayerList As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names("")
End Class
Partial Public NotInheritable Class GeoUtils
    Public Shared ReadOnly GetUnitsName As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
End Class
Partial Public NotInheritable Class GisUtility
    Public Shared ReadOnly LoadLayerDefinitions As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
End Class
Partial Public NotInheritable Class LayerFunctions
    ''' <summary>
    ''' Despite the name, nothing splits the argument: it reaches Names unchanged, and the result is
    ''' whatever Collection Names builds.
    ''' </summary>
    Public Shared ReadOnly SplitToCollection As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
    Public Shared ReadOnly GetFeatureLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public Shared ReadOnly GetLayerNames As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
End Class
Partial Public NotInheritable Class ETGClassFunctions
    ''' <summary>
    ''' This only lists point layers: the argument is dropped and no other state is set up by this
    ''' field.
    ''' </summary>
    Public Shared ReadOnly InitETGClasses As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)
End Class
Partial Public NotInheritable Class LayerHelper
    Public Shared ReadOnly GetLayersByType As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
End Class
Partial Public NotInheritable Class LayerModule
    Public Shared ReadOnly ET_ReadLayerToCollection As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
End Class
Partial Public NotInheritable Class LayerUtil
    Public Shared ReadOnly getLayerByName As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    ''' <summary>
    ''' This passes the caller's filter through, so it yields point layers only when the caller's
    ''' filter selects them.
    ''' </summary>
    Public Shared ReadOnly getPointLayerAll As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
End Class
Partial Public NotInheritable Class LayerUtils
    Public Shared ReadOnly GetFeatureLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public Shared ReadOnly GetLayerFromType As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
    ''' <summary>
    ''' The list shares its name with LayerListers.GetLayerNames and modLayers.GetLayerNames, but
    ''' here the filter is replaced by an empty string, whereas those two pass it through.
    ''' </summary>
    Public Shared ReadOnly GetLayerNames As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names("")
End Class
Partial Public NotInheritable Class M_Functions
    Public Shared ReadOnly pFeatLayerFromFileMXD As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
End Class
Partial Public NotInheritable Class modETLayerLib
    ''' <summary>
    ''' Fixed to the point geometry, so a caller cannot widen the list through its argument.
    ''' </summary>
    Public Shared ReadOnly ET_FindLayersInMap As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)
    Public Shared ReadOnly ET_getLayerByName As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
End Class
Partial Public NotInheritable Class modETUtilities
    Public Shared ReadOnly getUnitsOfSpatialRef As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
End Class
Partial Public NotInheritable Class ModGeneral
    Public Shared ReadOnly getFeatureLayerByName As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
End Class
Partial Public NotInheritable Class modGeodatabase
    Public Shared ReadOnly UnitName As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    ''' <summary>
    ''' The argument must cast to IGeoDataset, or CType throws. TypeOf then tests its spatial
    ''' reference for the geographic interface. A dataset with no spatial reference gives False,
    ''' since TypeOf Nothing Is any type is False.
    ''' </summary>
    Public Shared ReadOnly IsGeographic As Func(Of Object, Boolean) = Function(fc) TypeOf CType(fc, ESRI.ArcGIS.Geodatabase.IGeoDataset).SpatialReference Is ESRI.ArcGIS.Geometry.IGeographicCoordinateSystem
    ''' <summary>
    ''' This test is independent of IsGeographic. A spatial reference implementing neither interface
    ''' makes both False, so code that tests one and assumes the other in the Else branch would
    ''' misclassify such data.
    ''' </summary>
    Public Shared ReadOnly IsProjected As Func(Of Object, Boolean) = Function(fc) TypeOf CType(fc, ESRI.ArcGIS.Geodatabase.IGeoDataset).SpatialReference Is ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem
End Class
Partial Public NotInheritable Class modGISFrameWork
    Public Shared ReadOnly fcCollectionFromMapPolyLine As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
    ''' <summary>
    ''' Despite the Poly in its name, this passes the point geometry, while
    ''' fcCollectionFromMapPolyLine above passes polyline.
    ''' </summary>
    Public Shared ReadOnly fcCollectionFromMapPolyOnly As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)
    Public Shared ReadOnly fclGetFeatureLayerByName As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
End Class
Partial Public NotInheritable Class modLayers
    Public Shared ReadOnly CollectionLayersMap As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
    Public Shared ReadOnly GetFeatureLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public Shared ReadOnly GetLayerNames As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
    Public Shared ReadOnly GetLayers As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
    ''' <summary>
    ''' This is bound to Find like the other finders, and nothing here checks that the returned
    ''' layer holds lines.
    ''' </summary>
    Public Shared ReadOnly GetLineLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
End Class
Partial Public NotInheritable Class modPublic
    ''' <summary>
    ''' This fixes polygons, unlike modLayers.GetLayers and the module's GetLayers, which pass the
    ''' filter through.
    ''' </summary>
    Public Shared ReadOnly GetLayers As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
End Class
Partial Public NotInheritable Class ModuleCore
    Public Shared ReadOnly GetLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
End Class
Partial Public NotInheritable Class modUtil
    Public Shared ReadOnly GetUnitName As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
End Class
Partial Public NotInheritable Class modUtilidades
    Public Shared ReadOnly LayersWS As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
End Class
Partial Public NotInheritable Class modUtilities
    Public Shared ReadOnly GetFeatureLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public Shared ReadOnly GetLayersFromMap As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
End Class
Partial Public NotInheritable Class SystemFunctions
    Public Shared ReadOnly GetUnitNameXY As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
End Class
Partial Public NotInheritable Class TorvaRiaWolf
    Partial Public NotInheritable Class cMapLay
        ''' <summary>
        ''' Nested in TorvaRiaWolf, this is reached as TorvaRiaWolf.cMapLay.cbolistOfFC. It ignores
        ''' its argument and requests point layers.
        ''' </summary>
        Public Shared ReadOnly cbolistOfFC As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)
    End Class
End Class
Partial Public NotInheritable Class UtilAO
    Public Shared ReadOnly MapUnitsName As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
End Class
Partial Public NotInheritable Class Utilities
    Public Shared ReadOnly getLayersCollection As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
    Partial Public NotInheritable Class FunctionsSystem
        Public Shared ReadOnly GetMapUnitsAbbreviation As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
    End Class
    Partial Public NotInheritable Class LayerFunctions
        ''' <summary>
        ''' Inside Utilities, a bare LayerFunctions means this nested class, not the top-level
        ''' LayerFunctions above. From here the top-level one needs Global.LayerFunctions.
        ''' </summary>
        Public Shared ReadOnly GetFeatureLayersOfTOC As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
        Public Shared ReadOnly GetLayerFromCombo As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    End Class
End Class
Partial Public NotInheritable Class WTools
    Public Shared ReadOnly getSpatRefInfo As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
End Class
Partial Public NotInheritable Class WUtilities
    Public Shared ReadOnly FindFeatureLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
    Public Shared ReadOnly GetVectorLayers As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
End Class
Namespace RaldeLia
    Partial Public NotInheritable Class ET
        ''' <summary>
        ''' Inside Namespace RaldeLia, the Global prefix on every target makes lookup start at the
        ''' root namespace. A nearer declaration with the same leading name therefore cannot capture
        ''' RaldeLia.MapLayers.
        ''' </summary>
        Public Shared ReadOnly LinearUnitNames As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
        Partial Public NotInheritable Class AppFRMW
            Public Shared ReadOnly GetLinearUnitsName As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
        End Class
        Partial Public NotInheritable Class General
            Public Shared ReadOnly GetFeatureLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
            Public Shared ReadOnly GetPolyFeatLayers As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
        End Class
    End Class
    Partial Public NotInheritable Class [Module]
        Partial Public NotInheritable Class [Module]
            ''' <summary>
            ''' Module is a keyword, so it is bracketed. The field is reached as
            ''' RaldeLia.[Module].[Module].CollectStandardFeatureLayerFromCurrentMap and lists
            ''' polyline layers whatever it is given.
            ''' </summary>
            Public Shared ReadOnly CollectStandardFeatureLayerFromCurrentMap As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
            Public Shared ReadOnly ProcessSelectLayerFromComboBox As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
        End Class
    End Class
    Partial Public NotInheritable Class NativeFunctions
        Public Shared ReadOnly GetLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
        Public Shared ReadOnly GetLayerList As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
    End Class
    Partial Public NotInheritable Class Tools
        Partial Public NotInheritable Class Layers
            Public Shared ReadOnly GetFeatureLayer As Func(Of Object, ESRI.ArcGIS.Carto.IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
            ''' <summary>
            ''' This Utilities, nested in RaldeLia.Tools, is a different type from the top-level
            ''' Utilities. The filter here is replaced by an empty string.
            ''' </summary>
            Public Shared ReadOnly GetLayerNames As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names("")
        End Class
        Partial Public NotInheritable Class Utilities
            Public Shared ReadOnly GetUnitsName As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
        End Class
    End Class
End Namespace
Namespace VelriVan
    Partial Public NotInheritable Class LayerUtil
        ''' <summary>
        ''' This lives in VelriVan, outside RaldeLia, yet still reaches MapLayers through the Global
        ''' path. It ignores its argument and asks for polygon layers.
        ''' </summary>
        Public Shared ReadOnly MyGetLayerName As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
    End Class
End Namespace

Namespace RaldeLia
    ' RenodeWizard's filter key GENERAL is a name that the container General takes in the namespace.
    Partial Class RenodeWizard
        ''' <summary>
        ''' VB names are case-insensitive, so a bare General inside RenodeWizard resolves to this
        ''' constant. From inside the class, the General classes can be reached only by a qualified
        ''' name such as Global.General or ET.General.
        ''' </summary>
        Private Const GENERAL As String = "GENERAL"
    End Class

    ' MultipointToPointWizard lists its layers as List(filter), the name of a generic type.
    Partial Class MultipointToPointWizard
        ''' <summary>
        ''' Unlike the other listers, this binds Names with AddressOf and adds no lambda, so the
        ''' caller's filter goes through untouched. Inside the class, a bare List(filter) is a call
        ''' through this field.
        ''' </summary>
        Private Shared ReadOnly List As Func(Of Object, Collection) = AddressOf Global.RaldeLia.MapLayers.Names
    End Class

    ' LocatePointsWizard lists its layers by a filter, a hidden string, that its lists do not read:
    ' PointLayerNames gives the point layers, LayerNames all the feature layers.
    Partial Class LocatePointsWizard
        ''' <summary>
        ''' The filter parameter exists only to fit the delegate type and is never read; the point
        ''' geometry is fixed.
        ''' </summary>
        Private Shared ReadOnly PointLayerNames As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)
        ''' <summary>
        ''' This replaces the caller's filter with an empty string, so the filter text never reaches
        ''' Names.
        ''' </summary>
        Private Shared ReadOnly LayerNames As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names("")
    End Class
End Namespace
