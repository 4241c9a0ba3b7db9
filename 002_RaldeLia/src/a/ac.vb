Imports System.Runtime.InteropServices.Marshal
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem

Namespace a
Friend Class ac
    Dim pFLib As i.ar
    Dim pFWORK As etgw_100_92.WGTEGeneralFR
    Dim mSpatial As ESRI.ArcGIS.Geometry.ISpatialReference
    Dim mNumReg As Integer
    Dim mJumpNextPage As Integer
    Dim mAuxpath As String
    Dim Cancel As Boolean = True

    Public Sub New()
        MyBase.New()
        Application.DoEvents()
        InitializeComponent()
        ' Indices follow insertion order; on an empty list Feature is 0 and the existing raster
        ' entry is 2.
        Dim iFeature As Integer = cmbType.Items.Add("Feature")
        cmbType.Items.Add("Raster Catalog")
        Dim iRaster As Integer = cmbType.Items.Add("Raster déjà  existant")

        Dim pApp As ESRI.ArcGIS.Framework.IApplication = i.cc
        Dim pDoc As IMxDocument
        Dim pMap As IMap
        pDoc = pApp.Document
        pMap = pDoc.FocusMap
        Dim pSpatialReference As ISpatialReference = pMap.SpatialReference
        ' The map may have no spatial reference; then mSpatial stays Nothing and labSRef keeps its
        ' designer text.
        If pSpatialReference IsNot Nothing Then
            mSpatial = pSpatialReference
            labSRef.Text = mSpatial.Name
        End If
        pFWORK = New etgw_100_92.WGTEGeneralFRClass
        ' The grid gets 50 empty rows before any field is paired.
        pFlexGrid.RowCount = 50
        WizardPage1.HelpText = "Sélectionner le nom et le type du résultat"
        ' Both pages show the same help text.
        WizardPage2.HelpText = WizardPage1.HelpText
        aj.aeq(pDoc)
        aj.aeq(pMap)

        ' Handlers are attached last, so none of the setup above runs them.
        AddHandler Me.KeyDown, AddressOf ba_KeyDown
        AddHandler Wizard1.FinishClick, AddressOf Wizard1_Finish
        AddHandler Wizard1.OnMoveNext, AddressOf Wizard1_OnMoveNext
        AddHandler Wizard1.CancelClick, AddressOf Wizard1_CancelClick
        AddHandler Wizard1.HelpClick, AddressOf HdlHelp
        AddHandler cmdResultShape.Click, AddressOf cmdResultShape_Click
        AddHandler cmbType.SelectedIndexChanged, AddressOf cmbType_Index
        AddHandler pFlexGrid.CellClick, AddressOf pFlexGrid_Click
        AddHandler pFlexGrid.EditingControlShowing, AddressOf pFlexGrid_EnterCell
        AddHandler lstOptions.Click, AddressOf lstOptions_Click
        AddHandler lstFields.Click, AddressOf lstFields_Click
        AddHandler cmdSRef.Click, AddressOf cmdSRef_Click
        AddHandler chkAtt.CheckedChanged, AddressOf chkAtt_CheckedChanged
    End Sub

End Class

End Namespace
