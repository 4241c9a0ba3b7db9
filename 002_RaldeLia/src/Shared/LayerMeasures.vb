' What the overlay tools' Validate reads from a layer to fill their default tolerance, written once:
' the area of the layer's extent (the area of interest) and the dataset's default XY tolerance; and
' a multivalue parameter's first value.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace RaldeLia
    Public NotInheritable Class LayerMeasures
        ''' <summary>The area of the rectangle that holds the shapes of the class (0 when none, or no class).</summary>
        Public Shared Function ExtentArea(ByVal fc As IFeatureClass) As Double
            If fc Is Nothing Then Return 0
            Dim box = CType(fc, IGeoDataset).Extent
            Return Math.Max(box.Width, 0) * Math.Max(box.Height, 0)
        End Function

        ''' <summary>
        ''' The default XY tolerance of a dataset: 1 millimetre in its coordinates' unit (a projected
        ''' system's linear unit; in degrees, the millimetre at the equator, for a geographic one;
        ''' 0.001 where no spatial reference is known).
        ''' </summary>
        Public Shared Function DefaultTolerance(ByVal fc As IFeatureClass) As Double
            Dim sr = If(fc Is Nothing, Nothing, CType(fc, IGeoDataset).SpatialReference)
            If TypeOf sr Is IProjectedCoordinateSystem Then Return 0.001 / CType(sr, IProjectedCoordinateSystem).CoordinateUnit.MetersPerUnit
            If TypeOf sr Is IGeographicCoordinateSystem Then Return 0.001 / 111319.49079327357
            Return 0.001
        End Function

        ''' <summary>The first value of a multivalue parameter's text (the values are separated by ";").</summary>
        Public Shared Function FirstOfMultivalue(ByVal text As String) As String
            Return text.Split(";"c)(0)
        End Function
    End Class
End Namespace
