' Fills the layer drop-down with the names returned by GetLayerNames, and closes the form with a
' message when there are none. It then creates the WGTEGeneralFR object, sets the same help text
' on both wizard pages, and links the wizard's buttons and grid lists through the GatheringDialogs
' helpers.
#Region " Imports Statements "

Imports System
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows
Imports System.Windows.Forms

Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports etgw_100_92

Imports NorlaTro
Imports Microsoft.VisualBasic.CompilerServices

#End Region

Namespace GeoWizard
Partial Class Create_Coding_Frequency_Table

#Region " Class Members "

    Private pPrivaLin As GWApp                         'The main class in this tool
    Private pCodingFrequencyTable As WGTEGeneralFR      'Instance of coding frequency class
    Dim recordcount1 As Integer
    Dim recordcount2 As Integer

#End Region

#Region " Form Events "

    Public Sub New()
        MyBase.New()
        Application.DoEvents()

        InitializeComponent()

        Dim List As New Collection
        List = GetLayerNames((i53))
        ' A missing list and an empty list get the same message, and Exit Sub skips all later
        ' setup.
        If List Is Nothing Then
            MsgBox(i27.ToString, , i22.ToString)
            Me.Close()
            Exit Sub
        End If
        If List.Count = 0 Then
            MsgBox(i27.ToString, , i22.ToString)
            Me.Close()
            Exit Sub
        End If
        ' Visual Basic Collection indexes start at 1, so the loop runs from 1 to Count.
        For Pos As Integer = 1 To List.Count
            Me.cmbLay.Items.Add(List.Item(Pos))
        Next

        pCodingFrequencyTable = New etgw_100_92.WGTEGeneralFR

        'Attach help text
        Me.WizardPage1.HelpText = i100
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText
        RaldeLia.GatheringDialogs.JoinButtons(Me, Wizard1, {cmbLay}, cmdResultShape, txtResult)
        RaldeLia.GatheringDialogs.JoinGridLists(Wizard1, cmbLay, pFlexGrid, PairedField, lstFields, lstOptions)

    End Sub

#End Region

End Class
End Namespace
