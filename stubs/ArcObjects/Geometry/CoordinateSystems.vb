' Stand-in for the host's ESRI.ArcGIS.Geometry coordinate system interfaces: a projected coordinate
' system has a linear unit (with its length in meters), a geographic one an angular unit, each with
' its name.
Namespace ESRI.ArcGIS.Geometry
    Public Interface IUnit
        ReadOnly Property Name() As String
    End Interface

    Public Interface ILinearUnit
        Inherits IUnit
        ''' <summary>The length of the unit in meters.</summary>
        ReadOnly Property MetersPerUnit() As Double
    End Interface

    Public Interface IAngularUnit
        Inherits IUnit
    End Interface

    Public Interface IProjectedCoordinateSystem
        Inherits ISpatialReference
        ReadOnly Property CoordinateUnit() As ILinearUnit
    End Interface

    Public Interface IGeographicCoordinateSystem
        Inherits ISpatialReference
        ReadOnly Property CoordinateUnit() As IAngularUnit
    End Interface
End Namespace
