' Stand-in for the host program's start and main window: the focus map's layers (a .dbf named on the
' command line is a table of the map), the registered commands as buttons on the toolbar area (a
' toolbar control's own window in its place), and the registered menus and toolbars with their items.
Imports System.Reflection
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.SystemUI

Public Module Program
    <STAThread()>
    Public Sub Main(ByVal args As String())
        Application.EnableVisualStyles()
        Dim host As New Host
        ' "tin:points.shp" names a shapefile of points with Z as a TIN, which the host adds as a TIN layer.
        For Each path In args
            If path.StartsWith("tin:") Then
                host.AddTin(path.Substring(4))
            ElseIf IO.Path.GetExtension(path).ToLowerInvariant() = ".dbf" Then
                host.AddTable(path)
            Else
                host.AddShapefile(path)
            End If
        Next
        host.Register(Assembly.Load("RaldeLia"))
        host.Load()
        ' As the host program, it shows an error that the extension's windows or commands raise and goes on.
        AddHandler Application.ThreadException, AddressOf ShowError
        Application.Run(New HostWindow(host))
    End Sub

    Public Sub ShowError(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        MessageBox.Show(e.Exception.Message, "ArcMap", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
End Module

Public Class HostWindow
    Inherits Form

    ' Each button or item, with the command it presses.
    Private ReadOnly m_pressers As New Dictionary(Of Object, ICommand)

    Public Sub New(ByVal loaded As Host)
        Text = "ArcMap"
        Size = New Size(900, 600)
        Dim layers As New ListBox With {.Dock = DockStyle.Fill}
        Dim map = loaded.Application.MxDocument.FocusMap
        ' Listed again each time the window is activated: a wizard adds its output to the map.
        Dim listLayers = Sub()
                             layers.Items.Clear()
                             For i = 0 To map.LayerCount - 1
                                 layers.Items.Add(map.Layer(i).Name)
                             Next
                         End Sub
        listLayers()
        AddHandler Activated, Sub() listLayers()
        Controls.Add(layers)

        Dim toolbox As New ListBox With {.Dock = DockStyle.Right, .Width = 260}
        For Each factory In loaded.Factories
            For Each toolName In Host.ToolNames(factory)
                toolbox.Items.Add(toolName)
            Next
            AddHandler toolbox.DoubleClick, Sub() RunTool(factory, CStr(toolbox.SelectedItem))
        Next
        Controls.Add(toolbox)

        Dim area As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        For Each cmd In loaded.Commands
            Dim window = Host.ToolWindow(cmd)
            If window Is Nothing Then
                window = New Button With {.Text = Host.Label(cmd, cmd.Caption), .AutoSize = True}
                AddHandler window.Click, Sub() Press(cmd)
            End If
            area.Controls.Add(window)
            m_pressers(window) = cmd
        Next
        Controls.Add(area)

        Dim menus As New MenuStrip
        For Each bar In loaded.Bars
            Dim items As ToolStripItemCollection
            If TypeOf bar Is BaseToolbar Then
                Dim strip As New ToolStrip
                strip.Items.Add(New ToolStripLabel(Host.Label(bar, bar.Caption)))
                items = strip.Items
                Controls.Add(strip)
            Else
                Dim menu As New ToolStripMenuItem(Host.Label(bar, bar.Caption))
                menus.Items.Add(menu)
                items = menu.DropDownItems
            End If
            For Each def In Host.Items(bar)
                If def.Group Then items.Add(New ToolStripSeparator)
                Dim cmd = loaded.CommandNamed(def.ID)
                If cmd Is Nothing Then
                    items.Add("(missing) " & def.ID).Enabled = False
                Else
                    Dim item = items.Add(Host.Label(cmd, cmd.Caption))
                    AddHandler item.Click, Sub() Press(cmd)
                    m_pressers(item) = cmd
                End If
            Next
        Next
        Controls.Add(menus)
        MainMenuStrip = menus
        ShowEnabled()
    End Sub

    ' Asks for each parameter's value, runs the tool as the host does and shows its messages.
    Private Sub RunTool(ByVal factory As IGPFunctionFactory, ByVal name As String)
        If name Is Nothing Then Return
        Dim values As New List(Of String)
        If factory.GetFunction(name).IsLicensed() Then
            Dim parameters = factory.GetFunction(name).ParameterInfo
            For i = 0 To parameters.Count - 1
                values.Add(InputBox(CType(parameters.Element(i), IGPParameter).DisplayName, name))
            Next
        End If
        Dim messages = Host.RunTool(factory, name, values)
        Dim text As New Text.StringBuilder
        For i = 0 To messages.Count - 1
            text.AppendLine(messages.GetMessage(i).Description)
        Next
        MessageBox.Show(text.ToString(), name)
    End Sub

    Private Sub Press(ByVal cmd As ICommand)
        cmd.OnClick()
        ShowEnabled()
    End Sub

    Private Sub ShowEnabled()
        For Each pair In m_pressers
            pair.Key.Enabled = pair.Value.Enabled
        Next
    End Sub
End Class
