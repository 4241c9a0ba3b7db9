' The polygon wizards' own names: the host's application, the output checks and the fuzzy tolerance
' under the names these wizards use (each a delegate to the one implementation); and, written once
' here, the type of a layer's field as the wizards' grids read it (FieldTypes) and the selection of a
' map's layer as EliminatePolygonsWizard reads it (LayerSelections).
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

Namespace RaldeLia
    Partial Public Module ApplicationNames
        Public ReadOnly Property g_pfAppROT As Object
            Get
                Return m_application
            End Get
        End Property
        Public ReadOnly Property pFramework As Object
            Get
                Return m_application
            End Get
        End Property
    End Module

    Partial Public NotInheritable Class ET
        Partial Public NotInheritable Class AppFRMW
            Public Shared ReadOnly Property GetMapApplication As Object
                Get
                    Return m_application
                End Get
            End Property
            Public Shared ReadOnly IsInFRMWKGeodatabase As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
        End Class
    End Class

    ' TransferPolygonAttributesWizard reads the application as App, a name that BuildTINWizard keeps
    ' for its own scope: it lives in the wizard's own scope.
    Partial Class TransferPolygonAttributesWizard
        Private Shared ReadOnly Property App As Object
            Get
                Return m_application
            End Get
        End Property
    End Class

    ' SnapPolygonsWizard names its application, output record, save dialog and replace check as
    ' RaldeLia.WVars.
    Partial Public NotInheritable Class WVars
        Public Shared ReadOnly Property g_pMxApplication As Object
            Get
                Return m_application
            End Get
        End Property
        Public Shared ReadOnly DeleteDataset As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
        Public Shared Function GetSaveLocation(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
            Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
        End Function
        Public Class SaveData : Inherits Global.RaldeLia.OutputDataset : End Class
    End Class

    Partial Public Module FuzzyTolerances
        Public ReadOnly CalculateFuzzyTolerance As Func(Of IFeatureClass, Double) = AddressOf FuzzyTolerance
        Public ReadOnly _VerifyFuzzyTolerance As FuzzyCheck = AddressOf FuzzyToleranceOK
        Public ReadOnly ET_CheckFields As FuzzyCheck = AddressOf FuzzyToleranceOK
    End Module

    Partial Public NotInheritable Class NativeFunctions
        Public Shared ReadOnly GetFieldType As Func(Of Object, Object, String) = AddressOf FieldTypes.GetFieldType
    End Class

    ''' <summary>
    ''' The type of a field of a map's layer as the wizards' grids offer rules for it: "Numeric" for a
    ''' number field, "Text" for a text field, else the name of its type ("Date", "OID", ...); "" when
    ''' the layer or the field is not there.
    ''' </summary>
    Public Module FieldTypes
        Public Function GetFieldType(ByVal layerName As Object, ByVal fieldName As Object) As String
            Dim kind = FieldKind(layerName, fieldName, "Text", "Numeric")
            If kind <> "" Then Return kind
            Dim layer = MapLayers.Find(layerName)
            Dim index = If(layer Is Nothing, -1, layer.FeatureClass.Fields.FindField(CStr(fieldName)))
            Return If(index < 0, "", layer.FeatureClass.Fields.Field(index).Type.ToString().Replace("esriFieldType", ""))
        End Function
    End Module

    ''' <summary>
    ''' The selection of the focus map's layers: which layer holds selected features and the filter
    ''' that finds them, and how many a layer holds.
    ''' </summary>
    Public Module LayerSelections
        ''' <summary>The focus map's feature layers that hold a selection, the named one first.</summary>
        Private Function SelectedLayers(ByVal layerName As String) As IEnumerable(Of IFeatureLayer)
            Dim named = MapLayers.Find(layerName)
            Dim all = CType(MapLayers.Names(""), Collection).Cast(Of Object)().Select(Function(n) MapLayers.Find(n))
            Return If(named Is Nothing, all, {named}.Concat(all)).Where(Function(l) CType(l, IFeatureSelection).SelectionSet.Count > 0)
        End Function

        ''' <summary>
        ''' The layer whose selection a wizard takes (the named layer when it holds one, else the first
        ''' layer that does) as item 1, and as item 2 a query filter whose where clause finds the
        ''' selected features by their object ids; "" and Nothing when no layer holds a selection.
        ''' owner is the window that asks.
        ''' </summary>
        Public Function pGetLayerSelectionQF(ByVal layerName As String, ByVal owner As IntPtr) As Collection
            Dim result As New Collection
            Dim layer = SelectedLayers(layerName).FirstOrDefault()
            If layer Is Nothing Then
                result.Add("")
                result.Add(Nothing)
                Return result
            End If
            Dim fields = layer.FeatureClass.Fields
            Dim oid = Enumerable.Range(0, fields.FieldCount).First(Function(i) fields.Field(i).Type = esriFieldType.esriFieldTypeOID)
            Dim ids As New List(Of Integer)
            Dim enumIds = CType(layer, IFeatureSelection).SelectionSet.IDs
            Dim id = enumIds.Next()
            While id >= 0
                ids.Add(id)
                id = enumIds.Next()
            End While
            result.Add(layer.Name)
            result.Add(New QueryFilter With {.WhereClause = """" & fields.Field(oid).Name & """ IN (" & String.Join(",", ids) & ")"})
            Return result
        End Function

        ''' <summary>The number of selected features of the focus map's layer of this name (0 when there is none).</summary>
        Public Function pGetCountOrderedBy(ByVal layerName As String) As Long
            Dim layer = MapLayers.Find(layerName)
            Return If(layer Is Nothing, 0, CType(layer, IFeatureSelection).SelectionSet.Count)
        End Function
    End Module
End Namespace

Partial Public Module OutputDatasets
    Public ReadOnly CheckLayerInMapbyPath As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    Public ReadOnly TestAppendData As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
End Module
Partial Public NotInheritable Class GeneralModule
    Public Shared ReadOnly Property ArcMapApplication As Object
        Get
            Return Global.RaldeLia.m_application
        End Get
    End Property
End Class
Partial Public NotInheritable Class Utilities
    Public Shared ReadOnly Property AppCATID As Object
        Get
            Return Global.RaldeLia.m_application
        End Get
    End Property
End Class
