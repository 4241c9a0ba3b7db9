' Working replacement for the core component etgw_100_92: the clean runs of WGTEGeneralFR that the clean
' wizards call (ET_CleanPolygonRun, ET_CleanPolylineRun, ET_CleanGapsRun, ET_RenodeRun, ET_CleanDangleRun2,
' ET_PolylineGlobalSnap, ET_PointGlobalSnap, ET_CleanContoursRun): each finds its layer by name in the
' map it is given (InputFor, GeneralizeRuns.vb, which deletes the output the wizard has had the user
' confirm to replace) and hands on to the matching operation of ETGW_Core (Clean.vb). Each returns True
' when the output was written, else False with the reason in its message.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase

Namespace etgw_100_92
    Partial Public Class WGTEGeneralFR
        ''' <summary>The kind of tool RenodeWizard hands back to ET_RenodeRun: the one renode there is.</summary>
        Public ReadOnly Property textNewGEO As String = "RENODE"

        ''' <summary>
        ''' Writes the layer's polygons cleaned of their overlaps within tolerance
        ''' (ETGW_Core.CleanPolygon2); when writeOverlaps, the overlaps taken out go to overlapsPath,
        ''' and with addOverlaps that shapefile is added to the map as a layer. statusText is the
        ''' text of the progress line.
        ''' </summary>
        Public Function ET_CleanPolygonRun(ByVal layerName As String, ByVal outPath As String, ByVal tolerance As Double, ByVal writeOverlaps As Boolean, ByVal overlapsPath As String, ByVal addOverlaps As Boolean, ByVal statusText As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            If input Is Nothing Then Return False
            If writeOverlaps Then ConversionOutput.DeleteShapefile(overlapsPath)
            Dim overlaps As IFeatureClass = Nothing
            If New ETGW_CoreClass().CleanPolygon2(input, outPath, tolerance, writeOverlaps, overlapsPath, overlaps, message) Is Nothing Then Return False
            If writeOverlaps AndAlso addOverlaps AndAlso overlaps IsNot Nothing Then AddShapefileLayer(map, overlapsPath)
            Return True
        End Function

        ''' <summary>
        ''' Writes the layer's lines cleaned within tolerance (ETGW_Core.CleanPolyline2): snapped to
        ''' the earlier lines, their shared stretches taken out, cut where they meet; when writeErrors,
        ''' the stretches taken out go to errorsPath, and with addErrors that shapefile is added to the
        ''' map as a layer. tempPath names no file here: the core needs none.
        ''' </summary>
        Public Function ET_CleanPolylineRun(ByVal layerName As String, ByVal outPath As String, ByVal tolerance As Double, ByVal writeErrors As Boolean, ByVal errorsPath As String, ByVal addErrors As Boolean, ByVal tempPath As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            If input Is Nothing Then Return False
            If writeErrors Then ConversionOutput.DeleteShapefile(errorsPath)
            Dim errors As IFeatureClass = Nothing
            If New ETGW_CoreClass().CleanPolyline2(input, outPath, tolerance, writeErrors, errorsPath, errors, message) Is Nothing Then Return False
            If writeErrors AndAlso addErrors AndAlso errors IsNot Nothing Then AddShapefileLayer(map, errorsPath)
            Return True
        End Function

        ''' <summary>A new shapefile path in the temporary folder, for a step's output that a further step reads.</summary>
        Private Shared Function TempShapefile() As String
            Return IO.Path.Combine(IO.Path.GetTempPath(), "cleanrun_" & Guid.NewGuid().ToString("N") & ".shp")
        End Function

        ''' <summary>Adds the shapefile at path to the map as a layer named as the file.</summary>
        Private Shared Sub AddShapefileLayer(ByVal map As IMap, ByVal path As String)
            Dim name = IO.Path.GetFileNameWithoutExtension(path)
            Dim workspace = CType(New ShapefileWorkspaceFactory().OpenFromFile(IO.Path.GetDirectoryName(IO.Path.GetFullPath(path)), 0), IFeatureWorkspace)
            map.AddLayer(New FeatureLayerClass With {.Name = name, .FeatureClass = workspace.OpenFeatureClass(name)})
        End Sub

        ''' <summary>Writes the layer's polygons with the gaps between them filled (ETGW_Core.CleanGaps); question is the wizard's text of its confirmation, not asked again here.</summary>
        Public Function ET_CleanGapsRun(ByVal layerName As String, ByVal outPath As String, ByVal question As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().CleanGaps(input, outPath, message) IsNot Nothing
        End Function

        ''' <summary>Writes the layer's lines cut where they meet (ETGW_Core.Renode); toolType is textNewGEO.</summary>
        Public Function ET_RenodeRun(ByVal layerName As String, ByVal outPath As String, ByVal toolType As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().Renode(input, outPath, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes the layer's lines cleaned of dangles: first each end within fuzzyTolerance of another
        ''' line is moved onto it (ends that near count as meeting), and the lines shorter than tolerance
        ''' with a free end are left out (ETGW_Core.CleanDangles2, one pass; a line with both ends free too);
        ''' then, with snapNearest, each free end within tolerance of another line is moved onto the
        ''' nearest point of that line (CleanDangles2 leaving none out); with snapNode alone, each end
        ''' within tolerance of another line onto that line's nearest end (ETGW_Core.SnapPolylines).
        ''' The lines left go through a shapefile of the temporary folder when they are snapped after.
        ''' toolName is not kept.
        ''' </summary>
        Public Function ET_CleanDangleRun2(ByVal layerName As String, ByVal outPath As String, ByVal tolerance As Double, ByVal toolName As String, ByVal snapNode As Boolean, ByVal snapNearest As Boolean, ByVal fuzzyTolerance As Double, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            If input Is Nothing Then Return False
            Dim core As New ETGW_CoreClass
            If Not snapNode AndAlso Not snapNearest Then Return core.CleanDangles2(input, outPath, tolerance, fuzzyTolerance, False, False, message) IsNot Nothing
            Dim temp = TempShapefile()
            Try
                Dim kept = core.CleanDangles2(input, temp, tolerance, fuzzyTolerance, False, False, message)
                If kept Is Nothing Then Return False
                If snapNearest Then Return core.CleanDangles2(kept, outPath, 0, tolerance, False, False, message) IsNot Nothing
                Return core.SnapPolylines(kept, kept, outPath, tolerance, True, False, "", message) IsNot Nothing
            Finally
                ConversionOutput.DeleteShapefile(temp)
            End Try
        End Function

        ''' <summary>
        ''' Writes the lines of layerName with each end within tolerance of a line of targetLayer moved
        ''' onto it (ETGW_Core.SnapPolylines): insertVertex, onto the nearest point of the line; else,
        ''' snapping to edges (nodes) only, onto its nearest end; else (vertices, or vertices and
        ''' edges) onto its nearest vertex. resultClassName and errorText (texts of the wizard) are not
        ''' kept; onlySelected takes the whole class (the layers hold no selection).
        ''' </summary>
        Public Function ET_PolylineGlobalSnap(ByVal layerName As String, ByVal targetLayer As String, ByVal outPath As String, ByVal resultClassName As String, ByVal tolerance As Double, ByVal vertices As Boolean, ByVal edges As Boolean, ByVal onlySelected As Boolean, ByVal insertVertex As Boolean, ByVal errorText As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Dim target = If(input Is Nothing, Nothing, LayerClass(map, targetLayer, message))
            If target Is Nothing Then Return False
            Dim toEnds = Not insertVertex AndAlso edges AndAlso Not vertices
            Return New ETGW_CoreClass().SnapPolylines(input, target, outPath, tolerance, toEnds, Not insertVertex AndAlso Not toEnds, "", message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes the points of layerName with each within tolerance of a feature of targetLayer moved
        ''' onto it (ETGW_Core.SnapPoints): edges only, onto the nearest point of the nearest feature;
        ''' vertices only, onto the nearest vertex (the target's vertices written as points by
        ''' ETGW_Core.VerticesZMToPoint); vertices and edges, onto the nearest vertex, and those within
        ''' tolerance of none onto the nearest point of a feature. Steps go through shapefiles of the
        ''' temporary folder. statusText is the text of the progress line; onlySelected takes the
        ''' whole class (the layers hold no selection).
        ''' </summary>
        Public Function ET_PointGlobalSnap(ByVal layerName As String, ByVal targetLayer As String, ByVal outPath As String, ByVal statusText As String, ByVal tolerance As Double, ByVal vertices As Boolean, ByVal edges As Boolean, ByVal onlySelected As Boolean, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Dim target = If(input Is Nothing, Nothing, LayerClass(map, targetLayer, message))
            If target Is Nothing Then Return False
            Dim core As New ETGW_CoreClass
            If Not vertices Then Return core.SnapPoints(input, target, outPath, tolerance, True, False, message) IsNot Nothing
            Dim cornersPath = TempShapefile(), snappedPath = TempShapefile()
            Try
                Dim corners = core.VerticesZMToPoint(target, cornersPath, message)
                If corners Is Nothing Then Return False
                If Not edges Then Return core.SnapPoints(input, corners, outPath, tolerance, True, False, message) IsNot Nothing
                Dim snapped = core.SnapPoints(input, corners, snappedPath, tolerance, True, False, message)
                Return snapped IsNot Nothing AndAlso core.SnapPoints(snapped, target, outPath, tolerance, True, False, message) IsNot Nothing
            Finally
                ConversionOutput.DeleteShapefile(cornersPath)
                ConversionOutput.DeleteShapefile(snappedPath)
            End Try
        End Function

        ''' <summary>Writes the layer's contours with their gaps within tolerance closed, lines of one value in heightField joined (ETGW_Core.CleanContourGaps).</summary>
        Public Function ET_CleanContoursRun(ByVal layerName As String, ByVal outPath As String, ByVal heightField As String, ByVal tolerance As Double, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().CleanContourGaps(input, outPath, heightField, tolerance, message) IsNot Nothing
        End Function
    End Class
End Namespace
