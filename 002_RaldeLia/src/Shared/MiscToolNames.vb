' The names under which the index, calculate, order fields, coordinates, ungenerate, spider and
' Google Earth export tools reach the shared layer: one-line delegates to the tools' name objects
' (GPFunctionNames), to DatasetPaths, to StripParameterPrefix (a layer or table text without its
' prefix) and to SameSpatialReference. Written once here: the point coordinates calculation
' (LORBEVAN.Construct_PointCoordList) and the temporary folder (ET_FileManagement.GetTempPath).
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
    Partial Public NotInheritable Class ET
        ' LORBEVANOrderFields
        Public Shared Function GetName(ByVal index As Integer) As IName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function

        ' LORBEVANSpatialIndex
        Public NotInheritable Class GPTools
            Public Shared Function CreateFunctionName(ByVal index As Integer) As IGPName
                Return GPFunctionNames.CreateFunctionName(index)
            End Function
        End Class

        Partial Public NotInheritable Class GeodatabaseTools
            Public Shared Function RemovePrefixFeatureLayerName(ByVal text As String) As String
                Return StripParameterPrefix(text)
            End Function
        End Class
    End Class

    ' LORBEVANUngenerate
    Partial Public NotInheritable Class GPHelper
        Public Shared Function GetFunctionName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class

    ' LORBEVANCalculate
    Friend NotInheritable Class Mod_GPFunctions
        Public Shared Function GetFunctionName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class
    Friend NotInheritable Class CFunctions
        Public Shared Function GetExpWithoutAmp(ByVal text As String) As String
            Return StripParameterPrefix(text)
        End Function
    End Class

    ' LORBEVANSpiderDiagram
    Friend NotInheritable Class gnrFunctionFactory
        Public Shared Function GetFunctionName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class
    Friend NotInheritable Class gnrDataset
        Public Shared Function RemoveTableKeyword(ByVal text As String) As String
            Return StripParameterPrefix(text)
        End Function
        Public Shared Function GetOutputFieldsKind(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function AddChainEndpointFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function AddSternEndpointFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class
    Friend NotInheritable Class gnrGeometry
        Public Shared Function SameSpatialReference(ByVal a As ISpatialReference, ByVal b As ISpatialReference) As Boolean
            Return DatasetPathFunctions.SameSpatialReference(a, b)
        End Function
    End Class

    ' LORBEVANPolygonCoordinates
    Friend Module PolygonCoordinatesNames
        ''' <summary>The running application (its folder is Info.DirectoryPath).</summary>
        Friend ReadOnly Property gCYVOVOExtension() As Microsoft.VisualBasic.ApplicationServices.ApplicationBase
            Get
                Return My.Application
            End Get
        End Property
        Public Function CleanLayerPath(ByVal text As String) As String
            Return StripParameterPrefix(text)
        End Function
    End Module

    ' LORBEVANPointCoordinates
    Partial Public NotInheritable Class LORBEVAN
        ''' <summary>
        ''' Writes each point's coordinates, rounded to decimals, into two fields of the class itself
        ''' (added where missing), named and typed as the tool's Validate gives them for the output
        ''' kind: the first kind Double fields s6473 and s6482, the second Double fields s6522 and
        ''' s6535, the third text fields s6522 and s6535; an empty kind is the first. The points are
        ''' every feature of the class (currentOnly: the class as the layer gives it). False, with the
        ''' reason in errorMessage, when a field cannot be added (a name that is empty among them) or
        ''' the class cannot be written.
        ''' </summary>
        Public Shared Function Construct_PointCoordList(ByVal fc As IFeatureClass, ByVal kind As String, ByVal currentOnly As Boolean, ByVal decimals As Integer, ByRef errorMessage As String) As Boolean
            Dim first = kind = "" OrElse kind = ResourceStringLoader.s6353
            Dim text = Not first AndAlso kind <> ResourceStringLoader.s6491 AndAlso kind = ResourceStringLoader.s77598
            Dim names = If(first, {ResourceStringLoader.s6473, ResourceStringLoader.s6482}, {ResourceStringLoader.s6522, ResourceStringLoader.s6535})
            Try
                For Each fieldName As String In names
                    If fieldName = "" Then Throw New ArgumentException("A coordinate field has no name")
                    If fc.FindField(fieldName) >= 0 Then Continue For
                    Dim field As IFieldEdit = New Field
                    field.Name = fieldName
                    field.Type = If(text, esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeDouble)
                    fc.AddField(field)
                Next
                Dim cursor = fc.Search(Nothing, False)
                Dim feature = cursor.NextFeature()
                While feature IsNot Nothing
                    If feature.Shape IsNot Nothing Then
                        Dim point = CType(feature.Shape, IPoint)
                        Dim xy = {Math.Round(point.X, decimals), Math.Round(point.Y, decimals)}
                        For i = 0 To 1
                            feature.Value(fc.FindField(names(i))) = If(text, CObj(xy(i).ToString(Globalization.CultureInfo.InvariantCulture)), CObj(xy(i)))
                        Next
                        feature.Store()
                    End If
                    feature = cursor.NextFeature()
                End While
                Return True
            Catch ex As Exception
                errorMessage = ex.Message
                Return False
            End Try
        End Function
    End Class

    ' LORBEVANExportToGoogleEarth
    Friend Module GoogleEarthNames
        Public Function GetIName(ByVal index As Integer) As IName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Module
    Friend NotInheritable Class ET_GeoCalculations_v10
        Public NotInheritable Class ET_FileManagement
            ''' <summary>The folder for temporary files, ending in a separator.</summary>
            Public Shared Function GetTempPath() As String
                Return IO.Path.GetTempPath()
            End Function
        End Class
    End Class

    ' LORBEVANSpiderLink
    Friend Module SpiderLinkNames
        Public Function GetFunctionObject(ByVal index As Integer) As IName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
        Public Function Path2Des(ByVal text As String) As String
            Return StripParameterPrefix(text)
        End Function
        Public Function CompareSpatRefIsEqual(ByVal a As ISpatialReference, ByVal b As ISpatialReference) As Boolean
            Return DatasetPathFunctions.SameSpatialReference(a, b)
        End Function
        Public Function GetShortFieldname(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Function GetPointFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Function GetPointFieldsD(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Module
End Namespace
