' Stand-in for the host's feature layer value ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
' (GPFeatureLayerClass) and its data type GPFeatureLayerType (GPFeatureLayerTypeClass). The value is
' text: a layer name of the focus map or a dataset path; GPUtilities decodes it.
Imports System.IO
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Geoprocessing
    Public Class GPFeatureLayer
        Implements IGPValue, ESRI.ArcGIS.esriSystem.IClone

        Private m_text As String = ""

        Public Function GetAsText() As String Implements IGPValue.GetAsText
            Return m_text
        End Function

        ''' <summary>
        ''' Sets the text. A bare dataset name (no folder) that names a dataset in the folder of the
        ''' path the value held is taken as that dataset's path, as the host resolves names in the
        ''' current workspace.
        ''' </summary>
        Public Function SetAsText(ByVal text As String) As IGPMessage Implements IGPValue.SetAsText
            text = If(text, "")
            If text <> "" AndAlso Path.GetFileName(text) = text AndAlso Path.IsPathRooted(m_text) Then
                Dim inFolder = Path.Combine(Path.GetDirectoryName(m_text), text)
                If DataSourcesFile.ShapefileWorkspace.Exists(inFolder) Then text = inFolder
            End If
            m_text = text
            Return New GPMessage
        End Function

        Public Function IsEmpty() As Boolean Implements IGPValue.IsEmpty
            Return m_text = ""
        End Function

        Public Function Clone() As ESRI.ArcGIS.esriSystem.IClone Implements ESRI.ArcGIS.esriSystem.IClone.Clone
            Return DirectCast(MemberwiseClone(), GPFeatureLayer)
        End Function
    End Class

    Public Class GPFeatureLayerClass
        Inherits GPFeatureLayer
    End Class

    Public Class GPFeatureLayerType
        Implements IGPDataType, IGPFeatureLayerType
    End Class

    Public Class GPFeatureLayerTypeClass
        Inherits GPFeatureLayerType
    End Class
End Namespace
