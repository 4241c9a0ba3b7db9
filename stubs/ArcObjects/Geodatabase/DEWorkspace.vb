' Stand-in for the host's data element of a workspace: the value class ESRI.ArcGIS.Geodatabase.DEWorkspace
' (DEWorkspaceClass) and its data type DEWorkspaceType. The value's text is the workspace's path (a
' folder of shapefiles).
Namespace ESRI.ArcGIS.Geodatabase
    Public Class DEWorkspace
        Implements IGPValue, IDataElement

        Public ReadOnly Property CatalogPath() As String Implements IDataElement.CatalogPath
            Get
                Return m_path
            End Get
        End Property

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

    Public Class DEWorkspaceClass
        Inherits DEWorkspace
    End Class

    Public Class DEWorkspaceType
        Implements IGPDataType
    End Class
End Namespace
