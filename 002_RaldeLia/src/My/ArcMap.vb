Namespace My
    ''' <summary>The host's application, as the wizards reach it: the one that ETGWCommand.OnCreate set.</summary>
    Friend NotInheritable Class ArcMap
        Friend Shared ReadOnly Property Application() As ESRI.ArcGIS.Framework.IApplication
            Get
                Return CType(RaldeLia.m_application, ESRI.ArcGIS.Framework.IApplication)
            End Get
        End Property
    End Class
End Namespace
