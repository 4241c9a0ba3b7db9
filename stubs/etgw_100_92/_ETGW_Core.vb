' Working replacement for the core component etgw_100_92: _ETGW_Core, the interface of the core class
' under which the project also reaches its licence check (ET_Torbi) and EsriTIN2TINPolygonZ, and ETGW_Core's side of it.
Namespace etgw_100_92
    Public Interface _ETGW_Core
        Function ET_Torbi(ByVal key As Integer) As Short
        Function EsriTIN2TINPolygonZ(ByVal tin As ESRI.ArcGIS.Geodatabase.ITin, ByVal outPath As String, ByVal strike As Double, ByVal dip As Double, ByRef message As String) As ESRI.ArcGIS.Geodatabase.IFeatureClass
    End Interface

    Partial Public Class ETGW_Core
        Implements _ETGW_Core

        Private Function ET_Torbi_Interface(ByVal key As Integer) As Short Implements _ETGW_Core.ET_Torbi
            Return ET_Torbi(key)
        End Function

        Private Function EsriTIN2TINPolygonZ_Interface(ByVal tin As ESRI.ArcGIS.Geodatabase.ITin, ByVal outPath As String, ByVal strike As Double, ByVal dip As Double, ByRef message As String) As ESRI.ArcGIS.Geodatabase.IFeatureClass Implements _ETGW_Core.EsriTIN2TINPolygonZ
            Return EsriTIN2TINPolygonZ(tin, outPath, strike, dip, message)
        End Function
    End Class
End Namespace
