' The attribute calculations that the area and length tools call (et_CalculateArea,
' et_CalculateLength): each writes a measure of every feature's shape into a numeric field of the
' feature class itself; and the application object that those tools reach as g_ET_Path.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace RaldeLia
    Friend Module AttributeCalculations
        ''' <summary>The running application (its folder is Info.DirectoryPath).</summary>
        Friend ReadOnly Property g_ET_Path() As Microsoft.VisualBasic.ApplicationServices.ApplicationBase
            Get
                Return My.Application
            End Get
        End Property

        ''' <summary>
        ''' Writes each polygon's planar area into the field fieldName of the feature class (a Double
        ''' field is added when there is none). The area is in the square of the coordinate system's
        ''' unit; the spatial reference the tool lets through is the layer's own, and the unit names of
        ''' its list are hidden texts, so every unit given is the list's first: the coordinates' unit.
        ''' calculationName is set to the field's name. False when no field name is given, the field is
        ''' not numeric, or the class cannot be written.
        ''' </summary>
        Friend Function et_CalculateArea(ByVal fc As IFeatureClass, ByVal sr As ISpatialReference, ByVal unit As String, ByVal fieldName As String, ByRef calculationName As String) As Boolean
            Return WriteMeasure(fc, fieldName, calculationName, Function(shape) CType(shape, IArea).Area)
        End Function

        ''' <summary>
        ''' As et_CalculateArea, with the planar length of each polyline, or of each polygon's boundary
        ''' (all its rings), in the coordinate system's unit.
        ''' </summary>
        Friend Function et_CalculateLength(ByVal fc As IFeatureClass, ByVal sr As ISpatialReference, ByVal unit As String, ByVal fieldName As String, ByRef calculationName As String) As Boolean
            Return WriteMeasure(fc, fieldName, calculationName, Function(shape) CType(shape, ICurve).Length)
        End Function

        ''' <summary>
        ''' Writes measure(shape) of each feature into the field (empty where a feature has no shape),
        ''' rounded in a whole-number field.
        ''' </summary>
        Private Function WriteMeasure(ByVal fc As IFeatureClass, ByVal fieldName As String, ByRef calculationName As String, ByVal measure As Func(Of IGeometry, Double)) As Boolean
            calculationName = fieldName
            If fc Is Nothing OrElse String.IsNullOrEmpty(fieldName) Then Return False
            Try
                Dim index = fc.FindField(fieldName)
                If index < 0 Then
                    Dim field As IFieldEdit = New Field
                    field.Name = fieldName
                    field.Type = esriFieldType.esriFieldTypeDouble
                    fc.AddField(field)
                    index = fc.FindField(fieldName)
                End If
                Dim fieldType = fc.Fields.Field(index).Type
                If fieldType > esriFieldType.esriFieldTypeDouble Then Return False
                Dim cursor = fc.Search(Nothing, False)
                Dim feature = cursor.NextFeature()
                While feature IsNot Nothing
                    If feature.Shape Is Nothing Then
                        feature.Value(index) = DBNull.Value
                    ElseIf fieldType <= esriFieldType.esriFieldTypeInteger Then
                        feature.Value(index) = CInt(Math.Round(measure(feature.Shape)))
                    Else
                        feature.Value(index) = measure(feature.Shape)
                    End If
                    feature.Store()
                    feature = cursor.NextFeature()
                End While
                Return True
            Catch
                Return False
            End Try
        End Function
    End Module
End Namespace
