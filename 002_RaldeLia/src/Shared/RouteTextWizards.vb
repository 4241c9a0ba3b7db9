' The route, event, text and coordinate wizards' names: written once here, a feature class added to the
' focus map as a layer (MapOutputs.AddToMap), the map's tables (MapTables: their names, and whether a
' dataset is in the map), the open and save dialogs of a text file and the text helpers of the text
' wizards (TextFiles); the other names point at what the shared layer already holds (the save
' record's replace check, the spatial reference chooser and comparison, ShapeValues.HasM, the layer
' listers and finder, the log writer, the application), one-line delegates.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace RaldeLia
    Public Module MapOutputs
        ''' <summary>Adds a feature class to the map as a layer named as its dataset, on top.</summary>
        Public Sub AddToMap(ByVal fc As IFeatureClass, ByVal map As IMap)
            map.AddLayer(New FeatureLayerClass With {.Name = CType(fc, IDataset).Name, .FeatureClass = fc})
        End Sub
    End Module

    ''' <summary>The tables of the focus map (not drawn: event tables and the like).</summary>
    Public Module MapTables
        Private Function Tables() As IStandaloneTableCollection
            Return TryCast(MapLayers.FocusMap(), IStandaloneTableCollection)
        End Function

        ''' <summary>The names of the focus map's tables in the order added. filter names no kind here: every table.</summary>
        Public Function Names(ByVal filter As Object) As Collection
            Dim result As New Collection
            Dim all = Tables()
            For i As Integer = 0 To If(all Is Nothing, 0, all.StandaloneTableCount) - 1
                result.Add(all.StandaloneTable(i).Name)
            Next
            Return result
        End Function

        ''' <summary>True when a layer or a table of the focus map shows the dataset baseName in the folder locationPath.</summary>
        Public Function InMap(ByVal locationPath As Object, ByVal baseName As Object, ByVal locationCategory As Object) As Boolean
            If MapDatasets.CheckLayerInMap(locationPath, baseName, locationCategory) Then Return True
            Dim all = Tables()
            Dim folder As String = IO.Path.GetFullPath(CStr(locationPath)).TrimEnd(IO.Path.DirectorySeparatorChar)
            For i As Integer = 0 To If(all Is Nothing, 0, all.StandaloneTableCount) - 1
                Dim dataset As IDataset = TryCast(all.StandaloneTable(i).Table, IDataset)
                If dataset IsNot Nothing AndAlso String.Equals(dataset.Name, CStr(baseName), StringComparison.OrdinalIgnoreCase) AndAlso
                   IO.Path.GetFullPath(dataset.Workspace.PathName).TrimEnd(IO.Path.DirectorySeparatorChar) = folder Then Return True
            Next
            Return False
        End Function
    End Module

    ''' <summary>The text files that the text wizards read and write, and the texts they check.</summary>
    Public Module TextFiles
        ''' <summary>Asks for a text file to read: its path, "" when the dialog is cancelled.</summary>
        Public Function Open(ByVal title As Object, ByVal owner As Object) As String
            Using dlg As New OpenFileDialog()
                dlg.Title = CStr(title)
                dlg.Filter = "Text (*.txt;*.csv;*.gen)|*.txt;*.csv;*.gen|All files (*.*)|*.*"
                Return If(dlg.ShowDialog(TryCast(owner, IWin32Window)) = DialogResult.OK, dlg.FileName, "")
            End Using
        End Function

        ''' <summary>Asks for a text file to write (confirming the replacement of one that exists): its path, "" when cancelled.</summary>
        Public Function Save(ByVal title As Object, ByVal owner As Object) As String
            Using dlg As New SaveFileDialog()
                dlg.Title = CStr(title)
                dlg.Filter = "Text (*.txt)|*.txt|All files (*.*)|*.*"
                dlg.OverwritePrompt = True
                Return If(dlg.ShowDialog(TryCast(owner, IWin32Window)) = DialogResult.OK, dlg.FileName, "")
            End Using
        End Function

        ''' <summary>
        ''' The key filter of a name (a field name): True (the key is dropped) for a key that cannot be
        ''' in one. Letters, digits, "_" and control keys pass.
        ''' </summary>
        Public Function RejectNameKey(ByVal box As Object, ByVal key As Object) As Boolean
            Dim c As Char = If(TypeOf key Is Char, CChar(key), ChrW(CInt(key)))
            Return Not (Char.IsControl(c) OrElse Char.IsLetterOrDigit(c) OrElse c = "_"c)
        End Function

        ''' <summary>The text without its spaces (Nothing gives "").</summary>
        Public Function RemoveSpaces(ByVal text As String) As String
            Return If(text, "").Replace(" ", "")
        End Function

        ''' <summary>The decimal separator of the current culture.</summary>
        Public Function DecimalSeparator() As String
            Return Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        End Function
    End Module

    Partial Public NotInheritable Class modGeneral
        Public Shared ReadOnly chargeFeatLyrInToCombo As Func(Of Object, Collection) = Function(filter) Global.RaldeLia.MapLayers.Names(esriGeometryType.esriGeometryPolyline)
        Public Shared ReadOnly getFeatureLayerByName As Func(Of Object, IFeatureLayer) = AddressOf Global.RaldeLia.MapLayers.Find
        Public Shared ReadOnly showDataView_s As Action(Of IFeatureClass, IMap) = AddressOf Global.RaldeLia.MapOutputs.AddToMap
    End Class

    Partial Public NotInheritable Class ModConstantesWeb_Batch
        Public Shared ReadOnly Property gcsCAPA_ORIGEN As String = Global.RaldeLia.ResourceText.GetText("gcsCAPA_ORIGEN")
    End Class

    Partial Public NotInheritable Class modVelriVan
        Public Shared ReadOnly Property strHTMLPath As String
            Get
                Return Global.StringLookups.strHTMLPath
            End Get
        End Property
    End Class

    ' OverlayEventsWizard reaches the application as RaldeLia.ModuleMain.CurrentApplication, and so,
    ' in its namespace, its output record as this ModuleMain's OutputInfo.
    Partial Public NotInheritable Class ModuleMain
        Public Class OutputInfo : Inherits Global.ModuleMain.OutputInfo : End Class
        Public Shared ReadOnly Property CurrentApplication As Object
            Get
                Return m_application
            End Get
        End Property
    End Class

    ' The launcher makes each wizard with no arguments: DissolveEventsWizard opens on the dissolve of
    ' events (its code names "DissolveEvent" and "SpatialDissolveEvent"), OverlayEventsWizard on the
    ' overlay of events (its code names "Linear referencing overlay events" and "... dynamic segmentation").
    Partial Class DissolveEventsWizard
        Public Sub New()
            Me.New("DissolveEvent")
        End Sub
    End Class

    Partial Class OverlayEventsWizard
        Public Sub New()
            Me.New("Linear referencing overlay events")
        End Sub
    End Class
End Namespace

Partial Public Module RouteTextWizardNames
    Public ReadOnly PerformPersonalCheckClass As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    Public ReadOnly AddLayer2Map As Action(Of IFeatureClass, IMap) = AddressOf Global.RaldeLia.MapOutputs.AddToMap
    Public ReadOnly ShowSpatialReferenceForm As Func(Of ISpatialReference, Boolean, Boolean, Boolean, Integer, ISpatialReference) = AddressOf Global.RaldeLia.SpatialReferenceChoice.Choose
    Public ReadOnly showAndSetSpatialReferenceByObj As Func(Of ISpatialReference, Boolean, Boolean, Boolean, Integer, ISpatialReference) = AddressOf Global.RaldeLia.SpatialReferenceChoice.Choose
    Public ReadOnly ComparesSpatialReference2 As Func(Of ISpatialReference, ISpatialReference, Boolean) = AddressOf Global.RaldeLia.SameSpatialReference
    Public ReadOnly isEqualsSpatialReference As Func(Of ISpatialReference, ISpatialReference, Boolean) = AddressOf Global.RaldeLia.SameSpatialReference
    Public ReadOnly CheckIfShapeFileIsM As Func(Of IFeatureClass, Boolean) = AddressOf Global.RaldeLia.ShapeValues.HasM
    Public ReadOnly LogFile As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    Public ReadOnly GetTableFromMap As Func(Of Object, Collection) = AddressOf Global.RaldeLia.MapTables.Names
    Public ReadOnly EF_ExistInMap As Func(Of Object, Object, Object, Boolean) = AddressOf Global.RaldeLia.MapTables.InMap
    Public ReadOnly IsRouteLayer As Func(Of Object, Object, Object, Boolean) = AddressOf Global.RaldeLia.MapDatasets.CheckLayerInMap
    Public ReadOnly GetFileNameToSaveAs As Func(Of Object, Object, String) = AddressOf Global.RaldeLia.TextFiles.Save
    Public ReadOnly Property TheApplication As Object
        Get
            Return Global.RaldeLia.m_application
        End Get
    End Property
End Module

Partial Public NotInheritable Class GeneralFunctions
    Public Shared ReadOnly Property ArcApplication As Object
        Get
            Return Global.RaldeLia.m_application
        End Get
    End Property
    Public Shared ReadOnly SelectInputFile As Func(Of Object, Object, String) = AddressOf Global.RaldeLia.TextFiles.Open
End Class

Partial Public NotInheritable Class Utilities
    Public Shared ReadOnly ValidateNameKey As Func(Of Object, Object, Boolean) = AddressOf Global.RaldeLia.TextFiles.RejectNameKey
    Public Shared ReadOnly SelectSpatialReference As Func(Of ISpatialReference, Boolean, Boolean, Boolean, Integer, ISpatialReference) = AddressOf Global.RaldeLia.SpatialReferenceChoice.Choose
    Public Shared ReadOnly RemoveSpaces As Func(Of String, String) = AddressOf Global.RaldeLia.TextFiles.RemoveSpaces
    Public Shared ReadOnly DecimalSeparator As Func(Of String) = AddressOf Global.RaldeLia.TextFiles.DecimalSeparator
End Class

' UngenerateWizard keeps two references of the core's class under the name esriTools.esriToolsFR.
Partial Public NotInheritable Class esriTools
    Public Class esriToolsFR : Inherits Global.etgw_100_92.WGTEGeneralFR : End Class
End Class

Partial Public NotInheritable Class ETWGDB_Module
    Public Shared ReadOnly Property m_application As Object
        Get
            Return Global.RaldeLia.m_application
        End Get
    End Property
End Class
