' Working replacement for the core component etgw_100_92: the runs of WGTEGeneralFR that the surface
' and TIN wizards call (ET_AnalyseTINRun, ET_CalcAreaZRun, ET_EsriTIN2TINRun, ET_GetZFromSurfaceRun,
' ET_InterpolateZ, ET_GetZCharacteristicsRun) and the Helmert transformation of the transformation form
' (GWTInitHelmertparams, GWTTransformGRID). Each finds its layers by name in the map it is given
' (LayerClass, ConversionRuns.vb; InputFor, GeneralizeRuns.vb, which deletes the output the user
' confirmed to replace) and hands on to the operations of ETGW_Core in Tins.vb. Each returns True when
' the output was written, else False with the reason in its ByRef message.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

Namespace etgw_100_92
    Partial Public Class WGTEGeneralFR
        ''' <summary>
        ''' Writes the layer's polygons with Z values (TIN triangles) with the characteristics asked
        ''' for (ETGW_Core.TinCharacteristics): slope, hillshade (lit from azimuth and altitude, in
        ''' degrees), aspect, surface area, elevation. answer is the wizard's reply code ("0"), which the
        ''' run needs not.
        ''' </summary>
        Public Function ET_AnalyseTINRun(ByVal layerName As String, ByVal outPath As String, ByVal answer As String, ByVal slope As Boolean, ByVal hillshade As Boolean, ByVal aspect As Boolean, ByVal area As Boolean, ByVal azimuth As Double, ByVal altitude As Double, ByVal elevation As Boolean, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().TinCharacteristics(input, outPath, elevation, slope, aspect, hillshade, area, azimuth, altitude, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Gives the layer's polygons their area along their Z values (ETGW_Core.SurfaceAreaZ):
        ''' outputOption "Update same" writes it into the layer's own class, any other ("Create new")
        ''' into a copy at outPath. inputLabel is a label the run needs not.
        ''' </summary>
        Public Function ET_CalcAreaZRun(ByVal layerName As String, ByVal outPath As String, ByVal outputOption As String, ByVal inputLabel As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim same = outputOption = "Update same"
            Dim input = If(same, LayerClass(map, layerName, message), InputFor(map, layerName, outPath, message))
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().SurfaceAreaZ(input, outPath, same, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes the triangles of the map's TIN layer of this name as polygons with Z values
        ''' (ETGW_Core.TinToPolygonZ), with the characteristics asked for: elevation, slope, aspect,
        ''' hillshade (lit from azimuth and altitude, in degrees), surface area. settingsPath is the
        ''' extension's settings file, of which the run needs nothing.
        ''' </summary>
        Public Function ET_EsriTIN2TINRun(ByVal tinLayerName As String, ByVal outPath As String, ByVal settingsPath As String, ByVal elevation As Boolean, ByVal slope As Boolean, ByVal aspect As Boolean, ByVal hillshade As Boolean, ByVal azimuth As Double, ByVal altitude As Double, ByVal area As Boolean, ByVal map As IMap, ByRef message As String) As Boolean
            Dim layer As ITinLayer = Nothing
            For i = 0 To map.LayerCount - 1
                If TypeOf map.Layer(i) Is ITinLayer AndAlso map.Layer(i).Name = tinLayerName Then layer = CType(map.Layer(i), ITinLayer)
            Next
            If layer Is Nothing Then
                message = tinLayerName & ": no such TIN layer in the map"
                Return False
            End If
            ConversionOutput.DeleteShapefile(outPath)
            Return New ETGW_CoreClass().TinToPolygonZ(layer.Dataset, outPath, elevation, slope, aspect, hillshade, area, azimuth, altitude, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes the features of featuresLayer (lines or polygons) with Z values from the surface of
        ''' the points layer (ETGW_Core.ZFromPoints): the feature layer at pointsPosition in the map
        ''' (from 0, the top), or, where there is none, the one named pointsLayer. errorText is a label
        ''' the run needs not.
        ''' </summary>
        Public Function ET_GetZFromSurfaceRun(ByVal featuresLayer As String, ByVal pointsLayer As String, ByVal outPath As String, ByVal pointsPosition As String, ByVal errorText As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim place = If(IsNumeric(pointsPosition), CInt(pointsPosition), -1)
            Dim atPlace = If(place >= 0 AndAlso place < map.LayerCount, TryCast(map.Layer(place), IFeatureLayer), Nothing)
            Dim points = If(atPlace IsNot Nothing, atPlace.FeatureClass, LayerClass(map, pointsLayer, message))
            Dim input = If(points Is Nothing, Nothing, InputFor(map, featuresLayer, outPath, message))
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().ZFromPoints(input, points, outPath, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes the features of pointsLayer with Z values from the surface of surfaceLayer, polygons
        ''' with Z (ETGW_Core.InterpolateZ). tracePath names a trace file, which the run writes not.
        ''' </summary>
        Public Function ET_InterpolateZ(ByVal surfaceLayer As String, ByVal pointsLayer As String, ByVal outPath As String, ByVal tracePath As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim surface = LayerClass(map, surfaceLayer, message)
            Dim input = If(surface Is Nothing, Nothing, InputFor(map, pointsLayer, outPath, message))
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().InterpolateZ(input, surface, outPath, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Checks the Z values of the layer's points against their neighbours within lineTolerance
        ''' (ETGW_Core.CheckPointsZ): a slope of more than angleTolerance degrees, or a Z of noData or
        ''' more from zero, is marked; written into the layer's own class with sameLayer, else into a
        ''' new class at outPath. False when no point has a Z value or the output cannot be written.
        ''' </summary>
        Public Function ET_GetZCharacteristicsRun(ByVal layerName As String, ByVal sameLayer As Boolean, ByVal outPath As String, ByVal angleTolerance As Integer, ByVal lineTolerance As Integer, ByVal noData As Double, ByVal map As IMap) As Boolean
            Dim message As String = ""
            Dim input = If(sameLayer, LayerClass(map, layerName, message), InputFor(map, layerName, outPath, message))
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().CheckPointsZ(input, outPath, sameLayer, angleTolerance, lineTolerance, noData, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Sets up the parameters of a plane Helmert transformation into handle: params holds the
        ''' shift in X and in Y, the rotation in degrees (counterclockwise) and the change of scale in
        ''' millionths; a missing or empty one is 0, any further ones are not read.
        ''' </summary>
        Public Sub GWTInitHelmertparams(ByRef handle As Object, ByVal params As String())
            Dim values = Enumerable.Range(0, 4).Select(Function(i) If(params Is Nothing OrElse i >= params.Length OrElse String.IsNullOrEmpty(params(i)), 0.0, Double.Parse(params(i), Globalization.CultureInfo.InvariantCulture))).ToArray()
            handle = New HelmertParameters With {.TranslationX = values(0), .TranslationY = values(1), .Rotation = values(2), .ScalePpm = values(3)}
        End Sub

        ''' <summary>
        ''' Writes the features of the shapefile at inputPath moved by the Helmert transformation that
        ''' handle holds (ETGW_Core.HelmertTransform) as a new shapefile at outputPath (one there is
        ''' replaced). parameterCount is the number of parameters of the transformation the caller asks
        ''' for: below 4 only the shift is applied. Throws when the transformation fails.
        ''' </summary>
        Public Sub GWTTransformGRID(ByVal handle As Object, ByVal inputPath As String, ByVal outputPath As String, ByVal parameterCount As Integer)
            Dim helmert = DirectCast(handle, HelmertParameters)
            Dim message As String = ""
            Dim folder As IFeatureWorkspace = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory().OpenFromFile(IO.Path.GetDirectoryName(IO.Path.GetFullPath(inputPath)), 0)
            Dim input = folder.OpenFeatureClass(IO.Path.GetFileName(inputPath))
            ConversionOutput.DeleteShapefile(outputPath)
            Dim whole = parameterCount >= 4
            If New ETGW_CoreClass().HelmertTransform(input, outputPath, helmert.TranslationX, helmert.TranslationY, If(whole, helmert.Rotation, 0), If(whole, helmert.ScalePpm, 0), message) Is Nothing Then
                Throw New InvalidOperationException(message)
            End If
        End Sub
    End Class

    ''' <summary>The parameters of a plane Helmert transformation, as GWTInitHelmertparams sets them up.</summary>
    Public Class HelmertParameters
        Public TranslationX As Double
        Public TranslationY As Double
        Public Rotation As Double
        Public ScalePpm As Double
    End Class
End Namespace
