' Stand-in for the host's data type of a where-clause parameter, ESRI.ArcGIS.Geoprocessing.GPSQLExpressionType;
' its value is a GPString holding the clause.
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Geoprocessing
    Public Class GPSQLExpressionType
        Implements IGPDataType
    End Class
End Namespace
