' Stand-in for the host's data element of a feature class: ESRI.ArcGIS.Geodatabase.IDETable,
' IDEFeatureClass, the value class DEFeatureClass (DEFeatureClassClass) and its data type
' DEFeatureClassType (DEFeatureClassTypeClass). The value's text is the dataset's path; it keeps the
' fields, shape type and whether shapes carry Z and M values, as a tool gives them to its output.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase
    Public Interface IDETable
        Property Fields() As IFields
    End Interface

    Public Interface IDEFeatureClass
        Property ShapeType() As esriGeometryType
        Property HasZ() As Boolean
        Property HasM() As Boolean
    End Interface

    Public Class DEFeatureClass
        Implements IGPValue, IDETable, IDEFeatureClass, IClone, IGPDETable, IDEDataset

        Private m_path As String = ""

        Public Property Fields() As IFields Implements IDETable.Fields
        Public Property ShapeType() As esriGeometryType Implements IDEFeatureClass.ShapeType
        Public Property HasZ() As Boolean Implements IDEFeatureClass.HasZ
        Public Property HasM() As Boolean Implements IDEFeatureClass.HasM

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

        Public Function Clone() As IClone Implements IClone.Clone
            Return DirectCast(MemberwiseClone(), DEFeatureClass)
        End Function
    End Class

    Public Class DEFeatureClassClass
        Inherits DEFeatureClass
    End Class

    Public Class DEFeatureClassType
        Implements IGPDataType, Global.ESRI.ArcGIS.Geoprocessing.IGPFeatureClassType
    End Class

    Public Class DEFeatureClassTypeClass
        Inherits DEFeatureClassType
    End Class
End Namespace
