' Stand-in for the host's ESRI.ArcGIS.esriSystem.IClone: an object that makes a copy of itself.
Namespace ESRI.ArcGIS.esriSystem
    Public Interface IClone
        Function Clone() As IClone
    End Interface
End Namespace
