' The point and polyline wizards' names for what the shared layer already does (the host's application,
' the layer listers, the output record, the existence checks, the help opener, the unit names, the
' fuzzy tolerance), and the few things they need that nothing did before: the kind
' of a field (text or number) under the codes each wizard compares, a feature class added to the map
' as a layer, the folder of the map's layers, the spatial reference dialog (a .prj file) with its
' conversion check, and the unit dialog of the point grid.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace RaldeLia
    Public Module PointLineWizards
        ''' <summary>
        ''' The kind of a field of the map's layer: textCode for a text field, numberCode for a number
        ''' (small integer, integer, single, double), "" for any other field or none of that name.
        ''' </summary>
        Public Function FieldKind(ByVal layerName As Object, ByVal fieldName As Object, ByVal textCode As String, ByVal numberCode As String) As String
            Dim layer = MapLayers.Find(layerName)
            If layer Is Nothing Then Return ""
            Dim index = layer.FeatureClass.FindField(CStr(fieldName))
            If index < 0 Then Return ""
            Select Case layer.FeatureClass.Fields.Field(index).Type
                Case esriFieldType.esriFieldTypeString : Return textCode
                Case esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeSingle, esriFieldType.esriFieldTypeDouble : Return numberCode
                Case Else : Return ""
            End Select
        End Function

        ''' <summary>Adds a feature class to the map as a feature layer named as its dataset.</summary>
        Public Sub FC_AddFCToMap(ByVal featureClass As IFeatureClass, ByVal map As IMap)
            Dim name = If(TryCast(featureClass, IDataset)?.Name, "")
            map.AddLayer(New FeatureLayerClass With {.Name = name, .FeatureClass = featureClass})
        End Sub

        ''' <summary>
        ''' The folder of the data of the map's first feature layer (the current folder when the map
        ''' has none); withSeparator ends it with the folder separator.
        ''' </summary>
        Public Function myGetCurrentLayerWorkSpacePath(ByVal withSeparator As Boolean) As String
            Dim folder = Environment.CurrentDirectory
            Dim names = MapLayers.Names("")
            If names.Count > 0 Then
                Dim data = TryCast(MapLayers.Find(names(1)).FeatureClass, IDataset)
                If data IsNot Nothing AndAlso data.Workspace IsNot Nothing Then folder = data.Workspace.PathName
            End If
            Return If(withSeparator, folder.TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar, folder)
        End Function

        ''' <summary>CleanPseudoWizard's kind of a field: "STRING" or "NUMERIC".</summary>
        Public Function subCheckTransportableField(ByVal layerName As Object, ByVal fieldName As Object) As String
            Return FieldKind(layerName, fieldName, "STRING", "NUMERIC")
        End Function

        ''' <summary>The type name of a layer's shape type as SpiderAttributesWizard compares it: "dPolygon", "dPoint", ...</summary>
        Public Function GetShapeTypeName(ByVal featureClass As IFeatureClass) As String
            Return "d" & MapLayers.ET_CheckGeometryTypeNumberName(featureClass.ShapeType)
        End Function

        Public ReadOnly Property g_oApp As Object
            Get
                Return m_application
            End Get
        End Property
        Public ReadOnly IsDictionaryOrWorkspace As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) OutputDataset.Exists(path, name, category)
        Public ReadOnly getFileFromDir As Func(Of Object, Collection) = Function(filter) MapLayers.Names(esriGeometryType.esriGeometryPoint)
        Public ReadOnly ComputefuzzyTolerance As Func(Of IFeatureClass, Double) = AddressOf FuzzyTolerance
        Public ReadOnly CheckFuzzyTolerance As FuzzyCheck = AddressOf FuzzyToleranceOK
        Public ReadOnly ETGLGetLinearUnitName As Func(Of Object, String) = AddressOf MapLayers.UnitName
        Public ReadOnly getNewSRefFromThis As Func(Of ISpatialReference, Boolean, Boolean, Boolean, Integer, ISpatialReference) = AddressOf ET.Call_SpatialReferenceDialog
        Public ReadOnly compareSpatialReference As Func(Of ISpatialReference, ISpatialReference, Boolean) = AddressOf ET.CheckCanConvert
    End Module

    Partial Public NotInheritable Class ETClass10
        Public Shared ReadOnly Property ArcMapApplication As Object
            Get
                Return m_application
            End Get
        End Property
        Public Shared ReadOnly clLayAlreadyInMap As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) MapLayers.IsOpen(path, name)
    End Class

    Partial Public NotInheritable Class modGeneral
        Public Shared Sub showWebHelp(ByVal hWnd As Integer, ByVal topic As String)
            ETGWAppSc.NewHelp(hWnd, topic)
        End Sub
    End Class

    Partial Public NotInheritable Class ET
        Public Shared ReadOnly Property m_Application As Object
            Get
                Return Global.RaldeLia.m_application
            End Get
        End Property

        ''' <summary>
        ''' The spatial reference dialog: the coordinate system of a .prj file the user picks, Nothing
        ''' when the user cancels. The precisions and the owner window are those of the host's
        ''' dialog; a .prj text sets none of them.
        ''' </summary>
        Public Shared Function Call_SpatialReferenceDialog(ByVal current As ISpatialReference, ByVal hasXY As Boolean, ByVal hasZ As Boolean, ByVal hasM As Boolean, ByVal hWnd As Integer) As ISpatialReference
            Using dlg As New OpenFileDialog With {.Filter = "Coordinate system (*.prj)|*.prj", .Title = If(current?.Name, "")}
                If dlg.ShowDialog(Control.FromHandle(New IntPtr(hWnd))) <> DialogResult.OK Then Return Nothing
                Return SpatialReference.FromWkt(IO.File.ReadAllText(dlg.FileName))
            End Using
        End Function

        ''' <summary>
        ''' Whether coordinates can be converted from one coordinate system to the other: only within
        ''' one system (the same text), as no projection engine is at hand.
        ''' </summary>
        Public Shared Function CheckCanConvert(ByVal source As ISpatialReference, ByVal target As ISpatialReference) As Boolean
            Return source Is target OrElse (TypeOf source Is SpatialReference AndAlso TypeOf target Is SpatialReference AndAlso CType(source, SpatialReference).Wkt = CType(target, SpatialReference).Wkt)
        End Function
    End Class

    ' Points2LinesDirDistWizard keeps its output record as IDEFeatureClass, the name of a host type
    ' that the tools use: the record lives in the wizard's own scope.
    Partial Class Points2LinesDirDistWizard
        Public Class IDEFeatureClass : Inherits OutputDataset : End Class
    End Class

    ''' <summary>
    ''' PointGridWizard's unit dialog, for a cell size in degrees: a distance in a unit of length,
    ''' returned (ReturnedValue) as the degrees of arc it spans on the equator of the WGS 1984 sphere.
    ''' </summary>
    Public Class frmSelectUnit
        Inherits Form

        Private Shared ReadOnly Units As String() = {"Meters", "Kilometers", "Feet", "Miles", "Nautical Miles"}
        Private Shared ReadOnly MetersPer As Double() = {1, 1000, 0.3048, 1609.344, 1852}
        Private Const MetersPerDegree As Double = 6378137 * Math.PI / 180
        Friend ReadOnly txtValue As New TextBox With {.Left = 12, .Top = 12, .Width = 120}
        Friend ReadOnly cmbUnit As New ComboBox With {.Left = 140, .Top = 12, .Width = 130, .DropDownStyle = ComboBoxStyle.DropDownList}
        Friend ReadOnly btnOK As New Button With {.Text = "OK", .Left = 114, .Top = 44, .DialogResult = DialogResult.OK}
        Private ReadOnly btnCancel As New Button With {.Text = "Cancel", .Left = 195, .Top = 44, .DialogResult = DialogResult.Cancel}

        Public Sub New()
            FormBorderStyle = FormBorderStyle.FixedDialog
            MinimizeBox = False
            MaximizeBox = False
            ClientSize = New Size(284, 80)
            cmbUnit.Items.AddRange(Units)
            cmbUnit.SelectedIndex = 0
            Controls.AddRange({txtValue, cmbUnit, btnOK, btnCancel})
            AcceptButton = btnOK
            CancelButton = btnCancel
            AddHandler txtValue.TextChanged, Sub() btnOK.Enabled = Double.TryParse(txtValue.Text, Nothing) AndAlso CDbl(txtValue.Text) > 0
            btnOK.Enabled = False
        End Sub

        ''' <summary>The distance given, in degrees.</summary>
        Public ReadOnly Property ReturnedValue As Double
            Get
                Return CDbl(txtValue.Text) * MetersPer(cmbUnit.SelectedIndex) / MetersPerDegree
            End Get
        End Property
    End Class
End Namespace

Partial Public NotInheritable Class General
    Public Shared ReadOnly Property pApplication As Object
        Get
            Return Global.RaldeLia.m_application
        End Get
    End Property
End Class

Partial Public NotInheritable Class Utilities
    Public Shared ReadOnly fTypeSpatialRef As Func(Of Object, String) = AddressOf Global.RaldeLia.MapLayers.UnitName
End Class

Partial Public NotInheritable Class BaseFunctions
    ''' <summary>SplitPolylineBasicWizard's kind of a field: "TEXT" or "NUM".</summary>
    Public Shared Function GetField(ByVal layerName As Object, ByVal fieldName As Object) As String
        Return Global.RaldeLia.FieldKind(layerName, fieldName, "TEXT", "NUM")
    End Function
End Class

Partial Public NotInheritable Class ModuleCore
    ''' <summary>SplitPolylineWizard's kind of a field: "TEXT" or "DOUBLE".</summary>
    Public Shared Function getFieldType(ByVal layerName As Object, ByVal fieldName As Object) As String
        Return Global.RaldeLia.FieldKind(layerName, fieldName, "TEXT", "DOUBLE")
    End Function
End Class
