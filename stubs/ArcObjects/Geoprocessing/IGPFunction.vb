' Stand-in for the host's ESRI.ArcGIS.Geoprocessing.IGPFunction: a geoprocessing tool as the host
' lists, validates and executes it.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Geoprocessing
    Public Interface IGPFunction
        ReadOnly Property Name() As String
        ReadOnly Property DisplayName() As String
        ReadOnly Property FullName() As IName
        ReadOnly Property HelpFile() As String
        ReadOnly Property HelpContext() As Integer
        ReadOnly Property MetadataFile() As String
        ReadOnly Property DialogCLSID() As UID
        ReadOnly Property ParameterInfo() As IArray
        Function GetRenderer(ByVal pParam As IGPParameter) As Object
        Function IsLicensed() As Boolean
        Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages
        Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages)
    End Interface
End Namespace
