' Stand-in for the host's ESRI.ArcGIS.Geodatabase.IQueryFilter2: the query filter's second interface,
' under which a wizard keeps the filter of a layer's selection (QueryFilter implements it).
Namespace ESRI.ArcGIS.Geodatabase
    Public Interface IQueryFilter2
        Inherits IQueryFilter
    End Interface
End Namespace
