Imports System.Windows.Forms
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geometry
Imports System

Namespace a
''' <summary>
''' Wizard form that collects the layer, output file, output type, extent and cell size settings for
''' a generalization run.
''' </summary>
Friend Class ah

#Region "Core"
    Private abq As i.ar
    Private abr As ESRI.ArcGIS.Geometry.ISpatialReference
    Private abs As ESRI.ArcGIS.Geometry.ISpatialReference
    Private abt As ESRI.ArcGIS.Geometry.IEnvelope
    Private abu As etgw_100_92.WGTEGeneralFR
#End Region

#Region "Constructor"
    Public Sub New()
        'For Changing the cursor
        Application.DoEvents()

        'open the form
        InitializeComponent()

        'Add the maps tolayer combobox
        Dim lnm As Integer
        Dim collLay As New Collection
        collLay = j.cs("APPLICABLE")
        ' Nothing and an empty collection both warn and leave early; the rest of the constructor
        ' then never runs, so no handlers are attached and abu stays Nothing.
        If collLay Is Nothing Then
            MsgBox("COMPLETE MAP", vbOKOnly, "WARNING")
            Me.Close()
            Exit Sub
        End If
        If collLay.Count = 0 Then
            MsgBox("COMPLETE MAP", vbOKOnly, "WARNING")
            Me.Close()
            Exit Sub
        Else
            ' The placeholder takes index 0, so combobox index n matches item n of the 1-based
            ' collection.
            cmbLay.Items.Add("< Select a layer>")
            For lnm = 1 To collLay.Count
                cmbLay.Items.Add(collLay.Item(lnm))
            Next
        End If

        abu = New etgw_100_92.WGTEGeneralFR

        WizardPage1.HelpText = "Result Shapefile"
        WizardPage2.HelpText = "KeyLayer"
        WizardPage3.HelpText = "Change Config"

        AddHandler Me.KeyDown, AddressOf abw
        AddHandler Wizard1.HelpClick, AddressOf abx
        AddHandler Wizard1.FinishClick, AddressOf aca
        AddHandler Wizard1.OnMoveNext, AddressOf abz
        AddHandler Wizard1.CancelClick, AddressOf aby
        AddHandler cmdResultShape.Click, AddressOf acc
        AddHandler cmbLay.SelectedIndexChanged, AddressOf acb
        ' From here on one handler serves several controls; the sender tells which one fired.
        AddHandler opPolygon.Click, AddressOf acg
        AddHandler opPolyline.Click, AddressOf acg
        AddHandler chkChange.CheckedChanged, AddressOf aci
        AddHandler txtYmax.TextChanged, AddressOf ack
        AddHandler txtYmax.KeyPress, AddressOf acj
        AddHandler txtYmin.TextChanged, AddressOf ack
        AddHandler txtYmin.KeyPress, AddressOf acj
        AddHandler txtXmax.TextChanged, AddressOf ack
        AddHandler txtXmax.KeyPress, AddressOf acj
        AddHandler txtXmin.TextChanged, AddressOf ack
        AddHandler txtXmin.KeyPress, AddressOf acj
        AddHandler txtY.TextChanged, AddressOf acm
        AddHandler txtY.KeyPress, AddressOf acl
        AddHandler txtX.TextChanged, AddressOf acm
        AddHandler txtX.KeyPress, AddressOf acl
        AddHandler btnY.Click, AddressOf acn
        AddHandler btnX.Click, AddressOf acn
        AddHandler opOutput.Click, AddressOf acf
        AddHandler opInput.Click, AddressOf acf
        AddHandler btnOutCS.Click, AddressOf ace

    End Sub
#End Region

End Class
End Namespace
