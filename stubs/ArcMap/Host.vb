' Stand-in for the host program's loading of an extension: it registers the extension's classes
' through their ComRegisterFunction methods as the registration tool does, then creates the commands
' and command bars that the component categories hold and hands each command the application.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.SystemUI

Public Class Host
    Public ReadOnly Property Application() As New MxApplication
    Public ReadOnly Property Commands() As New List(Of ICommand)
    Public ReadOnly Property Bars() As New List(Of IMenuDef)
    Public ReadOnly Property Factories() As New List(Of IGPFunctionFactory)
    ' The registered classes by class id, as the registry's CLSID keys hold them.
    Private ReadOnly m_classes As New Dictionary(Of Guid, Type)

    Public Sub New()
        ESRI.ArcGIS.Framework.AppRef.Running = Application
    End Sub

    Public Sub AddShapefile(ByVal path As String)
        Dim folder = IO.Path.GetDirectoryName(IO.Path.GetFullPath(path))
        Dim workspace As IFeatureWorkspace = New ShapefileWorkspaceFactory().OpenFromFile(folder, 0)
        Dim layer As New FeatureLayerClass
        layer.Name = IO.Path.GetFileNameWithoutExtension(path)
        layer.FeatureClass = workspace.OpenFeatureClass(IO.Path.GetFileName(path))
        Application.MxDocument.FocusMap.AddLayer(layer)
    End Sub

    ''' <summary>Adds a TIN layer, named as the file, whose TIN is made of a shapefile of points with Z values.</summary>
    Public Sub AddTin(ByVal path As String)
        Dim layer As New TinLayerClass
        layer.Name = IO.Path.GetFileNameWithoutExtension(path)
        layer.Dataset = TinClass.Open(path)
        Application.MxDocument.FocusMap.AddLayer(layer)
    End Sub

    ''' <summary>Adds the .dbf file at path to the focus map as a table, named as the file.</summary>
    Public Sub AddTable(ByVal path As String)
        Dim table As New StandaloneTableClass With {.Name = IO.Path.GetFileNameWithoutExtension(path), .Table = New DbfTable(path)}
        CType(Application.MxDocument.FocusMap, IStandaloneTableCollection).AddStandaloneTable(table)
    End Sub

    Public Sub Register(ByVal extension As Assembly)
        For Each t In CallRegistration(extension, GetType(ComRegisterFunctionAttribute))
            m_classes(t.GUID) = t
        Next
    End Sub

    Public Sub Unregister(ByVal extension As Assembly)
        For Each t In CallRegistration(extension, GetType(ComUnregisterFunctionAttribute))
            m_classes.Remove(t.GUID)
        Next
    End Sub

    ' Calls the method marked with the attribute on each public class, giving it the class, or the
    ' class's registry key when it takes a string.
    Private Shared Function CallRegistration(ByVal extension As Assembly, ByVal attribute As Type) As List(Of Type)
        Dim called As New List(Of Type)
        For Each t In extension.GetExportedTypes().Where(Function(x) x.IsClass)
            For Each m In t.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.DeclaredOnly)
                If Not m.IsDefined(attribute, False) Then Continue For
                If m.GetParameters()(0).ParameterType Is GetType(String) Then
                    m.Invoke(Nothing, {"HKEY_CLASSES_ROOT\CLSID\{" & t.GUID.ToString().ToUpperInvariant() & "}"})
                Else
                    m.Invoke(Nothing, {t})
                End If
                called.Add(t)
            Next
        Next
        Return called
    End Function

    Public Sub Load()
        For Each key In MxCommands.Registered
            Dim command As ICommand = Create(key)
            command.OnCreate(Application)
            Commands.Add(command)
        Next
        For Each key In MxCommandBars.Registered
            Bars.Add(Create(key))
        Next
        For Each key In GPFunctionFactories.Registered
            Factories.Add(Create(key))
        Next
    End Sub

    Private Function Create(ByVal key As String) As Object
        Return Activator.CreateInstance(m_classes(ComponentCategory.ClassIdOf(key)))
    End Function

    Public Shared Function Items(ByVal bar As IMenuDef) As List(Of IItemDef)
        Dim list As New List(Of IItemDef)
        For i = 0 To bar.ItemCount - 1
            Dim item As New ItemDef
            bar.GetItemInfo(i, item)
            list.Add(item)
        Next
        Return list
    End Function

    ''' <summary>The command that a bar item names by the command's Name, or Nothing.</summary>
    Public Function CommandNamed(ByVal id As String) As ICommand
        If id = "" Then Return Nothing
        Return Commands.FirstOrDefault(Function(c) c.Name = id)
    End Function

    ''' <summary>The window that a toolbar control puts on a toolbar, or Nothing.</summary>
    Public Shared Function ToolWindow(ByVal command As ICommand) As Control
        Dim tool = TryCast(command, IToolControl)
        If tool Is Nothing OrElse Not tool.OnDrop(esriCmdBarType.esriCmdBarTypeToolbar) Then Return Nothing
        Return Control.FromHandle(New IntPtr(tool.hWnd))
    End Function

    ''' <summary>A caption, or the ProgId of the class when the caption is empty.</summary>
    Public Shared Function Label(ByVal item As Object, ByVal caption As String) As String
        If caption <> "" Then Return caption
        Dim progId = item.GetType().GetCustomAttributes(GetType(ProgIdAttribute), False)
        Return If(progId.Length > 0, DirectCast(progId(0), ProgIdAttribute).Value, item.GetType().FullName)
    End Function
    ''' <summary>The names of a factory's tools, in the order it lists them.</summary>
    Public Shared Function ToolNames(ByVal factory As IGPFunctionFactory) As List(Of String)
        Dim names As New List(Of String)
        Dim list = factory.GetFunctionNames()
        list.Reset()
        Dim name = list.Next()
        While name IsNot Nothing
            names.Add(name.Name)
            name = list.Next()
        End While
        Return names
    End Function

    '''
    ''' Runs a factory's tool as the host does: only when the tool's IsLicensed says so, with its
    ''' parameters given as text, validated, then executed only when Validate reported no error (else
    ''' Validate's messages are returned). The messages say what happened.
    ''' </summary>
    Public Shared Function RunTool(ByVal factory As IGPFunctionFactory, ByVal name As String, ByVal values As IList(Of String)) As IGPMessages
        Dim messages As New GPMessages
        Dim tool = factory.GetFunction(name)
        If Not tool.IsLicensed() Then
            messages.AddError(1, name & " is not licensed.")
            Return messages
        End If
        Dim parameters = tool.ParameterInfo
        For i = 0 To Math.Min(values.Count, parameters.Count) - 1
            CType(parameters.Element(i), IGPParameter).Value.SetAsText(values(i))
        Next
        Dim env As New GPEnvironmentManager
        Dim validation = tool.Validate(parameters, True, env)
        If Enumerable.Range(0, validation.Count).Any(Function(i) validation.GetMessage(i).IsError) Then Return validation
        tool.Execute(parameters, Nothing, env, messages)
        Return messages
    End Function
End Class
