' The attribute calculations that the area, length and polyline coordinates tools call
' (et_CalculateArea, et_CalculateLength, ETGWFunctions.PolylineCoordinates): each writes a measure or
' the coordinates of a point of every feature's shape into fields of the feature class itself; and the
' application object that those tools reach as g_ET_Path.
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

    ''' <summary>The polyline coordinates calculation that the polyline coordinates tool calls.</summary>
    Friend NotInheritable Class ETGWFunctions
        ''' <summary>
        ''' Writes, for each polyline of the class, the coordinates of one point into two new fields
        ''' (added where missing) of the class itself, named as the tool's Validate names them:
        ''' "Vertex" and the fraction as a whole percentage, then "_Left", "_Right" or "_Front", then
        ''' "_X" and "_Y". The point lies at the fraction (0 to 1) of the line's length from its start:
        ''' LEFT and RIGHT move it offset units perpendicular to that side of the line; FRONT moves it
        ''' offset units further on along the line (past its end on the last segment's line) and writes
        ''' its coordinates as text. With mapCoordinates the coordinates are the layer's own; without,
        ''' they are taken from the line's first point. False, with the reason in errorMessage, for an
        ''' unknown location or a class that cannot be written.
        ''' </summary>
        Public Shared Function PolylineCoordinates(ByVal fc As IFeatureClass, ByVal fraction As Double, ByVal location As String, ByVal mapCoordinates As Boolean, ByVal offset As Double, ByRef errorMessage As String) As Boolean
            Try
                Dim suffix As String
                Select Case location
                    Case "LEFT" : suffix = "_Left"
                    Case "RIGHT" : suffix = "_Right"
                    Case "FRONT" : suffix = "_Front"
                    Case Else
                        errorMessage = "No location " & location
                        Return False
                End Select
                Dim prefix = "Vertex" & CStr(Math.Round(fraction * 100)) & suffix
                Dim indexes(1) As Integer
                For i = 0 To 1
                    Dim name = prefix & If(i = 0, "_X", "_Y")
                    If fc.FindField(name) < 0 Then
                        Dim field As IFieldEdit = New Field
                        field.Name = name
                        field.Type = If(location = "FRONT", esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeDouble)
                        fc.AddField(field)
                    End If
                    indexes(i) = fc.FindField(name)
                Next
                Dim cursor = fc.Search(Nothing, False)
                Dim feature = cursor.NextFeature()
                While feature IsNot Nothing
                    If feature.Shape IsNot Nothing Then
                        Dim line = CType(feature.Shape, ICurve)
                        Dim point As IConstructPoint = New Point
                        Select Case location
                            Case "LEFT" : point.ConstructOffset(line, esriSegmentExtension.esriNoExtension, fraction, True, -offset)
                            Case "RIGHT" : point.ConstructOffset(line, esriSegmentExtension.esriNoExtension, fraction, True, offset)
                            Case Else : point.ConstructAlong(line, esriSegmentExtension.esriExtendTangentAtTo, fraction * line.Length + offset, False)
                        End Select
                        Dim xy = {CType(point, IPoint).X, CType(point, IPoint).Y}
                        If Not mapCoordinates Then xy = {xy(0) - line.FromPoint.X, xy(1) - line.FromPoint.Y}
                        For i = 0 To 1
                            feature.Value(indexes(i)) = If(location = "FRONT", CObj(xy(i).ToString(Globalization.CultureInfo.InvariantCulture)), CObj(xy(i)))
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
End Namespace
