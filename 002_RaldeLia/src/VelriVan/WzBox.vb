Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile

Namespace VelriVan
''' <summary>
''' Module members are promoted to the namespace, so IsZQNaN can be called there without qualifying
''' it by WzBox.
''' </summary>
Module WzBox
#Region "向导框使用"
    ''' <summary>
    ''' A point counts as lacking height when Z is NaN or when reading Z throws for any reason. So a
    ''' Nothing point also returns True.
    ''' </summary>
    Public Function IsZQNaN(ByVal pP As IPoint) As Boolean
        Try
            ' Double.IsNaN is needed because NaN never equals itself, so comparing Z = Double.NaN
            ' would always be False.
            If Double.IsNaN(pP.Z) Then
                Return True
            Else
                Return False
            End If
        Catch
            Return True
        End Try
    End Function
#End Region

    ''' <summary>
    ''' 向导框需要使用的一些变量
    ''' </summary>
    ''' <remarks></remarks>
    <ComVisible(False)> _
    Friend Structure WzBoxStru
        ''' <summary>
        ''' 用户在向导框选择的图层名称
        ''' </summary>
        ''' <remarks></remarks>
        Public layerName As String
        ''' <summary>
        ''' 用户选择的图层类型
        ''' </summary>
        ''' <remarks></remarks>
        Public layerType As String
        ''' <summary>
        ''' 用户选择的图层实例
        ''' </summary>
        ''' <remarks></remarks>
        Public layerFC As IFeatureClass
        ''' <summary>
        ''' 用户选择的图层的属性值下拉值
        ''' </summary>
        ''' <remarks></remarks>
        Public layerFields As List(Of String)
        ''' <summary>
        ''' 可选择的数字类型的字段
        ''' </summary>
        ''' <remarks></remarks>
        Public numFields As List(Of String)
        ''' <summary>
        ''' 用户选择的图层是否有 Z
        ''' </summary>
        ''' <remarks></remarks>
        Public hasZ As Boolean
        ''' <summary>
        ''' 图层所使用的空间参考
        ''' </summary>
        ''' <remarks></remarks>
        Public spatialReference As ISpatialReference2
        ''' <summary>
        ''' 是地理坐标系统还是投影坐标系统
        ''' </summary>
        ''' <remarks></remarks>
        Public projectionType As String
        ''' <summary>
        ''' 投影的转换参数
        ''' </summary>
        ''' <remarks></remarks>
        Public transParam As IGeoTransformation
        ''' <summary>
        ''' 投影转换的方向
        ''' </summary>
        ''' <remarks></remarks>
        Public transDirection As Integer
        ''' <summary>
        ''' 用户所选图层的标注字符串所选用的属性
        ''' </summary>
        ''' <remarks></remarks>
        Public layerNameField As String
        ''' <summary>
        ''' 用户所选图层的透明度百分比数
        ''' </summary>
        ''' <remarks></remarks>
        Public layerTransparency As Integer
        ''' <summary>
        ''' 用户所选图层的高程值来源，来自于属性表或者固定高程值
        ''' </summary>
        ''' <remarks></remarks>
        Public layerZFrom As String
        ''' <summary>
        ''' 用户所选的图层的属性中的高程值
        ''' </summary>
        ''' <remarks></remarks>
        Public layerZValue As String
        ''' <summary>
        ''' 用户输入的固定高程值
        ''' </summary>
        ''' <remarks></remarks>
        Public constZValue As Double
        ''' <summary>
        ''' 用户所选的高程值的单位
        ''' </summary>
        ''' <remarks></remarks>
        Public layerZUnits As String
        ''' <summary>
        ''' 用户所选的图层采用的设置高程点所依据面的名称
        ''' </summary>
        ''' <remarks></remarks>
        Public settingAltitude As String
        ''' <summary>
        ''' 用户所选的图层是否扩展矢量
        ''' </summary>
        ''' <remarks></remarks>
        Public bExtrude As Boolean
        ''' <summary>
        ''' 用户所选的图层是否采用标签
        ''' </summary>
        ''' <remarks></remarks>
        Public bLabel As Boolean
        ''' <summary>
        ''' 用户所选的图层是否需要符号
        ''' </summary>
        ''' <remarks></remarks>
        Public labelSymbol As String
        ''' <summary>
        ''' 用户所选的图层是否设置标注比例尺
        ''' </summary>
        ''' <remarks></remarks>
        Public labelScale As Double

#Region "基本操作所使用的变量"
        ''' <summary>
        ''' Assigning a WzBoxStru copies the structure, but its reference fields are not duplicated.
        ''' This dictionary, the lists, the feature class and the spatial reference are shared by
        ''' every copy. These fields are Nothing until assigned, and numeric and Boolean fields
        ''' start at zero and False.
        ''' </summary>
        Public styleDictionary As Dictionary(Of String, String)
#End Region
    End Structure
End Module
End Namespace
