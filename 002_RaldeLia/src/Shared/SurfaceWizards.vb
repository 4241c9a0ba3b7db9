' The names under which the surface and TIN wizards (AnalizeTINWizard, ESRITINToPolygonZWizard,
' FeaturesTo3DWizard, InterpolateZforPointsWizard, ZCharsWizard) and the transformation form
' (ET_GeoWizards.FrmTransformation) reach the host's application, the layer listers, the output record
' and its existence check, the report dialog and the string lookup, each pointed at the one
' implementation; and the focus map's TIN layers and layer places, which MapLayers gives.
Imports ESRI.ArcGIS.Carto

Namespace RaldeLia
    Partial Public Module ApplicationNames
        Public ReadOnly Property arcMapApplication As Object
            Get
                Return m_application
            End Get
        End Property
        Public ReadOnly Property AddInID As Object
            Get
                Return m_application
            End Get
        End Property
    End Module

    Partial Public NotInheritable Class modFunctions
        Public Shared ReadOnly Property m_application As Object
            Get
                Return Global.RaldeLia.m_application
            End Get
        End Property
    End Class

    ' ZCharsWizard imports the core's namespace as ETGW, which the class ETgw hides there.
    Partial Friend NotInheritable Class ETgw
        Public Class WGTEGeneralFR
            Inherits Global.etgw_100_92.WGTEGeneralFR
        End Class
        Public Class WGTEGeneralFRClass
            Inherits WGTEGeneralFR
        End Class
    End Class

    ' ZCharsWizard names its output record RaldeLia.WGTEGeneralFR.inputDataset; a class of that name in
    ' the namespace would hide the core's WGTEGeneralFR from every wizard, so it lives in the wizard's scope.
    Partial Class ZCharsWizard
        Friend NotInheritable Class RaldeLia
            Friend NotInheritable Class WGTEGeneralFR
                Public Class inputDataset : Inherits Global.RaldeLia.OutputDataset : End Class
            End Class
        End Class
    End Class

    Partial Public Module MapLayers
        ''' <summary>The names of the focus map's TIN layers, top first.</summary>
        Public Function TinNames() As Collection
            Dim result As New Collection
            Dim map As IMap = FocusMap()
            If map Is Nothing Then Return result
            For i As Integer = 0 To map.LayerCount - 1
                If TypeOf map.Layer(i) Is ITinLayer Then result.Add(map.Layer(i).Name)
            Next
            Return result
        End Function

        ''' <summary>The place (from 0, the top) of the focus map's layer of this name, -1 when there is none.</summary>
        Public Function Position(ByVal name As Object) As Integer
            Dim map As IMap = FocusMap()
            If map Is Nothing Then Return -1
            For i As Integer = 0 To map.LayerCount - 1
                If map.Layer(i).Name = CStr(name) Then Return i
            Next
            Return -1
        End Function

        ''' <summary>The names of the coordinate systems of the focus map's feature layers, each once ("Unknown" for none).</summary>
        Public Function CoordinateSystemNames() As Collection
            Dim result As New Collection
            For Each layer As IFeatureLayer In FeatureLayers()
                Dim reference = CType(layer.FeatureClass, ESRI.ArcGIS.Geodatabase.IGeoDataset).SpatialReference
                Dim name As String = If(reference Is Nothing, "Unknown", reference.Name)
                If Not result.Contains(name) Then result.Add(name, name)
            Next
            Return result
        End Function
    End Module
End Namespace

Partial Public Module LayerListers
    Public ReadOnly getAttributesOfLayerName As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(filter)
End Module

Partial Public Module StringLookups
    Public ReadOnly Property SEC_PROJECTIONS_SUBSEC As String = Global.RaldeLia.ResourceText.GetText("SEC_PROJECTIONS_SUBSEC")
End Module

''' <summary>
''' The extension's settings file as ESRITINToPolygonZWizard names it: TorvaRiaLibPath is the
''' extension's own folder (that of its log), GetInipathetg a file in a folder.
''' </summary>
Public Module SurfaceWizardPaths
    Public ReadOnly Property TorvaRiaLibPath As String
        Get
            Return IO.Path.GetDirectoryName(Global.RaldeLia.ETGWLog.ETLog10File)
        End Get
    End Property
    Public Function GetInipathetg(ByVal folder As String, ByVal fileName As String) As String
        Return IO.Path.Combine(folder, fileName)
    End Function
End Module

Partial Public NotInheritable Class OutputTools
    Public Shared ReadOnly Property ArcApplication As Object
        Get
            Return Global.RaldeLia.m_application
        End Get
    End Property
End Class

Partial Public NotInheritable Class TorvaRiaWolf
    Public NotInheritable Class WolfConst
        Public Shared ReadOnly Property constPoint As String = Global.RaldeLia.ResourceText.GetText("constPoint")
        Public Shared ReadOnly Property msgETDQZChar As String = Global.RaldeLia.ResourceText.GetText("msgETDQZChar")
        Public Shared ReadOnly Property msgWOLFSucessPostTreatment2 As String = Global.RaldeLia.ResourceText.GetText("msgWOLFSucessPostTreatment2")
    End Class
    Partial Public NotInheritable Class clsFile
        Public Shared ReadOnly IsGdbFileSource As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Not Global.RaldeLia.OutputDataset.Exists(path, name, category)
    End Class
    Partial Public NotInheritable Class cTorvaRiaWolf
        Public Shared ReadOnly Property currentAppli As Object
            Get
                Return Global.RaldeLia.m_application
            End Get
        End Property
    End Class
End Class

Namespace VelriVan.Velrivan
    ''' <summary>The progress window of the transformation form: the report dialog, its text the message.</summary>
    Public Class FrmProgress : Inherits Global.RaldeLia.WizardReport
        Public Property Message As String
            Get
                Return Box.Text
            End Get
            Set(ByVal value As String)
                Box.Text = value
            End Set
        End Property
    End Class
End Namespace

Namespace ET_GeoWizards
    Public Class LayerInfo : Inherits Global.RaldeLia.OutputDataset : End Class
End Namespace
