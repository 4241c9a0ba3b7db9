' The names under which the cleaning and snapping tools (clean polygons, polylines, dangles, pseudo
' nodes and gaps, renode, snap points and polylines, eliminate) reach the shared layer: one-line
' delegates to the tools' name objects (GPFunctionNames), the hidden-string lookup (ResourceText), the
' application's info, RemoveQuotes, SameSpatialReference, LayerMeasures.DefaultTolerance (a layer's
' default tolerance) and DatasetPaths (a dataset's name, the geodatabase a path lies in, the fields an
' output of a kind holds).
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
    ' LORBEVANCleanPolygon
    Friend NotInheritable Class ET_Core
        ''' <summary>
        ''' Runs RemoveQuotes on the path; nothing here looks for brackets.
        ''' </summary>
        Public Shared Function InsideBrackets(ByVal path As String) As String
            Return RemoveQuotes(path)
        End Function
        ''' <summary>
        ''' Gives the geodatabase that holds the path through DatasetPaths.GeodatabaseOf, not a file
        ''' extension. Many names in this file end in that one lookup, so a change there reaches all
        ''' of them.
        ''' </summary>
        Public Shared Function GetExtension(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        ''' <summary>
        ''' Keeps only the fields whose type a shapefile can store (DatasetPaths.ShapefileFields).
        ''' The PGDB name below sends the fields through the geodatabase required-fields step
        ''' instead.
        ''' </summary>
        Public Shared Function NecessaryFields_outFetSHP(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function NecessaryFields_outFetPGDB(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    Partial Public NotInheritable Class ET
        ''' <summary>
        ''' Returns LayerMeasures.DefaultTolerance for the feature class and computes no area, so it
        ''' matches every other tolerance name in this file.
        ''' </summary>
        Public Shared Function GetAreaTolerance(ByVal fc As IFeatureClass) As Double
            Return LayerMeasures.DefaultTolerance(fc)
        End Function

        ' LORBEVANCleanDangle
        Public NotInheritable Class DescribeFC
            Public NotInheritable Class AttributeTable
                Public NotInheritable Class DataTable
                    ''' <summary>
                    ''' No spatial reference code is read despite the name: the Double is the
                    ''' feature class's default tolerance, the same value GetAreaTolerance gives.
                    ''' </summary>
                    Public Shared Function FC_GetGeodatabaseSRWKID(ByVal fc As IFeatureClass) As Double
                        Return LayerMeasures.DefaultTolerance(fc)
                    End Function
                End Class
            End Class
        End Class
    End Class

    ' LORBEVANCleanPolyline, LORBEVANCleanDangle, LORBEVANSnapPoints and LORBEVANEliminate reach these by bare names.
    Friend Module CleanToolFunctions
        ''' <summary>
        ''' A ReadOnly delegate field rather than a function, bound once when the module
        ''' initializes. Callers write ET_FunctionNames(key), and the call runs ResourceText.GetText
        ''' with that key.
        ''' </summary>
        Public ReadOnly ET_FunctionNames As Func(Of Object, String) = AddressOf ResourceText.GetText
        ''' <summary>
        ''' Turns a tool index into a geoprocessing name object through
        ''' GPFunctionNames.CreateFunctionName. ET_GW_FromGPArray_GetNameObject, ETGW_NameTool,
        ''' GetFullName and GetFunctionFactoryNameObject make the same call, so an index gives the
        ''' same result under each name.
        ''' </summary>
        Public Function ET_FunctionIName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
        ''' <summary>
        ''' Gives the path's last part with its extension kept, per DatasetPaths.DatasetName.
        ''' </summary>
        Public Function GetFileName(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        ''' <summary>
        ''' Returns the geodatabase holding the path, not a file name. The call is
        ''' DatasetPaths.GeodatabaseOf, as with FGDB_GetFilePath and PathDBandBasename below.
        ''' </summary>
        Public Function GetFileNameWithoutExtension(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        ''' <summary>
        ''' A tolerance, not a length: the value is LayerMeasures.DefaultTolerance of the feature
        ''' class.
        ''' </summary>
        Public Function GetShapeLengthDegree(ByVal fc As IFeatureClass) As Double
            Return LayerMeasures.DefaultTolerance(fc)
        End Function
        Public Function ET_DE_FieldsPolyline(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Function ET_DE_FieldsPolygon(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function

        ''' <summary>
        ''' Runs RemoveQuotes on the text, the same step that InsideBrackets, ET_ResolvePath,
        ''' cSuffix, RemovesLastFolderSeparator and CleanUpLayer take.
        ''' </summary>
        Public Function TextBoxRemove(ByVal text As String) As String
            Return RemoveQuotes(text)
        End Function
        Public Function FGDB_GetFilePath(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        ''' <summary>
        ''' File and personal geodatabase outputs get the same field set, because both names call
        ''' DatasetPaths.GeodatabaseFields; there is no format-specific difference to keep in step.
        ''' </summary>
        Public Function FGDB_Define_Clean_GDB_Output(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
        Public Function PGDB_Define_Clean_GDB_Ouput(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function

        ''' <summary>
        ''' Compares the two spatial references with SameSpatialReference.
        ''' ET_SpatRefMod.CompareSpatialReferences makes the same call, so both names agree on every
        ''' pair.
        ''' </summary>
        Public Function IsEqual(ByVal a As ISpatialReference, ByVal b As ISpatialReference) As Boolean
            Return SameSpatialReference(a, b)
        End Function
        Public Function PathDBandBasename(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        ''' <summary>
        ''' Filters to shapefile-storable types through DatasetPaths.ShapefileFields, while the
        ''' Z-aware name just below goes to DatasetPaths.GeodatabaseFields instead.
        ''' </summary>
        Public Function AddFieldsReturnNewFieldCollection(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Function AddZAwareFieldsReturnNewFieldCollection(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function

        Public Function ET_GW_FromGPArray_GetNameObject(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
        ''' <summary>
        ''' Each read returns My.Application, the project's application object, so the tools reach
        ''' its info by the bare name pApp.
        ''' </summary>
        Public ReadOnly Property pApp() As My.MyApplication
            Get
                Return My.Application
            End Get
        End Property
    End Module

    ' LORBEVANEliminate
    Friend NotInheritable Class LORBEVAN_Tools
        Public Shared Function ET_ResolvePath(ByVal path As String) As String
            Return RemoveQuotes(path)
        End Function
        Public Shared Function ET_GetWorkspace(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function CreateTableFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function CreateDBFFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    ' LORBEVANCleanPseudo
    Friend NotInheritable Class ETGW_Name
        Public Shared Function ETGW_NameTool(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class

    Friend NotInheritable Class ETGW_Utilities
        Public Shared Function FixString(ByVal text As String) As String
            ' The one member of this file that goes to VelriVan.ET.getTextStringParts rather than
            ' the shared helpers; its result is whatever that method returns for the text.
            Return VelriVan.ET.getTextStringParts(text)
        End Function
        Public Shared Function RemoveDirFromPath(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function SetDBaseFieldType(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function SetVPFFieldType(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    ' LORBEVANCleanGaps
    Friend NotInheritable Class NorlaTroProOptions
        ''' <summary>
        ''' cSuffix and GetSuffix read nothing about suffixes: the first strips quotes and the
        ''' second returns the geodatabase holding the path.
        ''' </summary>
        Public Shared Function cSuffix(ByVal path As String) As String
            Return RemoveQuotes(path)
        End Function
        Public Shared Function GetSuffix(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        ''' <summary>
        ''' Neither name dissolves or appends. The first filters the fields to shapefile-storable
        ''' types, and the second runs the geodatabase required-fields step.
        ''' </summary>
        Public Shared Function DisolveAllFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function AppendStatsFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    ' LORBEVANRenode
    Friend NotInheritable Class ETFunctions
        Public Shared Function GetFullName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class

    Friend NotInheritable Class ETUtilities
        Public Shared Function RemovesLastFolderSeparator(ByVal path As String) As String
            Return RemoveQuotes(path)
        End Function
        Public Shared Function GetFeatureClassName(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function clean_fields_n100(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function clean_fields_u100(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class
End Namespace

' LORBEVANSnapPolylines
Namespace ET_Functions
    ''' <summary>
    ''' This namespace sits beside RaldeLia, not inside it, so each call is written
    ''' Global.RaldeLia-qualified. Global anchors the lookup at the root, so no nearer namespace or
    ''' type named RaldeLia can capture it.
    ''' </summary>
    Friend NotInheritable Class ET_FactoryMod
        Public Shared Function GetFunctionFactoryNameObject(ByVal index As Integer) As IGPName
            Return Global.RaldeLia.GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class

    Friend NotInheritable Class ET_GeneralMod
        Public Shared Function CleanUpLayer(ByVal path As String) As String
            Return Global.RaldeLia.RemoveQuotes(path)
        End Function
        Public Shared Function RemoveVariableNameFromString(ByVal path As String) As String
            Return Global.RaldeLia.DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function CreateMapGridField(ByVal fields As IFields) As IFields
            Return Global.RaldeLia.DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function CreateRelateField(ByVal fields As IFields) As IFields
            Return Global.RaldeLia.DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    Friend NotInheritable Class ET_SpatRefMod
        Public Shared Function CompareSpatialReferences(ByVal a As ISpatialReference, ByVal b As ISpatialReference) As Boolean
            Return Global.RaldeLia.SameSpatialReference(a, b)
        End Function
    End Class
End Namespace
