' Stand-in for the host's ESRI.ArcGIS.Geometry.ISpatialReference and its coordinate system classes:
' a spatial reference keeps the coordinate system text of a shapefile's .prj file; a projected one
' names its linear unit, a geographic one its angular unit, as that text gives them.
Imports System.Text.RegularExpressions

Namespace ESRI.ArcGIS.Geometry
    Public Interface ISpatialReference
        ReadOnly Property Name() As String
        ReadOnly Property HasXYPrecision() As Boolean
        ReadOnly Property HasZPrecision() As Boolean
        ReadOnly Property HasMPrecision() As Boolean
    End Interface

    Public Interface ISpatialReference2
        Inherits ISpatialReference
        ReadOnly Property FactoryCode() As Integer
        Sub SetFalseOriginAndUnits(ByVal falseX As Double, ByVal falseY As Double, ByVal xyUnits As Double)
        Sub SetZDomain(ByVal minZ As Double, ByVal maxZ As Double)
    End Interface

    Public Class SpatialReference
        Implements ISpatialReference2

        Protected Sub New(ByVal wkt As String)
            Me.Wkt = wkt
        End Sub

        ''' <summary>The spatial reference of a .prj text: projected (PROJCS), else geographic.</summary>
        Public Shared Function FromWkt(ByVal wkt As String) As SpatialReference
            If wkt.TrimStart().StartsWith("PROJCS", StringComparison.OrdinalIgnoreCase) Then Return New ProjectedCoordinateSystem(wkt)
            Return New GeographicCoordinateSystem(wkt)
        End Function

        ''' <summary>The coordinate system as well-known text, as a .prj file holds it.</summary>
        Public ReadOnly Property Wkt() As String

        ''' <summary>
        ''' The EPSG code: the last AUTHORITY["EPSG",n] of the text; else 4326 for the WGS 1984
        ''' geographic system by its name; else 0.
        ''' </summary>
        Public ReadOnly Property FactoryCode() As Integer Implements ISpatialReference2.FactoryCode
            Get
                Dim codes = Regex.Matches(Wkt, "AUTHORITY\[""EPSG""\s*,\s*""?(\d+)")
                If codes.Count > 0 Then Return CInt(codes(codes.Count - 1).Groups(1).Value)
                Return If(Name = "GCS_WGS_1984" OrElse Name = "WGS 84", 4326, 0)
            End Get
        End Property

        ''' <summary>The false origin and the units a coordinate unit holds (the XY resolution's inverse).</summary>
        Public Property FalseOriginAndUnits() As Double()

        Public Sub SetFalseOriginAndUnits(ByVal falseX As Double, ByVal falseY As Double, ByVal xyUnits As Double) Implements ISpatialReference2.SetFalseOriginAndUnits
            FalseOriginAndUnits = {falseX, falseY, xyUnits}
        End Sub

        ''' <summary>True once the XY units are set (SetFalseOriginAndUnits).</summary>
        Public ReadOnly Property HasXYPrecision() As Boolean Implements ISpatialReference.HasXYPrecision
            Get
                Return FalseOriginAndUnits IsNot Nothing
            End Get
        End Property

        ''' <summary>True once the Z domain is set (SetZDomain).</summary>
        Public ReadOnly Property HasZPrecision() As Boolean Implements ISpatialReference.HasZPrecision
            Get
                Return ZDomain IsNot Nothing
            End Get
        End Property

        ''' <summary>False: the stand-in keeps no M domain.</summary>
        Public ReadOnly Property HasMPrecision() As Boolean Implements ISpatialReference.HasMPrecision
            Get
                Return False
            End Get
        End Property

        ''' <summary>The lowest and highest Z value the spatial reference holds.</summary>
        Public Property ZDomain() As Double()

        Public Sub SetZDomain(ByVal minZ As Double, ByVal maxZ As Double) Implements ISpatialReference2.SetZDomain
            ZDomain = {minZ, maxZ}
        End Sub

        ''' <summary>The coordinate system's name: the first quoted text of the well-known text.</summary>
        Public ReadOnly Property Name() As String Implements ISpatialReference.Name
            Get
                Dim m = Regex.Match(Wkt, "^\s*\w+\[""([^""]*)""")
                Return If(m.Success, m.Groups(1).Value, "")
            End Get
        End Property

        ''' <summary>The name of the last top-level UNIT of the text: the coordinate system's own unit.</summary>
        Protected ReadOnly Property UnitName() As String
            Get
                Dim units = Regex.Matches(Wkt, "UNIT\[""([^""]*)""")
                Return If(units.Count = 0, "", units(units.Count - 1).Groups(1).Value)
            End Get
        End Property

        ''' <summary>The factor of the last top-level UNIT of the text (1 where it gives none).</summary>
        Protected ReadOnly Property UnitFactor() As Double
            Get
                Dim units = Regex.Matches(Wkt, "UNIT\[""[^""]*""\s*,\s*([-+0-9.eE]+)")
                If units.Count = 0 Then Return 1
                Return Double.Parse(units(units.Count - 1).Groups(1).Value, Globalization.CultureInfo.InvariantCulture)
            End Get
        End Property

        Private Class Unit
            Implements ILinearUnit, IAngularUnit
            Public Property Name() As String Implements IUnit.Name
            Public Property MetersPerUnit() As Double Implements ILinearUnit.MetersPerUnit
        End Class

        Private Class ProjectedCoordinateSystem
            Inherits SpatialReference
            Implements IProjectedCoordinateSystem
            Public Sub New(ByVal wkt As String)
                MyBase.New(wkt)
            End Sub
            Public ReadOnly Property CoordinateUnit() As ILinearUnit Implements IProjectedCoordinateSystem.CoordinateUnit
                Get
                    Return New Unit With {.Name = UnitName, .MetersPerUnit = UnitFactor}
                End Get
            End Property
        End Class

        Private Class GeographicCoordinateSystem
            Inherits SpatialReference
            Implements IGeographicCoordinateSystem
            Public Sub New(ByVal wkt As String)
                MyBase.New(wkt)
            End Sub
            Public ReadOnly Property CoordinateUnit() As IAngularUnit Implements IGeographicCoordinateSystem.CoordinateUnit
                Get
                    Return New Unit With {.Name = UnitName}
                End Get
            End Property
        End Class
    End Class
End Namespace
