' Working replacement for the maker's Google Earth export library, namespace ET_ExportToGE, that the
' export to Google Earth tool calls: the layer's export settings (LayerProps) and the writing of a
' KML document's style, schema and placemarks with System.Xml (ET_ArcMapGlobalFunctions), and its
' path helpers (ET_StringManagement). Coordinates go from the layer's coordinate system to the KML's
' (WGS 1984) with the projection engine ProjNET, from the systems' well-known text.
Imports System.Globalization
Imports System.Xml
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports Nts = NetTopologySuite.Geometries

Namespace ET_ExportToGE
    Public NotInheritable Class ET_StringManagement
        ''' <summary>A layer text without its where clause: the part before "|".</summary>
        Public Shared Function RemoveWhereClause(ByVal text As String) As String
            Return text.Split("|"c)(0)
        End Function

        ''' <summary>A path's file name without its extension.</summary>
        Public Shared Function GetBaseFromPath(ByVal path As String) As String
            Return IO.Path.GetFileNameWithoutExtension(path)
        End Function
    End Class

    Public NotInheritable Class ET_ArcMapGlobalFunctions
        ''' <summary>What the export writes of a layer, as the tool sets it.</summary>
        Public Class LayerProps
            Public layerName As String
            Public layerType As String
            Public layerFC As IFeatureClass
            Public spatialReference As ISpatialReference
            Public transParam As Object
            Public projectionType As String
            Public transDirection As Integer
            Public hasZ As Boolean
            Public layerFields As List(Of String)
            Public numFields As List(Of String)
            Public layerNameField As String
            Public layerTransparency As Integer
            Public layerZFrom As String
            Public layerZValue As String
            Public layerZUnits As String
            Public settingAltitude As String
            Public bExtrude As Boolean
            Public bLabel As Boolean
            Public labelSymbol As String
            Public labelScale As Double
            Public styleDictionary As Dictionary(Of String, String)
        End Class

        Public Shared Function IsCoordinateSystemGeographic(ByVal fc As IFeatureClass) As Boolean
            Return TypeOf CType(fc, IGeoDataset).SpatialReference Is IGeographicCoordinateSystem
        End Function

        ''' <summary>Whether coordinates go from one system to the other as they are: both geographic.</summary>
        Public Shared Function IsProjectionAvailable(ByVal source As ISpatialReference, ByVal target As ISpatialReference) As Boolean
            Return TypeOf source Is IGeographicCoordinateSystem AndAlso TypeOf target Is IGeographicCoordinateSystem
        End Function

        ''' <summary>
        ''' The transformation of coordinates from the source system to the target one (a ProjNET
        ''' ICoordinateTransformation made from their well-known text), used forward: direction 0.
        ''' Nothing when a system is not given by its text.
        ''' </summary>
        Public Shared Function GetTranformation(ByVal source As ISpatialReference, ByVal target As ISpatialReference, ByRef direction As Integer) As Object
            direction = 0
            Dim from = TryCast(source, SpatialReference), [to] = TryCast(target, SpatialReference)
            If from Is Nothing OrElse [to] Is Nothing Then Return Nothing
            Dim systems As New ProjNet.CoordinateSystems.CoordinateSystemFactory()
            Return New ProjNet.CoordinateSystems.Transformations.CoordinateTransformationFactory().CreateFromCoordinateSystems(systems.CreateFromWkt(from.Wkt), systems.CreateFromWkt([to].Wkt))
        End Function

        ''' <summary>A colour as KML writes it, "aabbggrr" in hex, opaque less the transparency percent.</summary>
        Public Shared Function RGB_Hex(ByVal color As IColor, ByVal transparency As Integer) As String
            Dim alpha = CInt(Math.Round(255 * (100 - Math.Max(0, Math.Min(100, transparency))) / 100.0))
            Dim rgb = color.RGB
            Return String.Format("{0:x2}{1:x2}{2:x2}{3:x2}", alpha, (rgb >> 16) And 255, (rgb >> 8) And 255, rgb And 255)
        End Function

        ''' <summary>The KML style element of each layer type.</summary>
        Public Shared Function GetStyleDictionary() As Dictionary(Of String, String)
            Return New Dictionary(Of String, String) From {{"Point", "IconStyle"}, {"Polyline", "LineStyle"}, {"Polygon", "PolyStyle"}}
        End Function

        ''' <summary>
        ''' Writes the layer's Style (id "polystyle"): from its "polystyle" setting "line colour,fill
        ''' colour,scale", a LineStyle of the line colour and width scale, a PolyStyle of the fill colour
        ''' for polygons, an IconStyle of the line colour and scale for points, and a LabelStyle of the
        ''' label scale (0 where labels are off).
        ''' </summary>
        Public Shared Sub WriteXmlStyle(ByVal props As LayerProps, ByVal writer As XmlWriter, ByVal styles As Dictionary(Of String, String))
            Dim parts = props.styleDictionary("polystyle").Split(","c)
            writer.WriteStartElement("Style")
            writer.WriteAttributeString("id", "polystyle")
            If props.layerType = "Point" Then
                writer.WriteStartElement(styles("Point"))
                writer.WriteElementString("color", parts(0))
                writer.WriteElementString("scale", parts(2))
                writer.WriteEndElement()
            Else
                writer.WriteStartElement(styles("Polyline"))
                writer.WriteElementString("color", parts(0))
                writer.WriteElementString("width", parts(2))
                writer.WriteEndElement()
                If props.layerType = "Polygon" Then
                    writer.WriteStartElement(styles("Polygon"))
                    writer.WriteElementString("color", parts(1))
                    writer.WriteEndElement()
                End If
            End If
            writer.WriteStartElement("LabelStyle")
            writer.WriteElementString("scale", If(props.bLabel, props.labelScale, 0.0).ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
            writer.WriteEndElement()
        End Sub

        ''' <summary>Writes the Schema (id "schema") of the layer's fields, each a string SimpleField.</summary>
        Public Shared Sub WriteXmlSchema(ByVal props As LayerProps, ByVal writer As XmlWriter)
            writer.WriteStartElement("Schema")
            writer.WriteAttributeString("name", props.layerName)
            writer.WriteAttributeString("id", "schema")
            For Each field In props.layerFields
                writer.WriteStartElement("SimpleField")
                writer.WriteAttributeString("name", field)
                writer.WriteAttributeString("type", "string")
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Writes a feature as a Placemark: its name (the name field's value), the style, its field
        ''' values as SchemaData, and its shape as a Point, LineString or Polygon (a MultiGeometry of
        ''' them for several parts) with the altitude mode, extrude and tessellate given. Coordinates
        ''' are "x,y,z" rounded to decimals, x and y in the target system (through the layer's
        ''' transformation, transParam, or one made from its system to target; backward where
        ''' transDirection is 1); z is the shape's own with Z values, else altitude.
        ''' </summary>
        Public Shared Sub WriteXmlGeometry(ByVal feature As IFeature, ByVal props As LayerProps, ByVal writer As XmlWriter, ByVal decimals As Integer, ByVal altitude As Double, ByVal altitudeMode As String, ByVal extrude As String, ByVal tessellate As String, ByVal layerName As String, ByVal target As ISpatialReference)
            If feature.Shape Is Nothing Then Return
            Dim fc = props.layerFC
            writer.WriteStartElement("Placemark")
            Dim nameIndex = fc.FindField(If(props.layerNameField, ""))
            writer.WriteElementString("name", If(nameIndex >= 0, CStr(If(feature.Value(nameIndex), "")), layerName))
            writer.WriteElementString("styleUrl", "#polystyle")
            writer.WriteStartElement("ExtendedData")
            writer.WriteStartElement("SchemaData")
            writer.WriteAttributeString("schemaUrl", "#schema")
            For Each field In props.layerFields
                writer.WriteStartElement("SimpleData")
                writer.WriteAttributeString("name", field)
                writer.WriteString(Convert.ToString(feature.Value(fc.FindField(field)), CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()
            Dim shape = DirectCast(feature.Shape, GeometryBase).Nts
            Dim direction As Integer
            Dim transform = TryCast(If(props.transParam, If(target Is Nothing OrElse props.spatialReference Is Nothing, Nothing, GetTranformation(props.spatialReference, target, direction))), ProjNet.CoordinateSystems.Transformations.ICoordinateTransformation)
            Dim toTarget = If(transform Is Nothing, Nothing, If(props.transDirection = 1, transform.MathTransform.Inverse(), transform.MathTransform))
            Dim xy = Function(c As Nts.Coordinate) If(toTarget Is Nothing, {c.X, c.Y}, toTarget.Transform({c.X, c.Y}))
            Dim coordinates = Function(cs As Nts.Coordinate()) String.Join(" ", cs.Select(Function(c) String.Join(",", xy(c).Concat({If(props.hasZ AndAlso Not Double.IsNaN(c.Z), c.Z, altitude)}).Select(Function(v) Math.Round(v, decimals).ToString(CultureInfo.InvariantCulture)))))
            Dim parts = Enumerable.Range(0, shape.NumGeometries).Select(Function(i) shape.GetGeometryN(i)).ToList()
            If parts.Count > 1 Then writer.WriteStartElement("MultiGeometry")
            For Each part In parts
                writer.WriteStartElement(If(TypeOf part Is Nts.Point, "Point", If(TypeOf part Is Nts.Polygon, "Polygon", "LineString")))
                writer.WriteElementString("extrude", extrude)
                If Not TypeOf part Is Nts.Point Then writer.WriteElementString("tessellate", tessellate)
                writer.WriteElementString("altitudeMode", altitudeMode)
                If TypeOf part Is Nts.Polygon Then
                    Dim polygon = DirectCast(part, Nts.Polygon)
                    For Each ring In {polygon.Shell}.Concat(polygon.Holes)
                        writer.WriteStartElement(If(ring Is polygon.Shell, "outerBoundaryIs", "innerBoundaryIs"))
                        writer.WriteStartElement("LinearRing")
                        writer.WriteElementString("coordinates", coordinates(ring.Coordinates))
                        writer.WriteEndElement()
                        writer.WriteEndElement()
                    Next
                Else
                    writer.WriteElementString("coordinates", coordinates(part.Coordinates))
                End If
                writer.WriteEndElement()
            Next
            If parts.Count > 1 Then writer.WriteEndElement()
            writer.WriteEndElement()
        End Sub
    End Class
End Namespace
