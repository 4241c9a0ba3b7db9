' Working replacement for the core component etgw_100_92: _WGTEGeneralFR, the interface of the class
' WGTEGeneralFR under which a wizard (ExportNodesWizard) calls it; WGTEGeneralFR implements it.
Imports ESRI.ArcGIS.Carto

Namespace etgw_100_92
    Public Interface _WGTEGeneralFR
        Function ET_ExportNodesRun(ByVal layerName As String, ByVal outPath As String, ByVal allNodes As Boolean, ByVal danglers As Boolean, ByVal pseudo As Boolean, ByVal statusText As String, ByVal idField As String, ByVal map As IMap, ByRef message As String) As Boolean
    End Interface
End Namespace
