' The overlay wizards' own names: ClipEraseWizard as the launcher makes it, and the fuzzy tolerance its
' pages read from the input layer and check.
Imports ESRI.ArcGIS.Geodatabase

Namespace RaldeLia
    ' The launcher makes each wizard with no arguments: ClipEraseWizard opens on the clip, the function
    ' whose hidden key (IDS_Clip) its Finish matches for ET_ClipRun.
    Partial Class ClipEraseWizard
        Public Sub New()
            Me.New(cKey("IDS_Clip"))
        End Sub
    End Class

    Public Module FuzzyTolerances
        ''' <summary>The default fuzzy tolerance of a class: its default XY tolerance (LayerMeasures.DefaultTolerance).</summary>
        Public Function FuzzyTolerance(ByVal fc As IFeatureClass) As Double
            Return LayerMeasures.DefaultTolerance(fc)
        End Function

        ''' <summary>
        ''' Whether text is a fuzzy tolerance the layer's run can take: a number, 0 or more, in the
        ''' current culture. message stays empty (the texts of the checks are in the hidden tables).
        ''' </summary>
        Public Function FuzzyToleranceOK(ByVal layerName As String, ByVal text As String, ByRef message As String) As Boolean
            Dim value As Double
            Return Double.TryParse(text, value) AndAlso value >= 0
        End Function

        Public ReadOnly getFeatureClassMeasure As Func(Of IFeatureClass, Double) = AddressOf FuzzyTolerance
        Public ReadOnly ValidWorkspace As FuzzyCheck = AddressOf FuzzyToleranceOK
        Public ReadOnly checkinputparam As FuzzyCheck = AddressOf FuzzyToleranceOK
        Public ReadOnly fTolerance As Func(Of IFeatureClass, Double) = AddressOf FuzzyTolerance
        Public ReadOnly cf_CalculateDefaultFuzzyFactor As Func(Of IFeatureClass, Double) = AddressOf FuzzyTolerance
        Public ReadOnly fCheckTolerance As FuzzyCheck = AddressOf FuzzyToleranceOK
        Public Delegate Function FuzzyCheck(ByVal layerName As String, ByVal text As String, ByRef message As String) As Boolean

        ''' <summary>The default fuzzy tolerance of a class, or of the class of the map's layer of that name.</summary>
        Public Function fuzzytol_mu(ByVal layer As Object) As Double
            If TypeOf layer Is String Then layer = MapLayers.Find(layer).FeatureClass
            Return FuzzyTolerance(CType(layer, IFeatureClass))
        End Function
    End Module
End Namespace

Partial Public NotInheritable Class GeoUtils
    Public Shared ReadOnly GetDefaultTolerance As Func(Of ESRI.ArcGIS.Geodatabase.IFeatureClass, Double) = AddressOf Global.RaldeLia.LayerMeasures.DefaultTolerance
End Class
Partial Public NotInheritable Class SystemFunctions
    Public Shared ReadOnly GetXYTol_IFC As Func(Of ESRI.ArcGIS.Geodatabase.IFeatureClass, Double) = AddressOf Global.RaldeLia.LayerMeasures.DefaultTolerance
End Class
Partial Public NotInheritable Class ETGlobals
    Public Shared Function FuzzyToleranceTest(ByVal layerName As String, ByVal text As String, ByRef message As String) As Boolean
        Return Global.RaldeLia.FuzzyToleranceOK(layerName, text, message)
    End Function
End Class

' SplitByAttributesWizard's layer filter (every vector layer: no geometry named) and the categories of
' its usage statistics.
Public NotInheritable Class QualeZaClass
    Public Const keyFilter As String = ""
End Class

Public NotInheritable Class QualeZaSharedCode
    Public NotInheritable Class Statistic
        Public Const pointsFunctionality As String = "points", linesFunctionality As String = "lines", poligonsFunctionality As String = "polygons", toolsFunctionality As String = "tools"
    End Class
End Class
