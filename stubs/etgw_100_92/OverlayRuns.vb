' Working replacement for the core component etgw_100_92: the overlay runs of WGTEGeneralFR that the
' overlay wizards call (ET_ClipRun, ET_BufferRun, ET_EraseRun2, ET_SymmDiffRun, ET_AppendLayersRun, ET_SplitByAttributesRun,
' ET_ClipWithPolygonsRun) and the surface runs (ET_MeshRun, ET_TinRun,
' ET_PointToPointZMRun): each finds its layers by name in the
' map it is given (InputFor, GeneralizeRuns.vb, which deletes the output the wizard has had the user
' confirm to replace) and hands on to the matching operation of ETGW_Core (Overlay.vb); ClipIt, the
' clip of ETGW_Core, is the erase's overlay with the intersection in place of the difference; MergeAll
' is Merge followed by Merge's append for further inputs; PointToPointZandM gives points Z and M values
' from two fields. Each run returns True when the output was written, else False with the reason in its
' message; ET_AppendLayersRun the other way round, as an HRESULT (its wizard shows success on False).
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase

Namespace etgw_100_92
    Partial Public Class ETGW_Core
        ''' <summary>
        ''' Writes to outPath each feature of the input with the parts of its shape inside the polygons of
        ''' clipFC, with its attributes; a feature wholly outside is left out. Vertices within tolerance of
        ''' the clip polygons' are snapped to them first.
        ''' </summary>
        Public Function ClipIt(ByVal input As IFeatureClass, ByVal clipFC As IFeatureClass, ByVal outPath As String, ByVal tolerance As Double, ByRef message As String) As IFeatureClass
            Try
                Dim cutter = UnionOf(clipFC)
                Dim def = ShapeDef(input)
                Return WriteReshaped(input, outPath, input.ShapeType, def.HasZ, def.HasM, Nothing,
                    Function(f) Overlaid(ShapeOf(f), cutter, tolerance, Function(a, b) a.Intersection(b)))
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function
    End Class

    Partial Public Class WGTEGeneralFR
        ''' <summary>The two classes of the map's layers of these names, with any dataset at outPath deleted; False when either is missing.</summary>
        Private Shared Function InputsFor(ByVal map As IMap, ByVal layer1 As String, ByVal layer2 As String, ByVal outPath As String, ByRef input1 As IFeatureClass, ByRef input2 As IFeatureClass, ByRef message As String) As Boolean
            input2 = LayerClass(map, layer2, message)
            If input2 Is Nothing Then Return False
            input1 = InputFor(map, layer1, outPath, message)
            Return input1 IsNot Nothing
        End Function

        ''' <summary>Clips the layer's features with the polygons of the clip layer (ETGW_Core.ClipIt), snapped within fuzzy. statusText is the progress line's text.</summary>
        Public Function ET_ClipRun(ByVal layerName As String, ByVal clipLayer As String, ByVal outPath As String, ByVal statusText As String, ByVal fuzzy As Double, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input, clipFC As IFeatureClass
            Return InputsFor(map, layerName, clipLayer, outPath, input, clipFC, message) AndAlso New ETGW_CoreClass().ClipIt(input, clipFC, outPath, fuzzy, message) IsNot Nothing
        End Function

        ''' <summary>Writes the layer's features grown by distance (ETGW_Core.Buffer) and adds the output to the map.</summary>
        Public Function ET_BufferRun(ByVal layerName As String, ByVal outPath As String, ByVal distance As Double, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            If input Is Nothing OrElse New ETGW_CoreClass().Buffer(input, outPath, distance, message) Is Nothing Then Return False
            AddShapefileLayer(map, outPath)
            Return True
        End Function

        ''' <summary>Takes the polygons of the erase layer away from the layer's features (ETGW_Core.EraseIt), snapped within fuzzy.</summary>
        Public Function ET_EraseRun2(ByVal layerName As String, ByVal eraseLayer As String, ByVal outPath As String, ByVal statusText As String, ByVal fuzzy As Double, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input, eraseFC As IFeatureClass
            Return InputsFor(map, layerName, eraseLayer, outPath, input, eraseFC, message) AndAlso New ETGW_CoreClass().EraseIt(input, eraseFC, outPath, fuzzy, message) IsNot Nothing
        End Function

        ''' <summary>Writes the parts of either layer's polygons that the other's do not cover (ETGW_Core.SymmetricalDifference), snapped within fuzzy.</summary>
        Public Function ET_SymmDiffRun(ByVal layerName As String, ByVal otherLayer As String, ByVal outPath As String, ByVal statusText As String, ByVal fuzzy As Double, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input, other As IFeatureClass
            Return InputsFor(map, layerName, otherLayer, outPath, input, other, message) AndAlso New ETGW_CoreClass().SymmetricalDifference(input, other, outPath, fuzzy, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes to outPath the features of the target layer, then those of each source layer
        ''' (ETGW_Core.Merge, then its append for the sources after the first), all with the target's
        ''' fields; empty names (the array's last slot) are skipped. statusText is the progress line's
        ''' text. Returns as an HRESULT does: False when the output was written, True on an error, with
        ''' its reason in message.
        ''' </summary>
        Public Function ET_AppendLayersRun(ByVal sourceLayers() As String, ByVal targetLayer As String, ByVal outPath As String, ByVal statusText As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim sources As New List(Of IFeatureClass)
            For Each name In sourceLayers.Where(Function(n) Not String.IsNullOrEmpty(n))
                sources.Add(LayerClass(map, name, message))
                If sources.Last() Is Nothing Then Return True
            Next
            Dim target = InputFor(map, targetLayer, outPath, message)
            If target Is Nothing OrElse sources.Count = 0 Then Return True
            Return New ETGW_CoreClass().MergeAll(target, sources, outPath, message) Is Nothing
        End Function

        ''' <summary>
        ''' Writes, for each value of the field in the layer, a shapefile in the folder workspace named
        ''' prefix and the value, holding the layer's features with that value (ETGW_Core.SplitByAttributes);
        ''' with addToMap each is added to the map as a layer. category (the statistics' category) is not
        ''' kept. False, with the reason in message, when the layer or field is missing or an output
        ''' cannot be written.
        ''' </summary>
        Public Function ET_SplitByAttributesRun(ByVal layerName As String, ByVal workspace As String, ByVal prefix As String, ByVal fieldName As String, ByVal addToMap As Boolean, ByVal category As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = LayerClass(map, layerName, message)
            Dim since = Date.Now.AddSeconds(-1)
            If input Is Nothing OrElse Not New ETGW_CoreClass().SplitByAttributes(input, workspace, "", fieldName, False, Nothing, message, If(prefix, "")) Then Return False
            If addToMap Then AddWritten(map, workspace, since)
            Return True
        End Function

        ''' <summary>
        ''' Clips the layer's features with the polygons of the split layer, one shapefile in the folder
        ''' workspace for each value of the split layer's field fieldName, named prefix and the value
        ''' (ETGW_Core.SplitByLocation, vertices snapped within tolerance); with addToMap each is added to
        ''' the map as a layer. statusText and category (the progress line, the statistics' category) are
        ''' not kept.
        ''' </summary>
        Public Function ET_ClipWithPolygonsRun(ByVal layerName As String, ByVal splitLayer As String, ByVal workspace As String, ByVal tolerance As Double, ByVal prefix As String, ByVal fieldName As String, ByVal addToMap As Boolean, ByVal statusText As String, ByVal category As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = LayerClass(map, layerName, message)
            Dim splitFC = If(input Is Nothing, Nothing, LayerClass(map, splitLayer, message))
            Dim since = Date.Now.AddSeconds(-1)
            If splitFC Is Nothing OrElse Not New ETGW_CoreClass().SplitByLocation(input, splitFC, workspace, tolerance, prefix, fieldName, False, Nothing, message) Then Return False
            If addToMap Then AddWritten(map, workspace, since)
            Return True
        End Function

        ''' <summary>Adds to the map a layer for each shapefile of the folder written since the time given, named as the file.</summary>
        Private Shared Sub AddWritten(ByVal map As IMap, ByVal folder As String, ByVal since As Date)
            Dim workspace = CType(New ShapefileWorkspaceFactory().OpenFromFile(folder, 0), IFeatureWorkspace)
            For Each file In IO.Directory.GetFiles(folder, "*.shp").Where(Function(f) IO.File.GetLastWriteTime(f) >= since).OrderBy(Function(f) f)
                Dim name = IO.Path.GetFileNameWithoutExtension(file)
                map.AddLayer(New FeatureLayerClass With {.Name = name, .FeatureClass = workspace.OpenFeatureClass(name)})
            Next
        End Sub

        ''' <summary>
        ''' Writes the Thiessen polygons of the layer's points (ETGW_Core.BuildThiessen), clipped to the
        ''' points' extent grown by bufferDistance when useBuffer is set, with the points' attributes when
        ''' withAttributes is set. kind and statusText (a hidden text, the progress line) are not kept.
        ''' </summary>
        Public Function ET_MeshRun(ByVal layerName As String, ByVal outPath As String, ByVal kind As String, ByVal useBuffer As Boolean, ByVal bufferDistance As Double, ByVal withAttributes As Boolean, ByVal statusText As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().BuildThiessen(input, outPath, useBuffer, bufferDistance, withAttributes, message) IsNot Nothing
        End Function

        ''' <summary>Writes the TIN of the layer's vertices, the heights from heightField (ETGW_Core.BuildTIN). statusText is the progress line's text.</summary>
        Public Function ET_TinRun(ByVal layerName As String, ByVal outPath As String, ByVal heightField As String, ByVal statusText As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().BuildTIN(input, outPath, heightField, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes the layer's points with values of its fields as Z or M values: mode "Z" or "M" takes
        ''' the one field fields names (ETGW_Core.PointToPointZM), "Z_M" the Z field and the M field that
        ''' fields names, separated by a space (ETGW_Core.PointToPointZandM). statusText is the progress line's text.
        ''' </summary>
        Public Function ET_PointToPointZMRun(ByVal layerName As String, ByVal outPath As String, ByVal statusText As String, ByVal fields As String, ByVal mode As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            If input Is Nothing Then Return False
            Dim core As New ETGW_CoreClass
            If mode <> "Z_M" Then Return core.PointToPointZM(input, outPath, fields, mode, message) IsNot Nothing
            Dim names = fields.Split(" "c)
            Return core.PointToPointZandM(input, outPath, names(0), names(1), message) IsNot Nothing
        End Function
    End Class

    Partial Public Class ETGW_Core
        ''' <summary>Each point of a point class with the value of zField as its Z value and of mField as its M value, with its attributes.</summary>
        Public Function PointToPointZandM(ByVal input As IFeatureClass, ByVal outPath As String, ByVal zField As String, ByVal mField As String, ByRef message As String) As IFeatureClass
            Try
                Dim z = input.Fields.FindField(zField), m = input.Fields.FindField(mField)
                If z < 0 OrElse m < 0 Then Throw New ArgumentException("the input has no field " & If(z < 0, zField, mField))
                Dim value = Function(f As IFeature, i As Integer) If(IsDBNull(f.Value(i)), Double.NaN, Convert.ToDouble(f.Value(i)))
                Return WriteReshaped(input, outPath, ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint, True, True, Nothing,
                    Function(f) {ConvFactory.CreatePoint(New NetTopologySuite.Geometries.CoordinateZM(ShapeOf(f).Coordinate.X, ShapeOf(f).Coordinate.Y, value(f, z), value(f, m)))})
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>Merge of the first class with the first of the others, then each further one appended by field name; Nothing when their shape types differ.</summary>
        Public Function MergeAll(ByVal target As IFeatureClass, ByVal sources As List(Of IFeatureClass), ByVal outPath As String, ByRef message As String) As IFeatureClass
            If sources.Any(Function(s) s.ShapeType <> target.ShapeType) Then
                message = "the inputs hold different shape types"
                Return Nothing
            End If
            Dim output = Merge(target, sources(0), outPath, message)
            If output Is Nothing Then Return Nothing
            For Each source In sources.Skip(1)
                AppendByName(output, source, Function(f) {ShapeOf(f)}, Nothing, Nothing)
            Next
            Return output
        End Function
    End Class
End Namespace
