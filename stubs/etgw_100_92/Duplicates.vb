' Working replacement for the core component etgw_100_92: the duplicates family of ETGW_Core:
' RemoveExactDuplicates (features whose shape repeats another's left out) and ThinPoints (points
' within a distance of a kept point left out), each written as a new shapefile with the input's
' attributes.
Imports ESRI.ArcGIS.Geodatabase
Imports Nts = NetTopologySuite.Geometries

Namespace etgw_100_92
    Partial Public Class ETGW_Core
        ''' <summary>
        ''' Writes to outPath the features of a class, in order, leaving out each feature whose shape
        ''' has exactly the vertices of an earlier feature's shape or, when a reference class is given,
        ''' of a shape of the reference class. Returns the new class, or Nothing with the reason in
        ''' errorText.
        ''' </summary>
        Public Function RemoveExactDuplicates(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal referenceFeatureClass As IFeatureClass, ByRef errorText As String) As IFeatureClass
            Try
                Dim seen As New List(Of Nts.Geometry)
                If referenceFeatureClass IsNot Nothing Then seen.AddRange(FeaturesOf(referenceFeatureClass).Select(AddressOf ShapeOf))
                Dim def = ShapeDef(inputFeatureClass)
                Return WriteReshaped(inputFeatureClass, outPath, inputFeatureClass.ShapeType, def.HasZ, def.HasM, Nothing,
                    Function(f)
                        Dim shape = ShapeOf(f)
                        If seen.Any(Function(s) s.EqualsExact(shape)) Then Return {}
                        seen.Add(shape)
                        Return {shape}
                    End Function)
            Catch ex As Exception
                errorText = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes to outPath the points of a point class, in order, leaving out each point that lies
        ''' within tolerance of a point kept before it. The points are taken by the value of
        ''' referenceField, highest first, when it names a field, else in order: of points close
        ''' together, the one with the highest value is kept. Returns the new class, or Nothing with
        ''' the reason in errorText.
        ''' </summary>
        Public Function ThinPoints(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal tolerance As Double, ByVal referenceField As String, ByRef errorText As String) As IFeatureClass
            Try
                Dim points As IEnumerable(Of IFeature) = FeaturesOf(inputFeatureClass)
                If Not String.IsNullOrEmpty(referenceField) Then
                    Dim index = inputFeatureClass.Fields.FindField(referenceField)
                    If index < 0 Then Throw New ArgumentException("No field " & referenceField)
                    points = points.OrderByDescending(Function(f) If(IsDBNull(f.Value(index)) OrElse f.Value(index) Is Nothing, Double.MinValue, CDbl(f.Value(index))))
                End If
                Dim kept As New List(Of IFeature)
                For Each point In points
                    If Not kept.Any(Function(k) ShapeOf(k).Distance(ShapeOf(point)) <= tolerance) Then kept.Add(point)
                Next
                Dim def = ShapeDef(inputFeatureClass)
                Return WriteReshaped(inputFeatureClass, outPath, inputFeatureClass.ShapeType, def.HasZ, def.HasM, Nothing,
                    Function(f) If(kept.Contains(f), {ShapeOf(f)}, New Nts.Geometry() {}))
            Catch ex As Exception
                errorText = ex.Message
                Return Nothing
            End Try
        End Function
    End Class
End Namespace
