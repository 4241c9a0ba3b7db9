' Opens the GeoWizards wizard as a modal dialog when either of two controls on this form class is
' clicked. Both click handlers create a new wizard, show it and dispose it. The panel handler
' first asks getEditor for the ArcMap editor and reports any exception in a message box. The host
' application and map document are passed in through write-only properties that store them in
' fields.
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Namespace RaldeLia
Public Class frmCYVOVOCommand

    Private m_Application As IApplication
    Private m_Document As IMxDocument


    Private Sub ShowForm(ByVal sender As System.Object, _
                     ByVal e As System.EventArgs) Handles cmdCYVOVORun.Click

        Dim frmCYVOVO As GeoWizards.UI_Wizard
        frmCYVOVO = New GeoWizards.UI_Wizard
        Dim result As DialogResult
        If Not (frmCYVOVO Is Nothing) And Not frmCYVOVO.Disposing Then
            result = frmCYVOVO.ShowDialog()
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so the wizard is released
        ' here, and each click creates a fresh one.
        frmCYVOVO.Dispose()

    End Sub
    Private Sub cmdETGWQType(ByVal sender As System.Object, _
     ByVal e As System.EventArgs) Handles panCYVOVO.Click
        Try

            Dim editor As IEditor
            editor = getEditor()

            If editor.EditState = ESRI.ArcGIS.Editor.esriEditState.esriStateEditing Then
                Dim result As MsgBoxResult
                result = MsgBox("Haven't select a feature")
                Exit Sub
            End If

            Dim frmCYVOVO As GeoWizards.UI_Wizard
            frmCYVOVO = New GeoWizards.UI_Wizard
            Dim result2 As DialogResult
            If Not (frmCYVOVO Is Nothing) And Not frmCYVOVO.Disposing Then
                result2 = frmCYVOVO.ShowDialog()
            End If
            frmCYVOVO.Dispose()
        Catch eew As Exception
            Dim result As MsgBoxResult
            result = MsgBox(Err.Description & "did you forget to start edit session ?")
        End Try

    End Sub
    Public WriteOnly Property Doc() As IMxDocument

        Set(ByVal value As IMxDocument)
            m_Document = value
        End Set

    End Property


    Public WriteOnly Property Application() As IApplication

        Set(ByVal value As IApplication)
            m_Application = value
        End Set

    End Property


End Class
End Namespace
