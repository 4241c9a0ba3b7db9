' Whether a feature class's shapes carry Z values or M values (ShapeValues), written once, and the
' names under which the generalize, densify, smooth, duplicates and Z/M tools reach it, the tools'
' name objects, the application's info and DatasetPaths (a dataset's name, the geodatabase a path
' lies in, the fields an output of a kind holds): one-line delegates.
Imports ESRI.ArcGIS.Geodatabase

Namespace RaldeLia
    ''' <summary>
    ''' Reads the Z and M flags from the geometry definition of the class's shape field, so the
    ''' answer describes the class as a whole and not any one feature. The HasZ, HasM, IsHasZ and
    ''' IsHasM wrappers below all end here, so a change to how Z or M is detected belongs in this
    ''' class and reaches every one of them at once.
    ''' </summary>
    Public NotInheritable Class ShapeValues
        ''' <summary>Whether the shapes of the class carry Z values (its shape field says so).</summary>
        Public Shared Function HasZ(ByVal fc As IFeatureClass) As Boolean
            ' FindField turns the shape field's name into its index and Field takes that index
            ' back, so the class must hold a field under its own ShapeFieldName. Both steps run
            ' again on every call, because nothing is cached between calls.
            Return fc.Fields.Field(fc.Fields.FindField(fc.ShapeFieldName)).GeometryDef.HasZ
        End Function

        ''' <summary>Whether the shapes of the class carry M values (its shape field says so).</summary>
        Public Shared Function HasM(ByVal fc As IFeatureClass) As Boolean
            ' This is the same two-step lookup as HasZ, reading the HasM flag instead; a class
            ' whose definition carries both flags gives True from each function.
            Return fc.Fields.Field(fc.Fields.FindField(fc.ShapeFieldName)).GeometryDef.HasM
        End Function
    End Class

    Partial Public NotInheritable Class FeatureClassHelper
        ''' <summary>
        ''' FeatureClassHelper only forwards the feature class to ShapeValues and adds no check of
        ''' its own, so it returns exactly what ShapeValues returns for the same class.
        ''' </summary>
        Public Shared Function HasZ(ByVal fc As IFeatureClass) As Boolean
            Return ShapeValues.HasZ(fc)
        End Function
        Public Shared Function HasM(ByVal fc As IFeatureClass) As Boolean
            Return ShapeValues.HasM(fc)
        End Function
    End Class

    Partial Public NotInheritable Class ET
        Partial Public NotInheritable Class FeaClsApp
            ''' <summary>
            ''' ET.FeaClsApp forwards to ShapeValues in the same way, so IsHasZ and
            ''' FeatureClassHelper.HasZ agree for every class, and so do IsHasM and HasM.
            ''' </summary>
            Public Shared Function IsHasZ(ByVal fc As IFeatureClass) As Boolean
                Return ShapeValues.HasZ(fc)
            End Function
            Public Shared Function IsHasM(ByVal fc As IFeatureClass) As Boolean
                Return ShapeValues.HasM(fc)
            End Function
        End Class

        ''' <summary>
        ''' The ET methods from here down pair two names with one DatasetPaths call: mgetTiger and
        ''' GetLayerNameFromString give the same string for the same path, as do the two
        ''' GeodatabaseOf names below. Read the body to see which call a name makes, because the
        ''' name does not tell you.
        ''' </summary>
        Public Shared Function mgetTiger(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Shared Function GetLayerNameFromString(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Shared Function BurnFileGDB(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function GetWorkspacePathFromString(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        ''' <summary>
        ''' The fields object passes straight through, and whatever ShapefileFields returns comes
        ''' back to the caller unchanged.
        ''' </summary>
        Public Shared Function ET_ObjID(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function ReadOnlyFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        ''' <summary>
        ''' ET_ObjIDShort and ModifyFields differ from the pair above only in calling
        ''' GeodatabaseFields instead of ShapefileFields.
        ''' </summary>
        Public Shared Function ET_ObjIDShort(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
        Public Shared Function ModifyFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function

        Partial Public NotInheritable Class Pub
            ''' <summary>
            ''' Pub repeats the same four DatasetPaths calls under other names: FunUrlToPath uses
            ''' DatasetName, GetName uses GeodatabaseOf, RemoveFILE_NAME uses ShapefileFields and
            ''' RemoveLayerName uses GeodatabaseFields.
            ''' </summary>
            Public Shared Function FunUrlToPath(ByVal path As String) As String
                Return DatasetPaths.DatasetName(path)
            End Function
            Public Shared Function GetName(ByVal path As String) As String
                Return DatasetPaths.GeodatabaseOf(path)
            End Function
            Public Shared Function RemoveFILE_NAME(ByVal fields As IFields) As IFields
                Return DatasetPaths.ShapefileFields(fields)
            End Function
            Public Shared Function RemoveLayerName(ByVal fields As IFields) As IFields
                Return DatasetPaths.GeodatabaseFields(fields)
            End Function
        End Class
    End Class

    Partial Public NotInheritable Class GPHelper
        Public Shared Function GetNameFromPath(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        ''' <summary>
        ''' GetUnits returns the GeodatabaseOf string for the path and nothing about units.
        ''' </summary>
        Public Shared Function GetUnits(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function FieldsForMeters(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function FieldsForCentimeters(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    Partial Public NotInheritable Class GPS_SystemTools
        ''' <summary>
        ''' The index goes unchanged to GPFunctionNames.CreateFunctionName.
        ''' DatasetPathFunctions.Fullname and EngineGeoWizards10.pGPFunctionName reach the same
        ''' call.
        ''' </summary>
        Public Shared Function ET_SystemTools_FullName(ByVal index As Integer) As ESRI.ArcGIS.Geoprocessing.IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
        Public Shared Function ET_SystemTools_GetCleanFeatureClassPath(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Shared Function ET_SystemTools_GetBaseName_File(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function ET_SystemTools_IFieldsFromPolygon(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function ET_SystemTools_IFieldsFromPolyline(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    ' The tool reads the folder it runs from as LORBEVAN.ToolboxObj.Info.DirectoryPath.
    Partial Public NotInheritable Class LORBEVAN
        ''' <summary>
        ''' Returns the application object itself, so ToolboxObj.Info.DirectoryPath is the folder
        ''' that My.Application reports for the running assembly, worked out at run time.
        ''' </summary>
        Friend Shared ReadOnly Property ToolboxObj() As My.MyApplication
            Get
                Return My.Application
            End Get
        End Property
    End Class

    ' LORBEVANRemoveDuplicates reaches these by bare names.
    Friend Module DatasetPathFunctions
        ''' <summary>
        ''' Members of this Friend module can be reached by their bare names from code in the
        ''' RaldeLia namespace of this assembly, so callers use them without qualifying them.
        ''' </summary>
        Public Function Fullname(ByVal index As Integer) As ESRI.ArcGIS.Geoprocessing.IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
        ''' <summary>The text without its double quotes.</summary>
        Public Function RemoveQuotes(ByVal text As String) As String
            ' ChrW(34) is the double-quote character, so a text such as "roads" with its quotes
            ' becomes roads, and quotes inside the text are removed too. The text must not be
            ' Nothing, because Replace is called on it directly.
            Return text.Replace(ChrW(34), "")
        End Function
        ''' <summary>Whether two datasets' spatial references are the same (both none, or the same definition).</summary>
        Public Function SameSpatialReference(ByVal a As ESRI.ArcGIS.Geometry.ISpatialReference, ByVal b As ESRI.ArcGIS.Geometry.ISpatialReference) As Boolean
            ' If both references are Nothing, a Is b gives True; if only one is Nothing, it gives
            ' False. Only two set references go on to the text comparison.
            If a Is Nothing OrElse b Is Nothing Then Return a Is b
            ' Two set references count as equal when their WKT texts are equal strings, so two
            ' distinct objects built from the same definition compare as True.
            Return TryCast(a, ESRI.ArcGIS.Geometry.SpatialReference)?.Wkt = TryCast(b, ESRI.ArcGIS.Geometry.SpatialReference)?.Wkt
        End Function
        Public Function GetWorkspaceType(ByVal path As String) As String
            ' GetWorkspaceType returns the GeodatabaseOf string for the path, the same result as
            ' ET.BurnFileGDB.
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Function GetShapefileFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Function GetGeodatabaseFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function

        ' LORBEVANThinPoints reaches these by bare names.
        Public Function c_backupdir2replace(ByVal path As String) As String
            ' This second group of aliases returns the same four results as the first:
            ' c_backupdir2replace matches DatasetName, c_backupdir1replace matches GeodatabaseOf,
            ' delFields matches ShapefileFields and delFieldsTab matches GeodatabaseFields.
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Function c_backupdir1replace(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Function delFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Function delFieldsTab(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Module

    ' LORBEVANThinPoints reads the folder it runs from as NorlaTroAddInClass.Instance.Info.DirectoryPath.
    Friend NotInheritable Class NorlaTroAddInClass
        ''' <summary>
        ''' This returns the same object as LORBEVAN.ToolboxObj, since both return My.Application,
        ''' so Instance.Info.DirectoryPath and ToolboxObj.Info.DirectoryPath name the same folder.
        ''' </summary>
        Friend Shared ReadOnly Property Instance() As My.MyApplication
            Get
                Return My.Application
            End Get
        End Property
    End Class

    Partial Public NotInheritable Class functions
        ''' <summary>
        ''' DefineGeometryTypeString returns the GeodatabaseOf string for the path and no geometry
        ''' type.
        ''' </summary>
        Public Shared Function DefineGeometryTypeString(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function CreateNewFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function CreateNewPolyLineFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class
End Namespace

Partial Public NotInheritable Class Utilities
    ''' <summary>
    ''' Utilities is outside the namespace, so it reaches DatasetPaths by its full Global.RaldeLia
    ''' name. Its four methods map onto the same four calls as the ET pairs.
    ''' </summary>
    Public Shared Function CatPath2FSPath(ByVal path As String) As String
        Return Global.RaldeLia.DatasetPaths.DatasetName(path)
    End Function
    Public Shared Function GetFolderPath(ByVal path As String) As String
        Return Global.RaldeLia.DatasetPaths.GeodatabaseOf(path)
    End Function
    Public Shared Function CreateCustomFieldsFromGeometryType(ByVal fields As IFields) As IFields
        Return Global.RaldeLia.DatasetPaths.ShapefileFields(fields)
    End Function
    Public Shared Function CreateCustomFieldsFromSRPath(ByVal fields As IFields) As IFields
        Return Global.RaldeLia.DatasetPaths.GeodatabaseFields(fields)
    End Function
End Class
