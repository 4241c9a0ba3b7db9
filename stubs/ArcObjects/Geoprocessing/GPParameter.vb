' Stand-in for the host's tool parameters: ESRI.ArcGIS.Geoprocessing.IGPParameter, IGPParameterEdit,
' esriGPParameterDirection, esriGPParameterType and the class GPParameter (GPParameterClass), which
' keeps what a tool sets on it; as a variable (IGPVariable) it holds its value.
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Geoprocessing
    Public Enum esriGPParameterDirection
        esriGPParameterDirectionInput = 0
        esriGPParameterDirectionOutput = 1
    End Enum

    Public Enum esriGPParameterType
        esriGPParameterTypeRequired = 0
        esriGPParameterTypeOptional = 1
        esriGPParameterTypeDerived = 2
    End Enum

    Public Interface IGPParameter
        ReadOnly Property Name() As String
        ReadOnly Property DisplayName() As String
        ReadOnly Property DataType() As IGPDataType
        ReadOnly Property Value() As IGPValue
        ReadOnly Property Direction() As esriGPParameterDirection
        ReadOnly Property ParameterType() As esriGPParameterType
        ReadOnly Property Enabled() As Boolean
        ReadOnly Property Domain() As IGPDomain
        ReadOnly Property Altered() As Boolean
    End Interface

    Public Interface IGPParameterEdit
        Property Name() As String
        Property DisplayName() As String
        Property DataType() As IGPDataType
        Property Value() As IGPValue
        Property Direction() As esriGPParameterDirection
        Property ParameterType() As esriGPParameterType
        Property Enabled() As Boolean
        Property Domain() As IGPDomain
        Property ControlCLSID() As ESRI.ArcGIS.esriSystem.UID
        Sub AddDependency(ByVal name As String)
    End Interface

    Public Class GPParameter
        Implements IGPParameter, IGPParameterEdit, IGPParameterEdit3, IGPVariable

        Public Property Name() As String = "" Implements IGPParameter.Name, IGPParameterEdit.Name
        Public Property DisplayName() As String = "" Implements IGPParameter.DisplayName, IGPParameterEdit.DisplayName
        Public Property DataType() As IGPDataType Implements IGPParameter.DataType, IGPParameterEdit.DataType
        Public Property Value() As IGPValue Implements IGPParameter.Value, IGPParameterEdit.Value, IGPVariable.Value
        Public Property Direction() As esriGPParameterDirection Implements IGPParameter.Direction, IGPParameterEdit.Direction
        Public Property ParameterType() As esriGPParameterType Implements IGPParameter.ParameterType, IGPParameterEdit.ParameterType
        Public Property Enabled() As Boolean = True Implements IGPParameter.Enabled, IGPParameterEdit.Enabled
        Public Property Domain() As IGPDomain Implements IGPParameter.Domain, IGPParameterEdit.Domain
        Public Property ControlCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPParameterEdit.ControlCLSID

        ''' <summary>Whether the parameter holds a value given to it (its value is not empty).</summary>
        Public ReadOnly Property Altered() As Boolean Implements IGPParameter.Altered
            Get
                ' In this stub, Altered only means the value is set and not empty, so a default
                ' value given when the parameter is built already counts as altered. In
                ' ArcObjects, Altered tells whether the user has changed the parameter's value.
                Return Value IsNot Nothing AndAlso Not Value.IsEmpty()
            End Get
        End Property

        ''' <summary>The names of the parameters whose values this one's depends on.</summary>
        Public ReadOnly Property Dependencies() As New List(Of String)

        Public Sub AddDependency(ByVal name As String) Implements IGPParameterEdit.AddDependency
            Dependencies.Add(name)
        End Sub
    End Class

    Public Class GPParameterClass
        Inherits GPParameter
    End Class
End Namespace
