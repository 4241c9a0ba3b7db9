' The names under which the Google Earth import wizard and tool reach the shared layer: the output
' workspace record ETDSName and its dialog SelectLayer (OutputWorkspaces.Choose), the file test
' FileExistsAt (a path written with "\" separators), the user's application data folder, a point without height (IsZQNaN), the support
' address appended to errors (a hidden string, psGetAddress) and the tool's name object
' GlobalFunctions.GetGPFunctionName (GPFunctionNames).
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
    Public Structure ETDSName
        Public wsName, wsCategory As String
        Public wsValid As Boolean
    End Structure

    Public Module GoogleImportNames
        Public Function SelectLayer(ByVal title As Object, ByRef record As ETDSName, ByVal owner As Object) As Boolean
            Return OutputWorkspaces.Choose(title, record.wsName, record.wsCategory, record.wsValid, owner)
        End Function

        Public Function FileExistsAt(ByVal path As String) As Boolean
            Return IO.File.Exists(path.Replace("\"c, IO.Path.DirectorySeparatorChar))
        End Function

        Public Function GetApplicationDataPath() As String
            Return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        End Function

        Public Function IsZQNaN(ByVal point As IPoint) As Boolean
            Return Double.IsNaN(point.Z)
        End Function

        Public Function psGetAddress() As String
            Return ResourceText.GetText("psGetAddress")
        End Function
    End Module

    Public NotInheritable Class GlobalFunctions
        Public Shared Function GetGPFunctionName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class
End Namespace
