' Stand-in for the host's range domain of a number parameter: ESRI.ArcGIS.Geoprocessing.
' IGPNumericDomain and GPNumericDomain (GPNumericDomainClass): the low and high limits, each
' inclusive or not, and whether the value may stay empty.
Imports System.Globalization
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Geoprocessing
    Public Interface IGPNumericDomain
        Inherits IGPDomain
        Property AllowEmpty() As Boolean
        Property LowLimit() As Double
        Property LowLimitInclusive() As Boolean
        Sub SetHighLimit(ByVal inclusive As Boolean, ByVal limit As Double)
    End Interface

    Public Class GPNumericDomain
        Implements IGPNumericDomain

        Private m_hasLow, m_hasHigh, m_highInclusive As Boolean
        Private m_low, m_high As Double

        Public Property AllowEmpty() As Boolean = True Implements IGPNumericDomain.AllowEmpty
        Public Property LowLimitInclusive() As Boolean Implements IGPNumericDomain.LowLimitInclusive

        Public Property LowLimit() As Double Implements IGPNumericDomain.LowLimit
            Get
                Return m_low
            End Get
            Set(ByVal value As Double)
                m_low = value
                m_hasLow = True
            End Set
        End Property

        Public Sub SetHighLimit(ByVal inclusive As Boolean, ByVal limit As Double) Implements IGPNumericDomain.SetHighLimit
            m_hasHigh = True
            m_highInclusive = inclusive
            m_high = limit
        End Sub

        ''' <summary>Whether a value is empty where allowed, or a number within the limits.</summary>
        Public Function Contains(ByVal value As IGPValue) As Boolean
            If value.IsEmpty() Then Return AllowEmpty
            Dim number = Double.Parse(value.GetAsText(), CultureInfo.InvariantCulture)
            If m_hasLow AndAlso (number < m_low OrElse (number = m_low AndAlso Not LowLimitInclusive)) Then Return False
            If m_hasHigh AndAlso (number > m_high OrElse (number = m_high AndAlso Not m_highInclusive)) Then Return False
            Return True
        End Function
    End Class

    Public Class GPNumericDomainClass
        Inherits GPNumericDomain
    End Class
End Namespace
