' Stand-in for the host's ESRI.ArcGIS.Geodatabase.IFeatureBuffer: a shape and field values ready to be
' inserted as a new feature through an insert cursor (IFeatureClass.Insert, IFeatureCursor.InsertFeature).
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase
    Public Interface IFeatureBuffer
        Property Shape() As IGeometry
        Property Value(ByVal index As Integer) As Object
    End Interface
End Namespace
