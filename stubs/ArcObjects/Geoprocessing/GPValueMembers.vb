' Stand-in for members of the host's geoprocessing interfaces that tools call on them, written as
' extension members so that the interfaces' implementers stay as they are:
' ESRI.ArcGIS.Geodatabase.IGPValue.DataType (the data type of a value, with its Name as the host gives
' it; a TIN value that names a TIN layer of the focus map is a "Tin Layer"), IGPMessages.Messages (the
' messages as a list), and
' ESRI.ArcGIS.Geoprocessing.IGPUtilities.OpenDataset (the dataset a value names) and DecodeLayer (the
' layer of the focus map a value names).
Imports System.Runtime.CompilerServices
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Geoprocessing
    Public Module GPValueMembers
        ''' <summary>The data type of a value, named as the host names it ("" for a kind not named here).</summary>
        <Extension>
        Public Function DataType(ByVal value As IGPValue) As GPValueDataType
            Dim name = ""
            If TypeOf value Is GPFeatureLayer Then name = "Feature Layer"
            If TypeOf value Is DEFeatureClass Then name = "Feature Class"
            If TypeOf value Is DETin Then name = If(ESRI.ArcGIS.Carto.TinLayerClass.Named(value.GetAsText()) Is Nothing, "Tin", "Tin Layer")
            If TypeOf value Is DEWorkspace Then name = "Workspace"
            If TypeOf value Is GPString Then name = "String"
            If TypeOf value Is GPDouble Then name = "Double"
            If TypeOf value Is GPLong Then name = "Long"
            If TypeOf value Is GPBoolean Then name = "Boolean"
            Return New GPValueDataType With {.Name = name}
        End Function

        ''' <summary>The messages, in order.</summary>
        <Extension>
        Public Function Messages(ByVal list As IGPMessages) As List(Of IGPMessage)
            Return Enumerable.Range(0, list.Count).Select(Function(i) list.GetMessage(i)).ToList()
        End Function

        ''' <summary>The dataset that a value's text names (a shapefile here; for a TIN value the TIN of a shapefile of points with Z), or Nothing when none exists.</summary>
        <Extension>
        Public Function OpenDataset(ByVal utilities As IGPUtilities, ByVal value As IGPValue) As Object
            If Not ShapefileWorkspace.Exists(value.GetAsText()) Then Return Nothing
            If TypeOf value Is DETin Then Return TinClass.Open(value.GetAsText())
            Return ShapefileWorkspace.Open(value.GetAsText())
        End Function

        ''' <summary>The layer of the running application's focus map whose name is the value's text, or Nothing.</summary>
        <Extension>
        Public Function DecodeLayer(ByVal utilities As IGPUtilities, ByVal value As IGPValue) As ESRI.ArcGIS.Carto.ILayer
            If ESRI.ArcGIS.Framework.AppRef.Running Is Nothing Then Return Nothing
            Dim map = CType(ESRI.ArcGIS.Framework.AppRef.Running.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap
            For i = 0 To map.LayerCount - 1
                If map.Layer(i).Name = value.GetAsText() Then Return map.Layer(i)
            Next
            Return Nothing
        End Function
    End Module

    ''' <summary>A value's data type as IGPValue.DataType gives it: its name.</summary>
    Public Class GPValueDataType
        Implements IGPDataType
        Public Property Name() As String
    End Class
End Namespace
