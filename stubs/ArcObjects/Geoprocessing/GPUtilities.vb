' Stand-in for the host's ESRI.ArcGIS.Geoprocessing.IGPUtilities and GPUtilities (GPUtilitiesClass):
' the helpers a tool calls on its parameter values. A feature layer or feature class value is decoded
' from its text, a layer name of the running application's focus map or a dataset path (a shapefile); the host's checks on parameter values run in
' InternalValidate, among them that a value lies in its parameter's domain.
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Geoprocessing
    Public Interface IGPUtilities
        Function InternalValidate(ByVal paramInfo As IArray, ByVal paramValues As IArray, ByVal updateValues As Boolean, ByVal validateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages
        Function UnpackGPValue(ByVal value As Object) As IGPValue
        Sub PackGPValue(ByVal value As IGPValue, ByVal param As IGPParameter)
        Sub DecodeFeatureLayer(ByVal value As IGPValue, ByRef featureClass As IFeatureClass, ByRef queryFilter As IQueryFilter)
        Function DecodeDETable(ByVal value As IGPValue) As IDETable
        Function Exists(ByVal value As IGPValue) As Boolean
        Sub Delete(ByVal value As IGPValue)
    End Interface

    Public Class GPUtilities
        Implements IGPUtilities

        ''' <summary>
        ''' The host's checks, one message for each parameter in order: a required value that is
        ''' empty, a value outside its parameter's domain, an input dataset that does not exist, or an
        ''' output dataset (not a derived one) that exists while the environment does not allow
        ''' overwriting it, gives an error; any other value an empty message.
        ''' </summary>
        Public Function InternalValidate(ByVal paramInfo As IArray, ByVal paramValues As IArray, ByVal updateValues As Boolean, ByVal validateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPUtilities.InternalValidate
            Dim messages As New GPMessages
            Dim settings = TryCast(envMgr, IGeoProcessorSettings)
            For i = 0 To paramInfo.Count - 1
                Dim info As IGPParameter = paramInfo.Element(i)
                Dim value = UnpackGPValue(paramValues.Element(i))
                messages.Add(New GPMessage)
                If Not validateValues Then Continue For
                If value Is Nothing OrElse value.IsEmpty() Then
                    If info.ParameterType = esriGPParameterType.esriGPParameterTypeRequired Then messages.ReplaceError(i, 735, info.DisplayName & ": Value is required")
                ElseIf Not InDomain(TryCast(info, IGPParameterEdit), value, paramInfo, paramValues) Then
                    messages.ReplaceError(i, 800, info.DisplayName & ": The value is not a member of " & value.GetAsText())
                ElseIf Not IsDataset(value) Then
                    Continue For
                ElseIf info.Direction = esriGPParameterDirection.esriGPParameterDirectionInput AndAlso Not Exists(value) Then
                    messages.ReplaceError(i, 732, info.DisplayName & ": Dataset " & value.GetAsText() & " does not exist or is not supported")
                ElseIf info.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput AndAlso info.ParameterType <> esriGPParameterType.esriGPParameterTypeDerived AndAlso Exists(value) AndAlso Not (settings IsNot Nothing AndAlso settings.OverwriteOutput) Then
                    messages.ReplaceError(i, 725, info.DisplayName & ": Dataset " & value.GetAsText() & " already exists.")
                End If
            Next
            Return messages
        End Function

        ''' <summary>
        ''' Whether a value lies in its parameter's domain: one of the codes, a number within the
        ''' limits, a feature class (that exists) of one of the shape types, a field of one of the types
        ''' (where the class of the parameter it depends on has that field). Other domains take any value.
        ''' </summary>
        Private Function InDomain(ByVal info As IGPParameterEdit, ByVal value As IGPValue, ByVal paramInfo As IArray, ByVal paramValues As IArray) As Boolean
            Dim domain = If(info Is Nothing, Nothing, info.Domain)
            If TypeOf domain Is GPCodedValueDomain Then Return DirectCast(domain, GPCodedValueDomain).Contains(value)
            If TypeOf domain Is GPNumericDomain Then Return DirectCast(domain, GPNumericDomain).Contains(value)
            If TypeOf domain Is GPFeatureClassDomain Then
                Dim fc = Open(value)
                Return fc Is Nothing OrElse DirectCast(domain, GPFeatureClassDomain).Types.Contains(fc.ShapeType)
            End If
            If TypeOf domain Is GPFieldDomain Then
                For i = 0 To paramInfo.Count - 1
                    If Not DirectCast(info, GPParameter).Dependencies.Contains(DirectCast(paramInfo.Element(i), IGPParameter).Name) Then Continue For
                    Dim fc = Open(UnpackGPValue(paramValues.Element(i)))
                    Dim index = If(fc Is Nothing, -1, fc.FindField(value.GetAsText()))
                    Return index < 0 OrElse DirectCast(domain, GPFieldDomain).Types.Contains(fc.Fields.Field(index).Type)
                Next
            End If
            Return True
        End Function

        ''' <summary>The value of a parameter or of a model variable, or the value itself.</summary>
        Public Function UnpackGPValue(ByVal value As Object) As IGPValue Implements IGPUtilities.UnpackGPValue
            If TypeOf value Is IGPParameter Then Return DirectCast(value, IGPParameter).Value
            If TypeOf value Is IGPVariable Then Return DirectCast(value, IGPVariable).Value
            Return TryCast(value, IGPValue)
        End Function

        Public Sub PackGPValue(ByVal value As IGPValue, ByVal param As IGPParameter) Implements IGPUtilities.PackGPValue
            DirectCast(param, IGPParameterEdit).Value = value
        End Sub

        ''' <summary>The feature class that a feature layer or feature class value names; no filter.</summary>
        Public Sub DecodeFeatureLayer(ByVal value As IGPValue, ByRef featureClass As IFeatureClass, ByRef queryFilter As IQueryFilter) Implements IGPUtilities.DecodeFeatureLayer
            featureClass = Open(value)
            queryFilter = Nothing
        End Sub

        ''' <summary>A data element describing the dataset a value names: its path, a copy of its fields and its shape type.</summary>
        Public Function DecodeDETable(ByVal value As IGPValue) As IDETable Implements IGPUtilities.DecodeDETable
            Dim fc = Open(value)
            If fc Is Nothing Then Return Nothing
            Dim element As New DEFeatureClass With {.Fields = DirectCast(DirectCast(fc.Fields, IClone).Clone(), IFields), .ShapeType = fc.ShapeType}
            element.SetAsText(value.GetAsText())
            Return element
        End Function

        ''' <summary>Whether the dataset, layer of the focus map, file (DEFile) or folder (DEWorkspace) that a value names exists.</summary>
        Public Function Exists(ByVal value As IGPValue) As Boolean Implements IGPUtilities.Exists
            If TypeOf value Is DEFile Then Return IO.File.Exists(value.GetAsText())
            If TypeOf value Is DEWorkspace Then Return IO.Directory.Exists(value.GetAsText())
            If TypeOf value Is GPFeatureLayer AndAlso LayerNamed(value.GetAsText()) IsNot Nothing Then Return True
            Return IsDataset(value) AndAlso Not value.IsEmpty() AndAlso (ShapefileWorkspace.Exists(value.GetAsText()) OrElse (TypeOf value Is DETin AndAlso ESRI.ArcGIS.Carto.TinLayerClass.Named(value.GetAsText()) IsNot Nothing))
        End Function

        ''' <summary>Deletes the file or the shapefile that a value names, when it exists.</summary>
        Public Sub Delete(ByVal value As IGPValue) Implements IGPUtilities.Delete
            If Not Exists(value) Then Return
            If TypeOf value Is DEFile Then IO.File.Delete(value.GetAsText()) Else ShapefileWorkspace.Delete(value.GetAsText())
        End Sub

        Private Shared Function IsDataset(ByVal value As IGPValue) As Boolean
            Return TypeOf value Is GPFeatureLayer OrElse TypeOf value Is DEFeatureClass OrElse TypeOf value Is DETin
        End Function

        ''' <summary>The feature layer of this name in the running application's focus map, if any.</summary>
        Private Shared Function LayerNamed(ByVal name As String) As ESRI.ArcGIS.Carto.IFeatureLayer
            If ESRI.ArcGIS.Framework.AppRef.Running Is Nothing Then Return Nothing
            Dim map = CType(ESRI.ArcGIS.Framework.AppRef.Running.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap
            For i = 0 To map.LayerCount - 1
                Dim layer = TryCast(map.Layer(i), ESRI.ArcGIS.Carto.IFeatureLayer)
                If layer IsNot Nothing AndAlso layer.Name = name Then Return layer
            Next
            Return Nothing
        End Function

        Private Function Open(ByVal value As IGPValue) As IFeatureClass
            Dim layer = LayerNamed(value.GetAsText())
            If layer IsNot Nothing Then Return layer.FeatureClass
            If Not Exists(value) Then Return Nothing
            Return ShapefileWorkspace.Open(value.GetAsText())
        End Function
    End Class

    Public Class GPUtilitiesClass
        Inherits GPUtilities
    End Class
End Namespace
