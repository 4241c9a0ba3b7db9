' Stand-in for the host's data element of a file: ESRI.ArcGIS.DataSourcesFile.DEFile (a value whose text
' is the file's path; DEFileClass) and its data type DEFileType (DEFileTypeClass).
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.DataSourcesFile
    Public Class DEFile
        Implements IGPValue

        Private m_path As String = ""

        Public Function GetAsText() As String Implements IGPValue.GetAsText
            Return m_path
        End Function

        Public Function SetAsText(ByVal text As String) As IGPMessage Implements IGPValue.SetAsText
            m_path = If(text, "")
            Return New GPMessage
        End Function

        Public Function IsEmpty() As Boolean Implements IGPValue.IsEmpty
            Return m_path = ""
        End Function
    End Class

    Public Class DEFileClass
        Inherits DEFile
    End Class

    Public Class DEFileType
        Implements IGPDataType
    End Class

    Public Class DEFileTypeClass
        Inherits DEFileType
    End Class
End Namespace
