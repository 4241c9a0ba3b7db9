Imports ESRI.ArcGIS.Editor

Namespace RaldeLia
    ''' <summary>
    ''' Globals that the commands set and the wizards read.
    ''' </summary>
    Public Module ETGWGlobals
        ''' <summary>The host's application object, set by ETGWCommand.OnCreate.</summary>
        Public m_application As Object
        ''' <summary>True while a licence is in force (ETGWSystem.ETGWststem sets it).</summary>
        Public m_isPropertyCreated As Boolean
        ''' <summary>True for the host's CN edition.</summary>
        Public IsArcGISCN As Boolean

        Private m_toolControlForm As frmCYVOVOCommand

        ''' <summary>
        ''' The window of the toolbar control ETGWCommand: its panel is what the host places on the
        ''' toolbar. Made when first asked for.
        ''' </summary>
        Public ReadOnly Property m_mainForm() As frmCYVOVOCommand
            Get
                If m_toolControlForm Is Nothing Then m_toolControlForm = New frmCYVOVOCommand
                Return m_toolControlForm
            End Get
        End Property

        ''' <summary>The host's editor extension.</summary>
        Public Function getEditor() As IEditor
            Return m_application.FindExtensionByName("ESRI Object Editor")
        End Function
    End Module
End Namespace
