' The spatial reference chooser the wizards open to set an output's coordinate system, and it and the
' comparison of two spatial references (RaldeLia.SameSpatialReference) under the names the wizards use.
Imports ESRI.ArcGIS.Geometry

Namespace RaldeLia
    Public Module SpatialReferenceChoice
        ''' <summary>
        ''' Asks for a coordinate system file (.prj) and returns its spatial reference; Nothing when the
        ''' dialog is cancelled. current is the one the caller starts from; the precision flags ask for
        ''' domains the chosen file's text does not hold.
        ''' </summary>
        Public Function Choose(ByVal current As ISpatialReference, ByVal hasXY As Boolean, ByVal hasZ As Boolean, ByVal hasM As Boolean, ByVal owner As Integer) As ISpatialReference
            Using dlg As New OpenFileDialog()
                dlg.Filter = "Coordinate system (*.prj)|*.prj"
                If dlg.ShowDialog() <> DialogResult.OK Then Return Nothing
                Return SpatialReference.FromWkt(IO.File.ReadAllText(dlg.FileName))
            End Using
        End Function
    End Module
End Namespace

Partial Public NotInheritable Class General
    Public Shared ReadOnly BuildSpatialReference As Func(Of ISpatialReference, Boolean, Boolean, Boolean, Integer, ISpatialReference) = AddressOf Global.RaldeLia.SpatialReferenceChoice.Choose
    Public Shared ReadOnly Compare_Spatial_Ref As Func(Of ISpatialReference, ISpatialReference, Boolean) = AddressOf Global.RaldeLia.SameSpatialReference
End Class
