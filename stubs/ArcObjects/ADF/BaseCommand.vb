' Stand-in for the host's ADF base class ESRI.ArcGIS.ADF.BaseClasses.BaseCommand: the fields that a
' command sets and the members that the host calls (ICommand).
Imports ESRI.ArcGIS.SystemUI

Namespace ESRI.ArcGIS.ADF.BaseClasses
    ''' <summary>
    ''' Unlike the ADF BaseCommand, this stub has no bitmap, help file or help context fields or
    ''' members, so a command that sets m_bitmap will not build against it.
    ''' </summary>
    Public MustInherit Class BaseCommand
        Implements ICommand

        Protected m_category As String = ""
        Protected m_caption As String = ""
        Protected m_message As String = ""
        Protected m_toolTip As String = ""
        Protected m_name As String = ""
        Protected m_enabled As Boolean = True
        Protected m_checked As Boolean = False

        Public MustOverride Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
        Public MustOverride Sub OnClick() Implements ICommand.OnClick

        Public Overridable ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
            Get
                Return m_enabled
            End Get
        End Property
        Public Overridable ReadOnly Property Checked() As Boolean Implements ICommand.Checked
            Get
                Return m_checked
            End Get
        End Property
        Public Overridable ReadOnly Property Category() As String Implements ICommand.Category
            Get
                Return m_category
            End Get
        End Property
        Public Overridable ReadOnly Property Caption() As String Implements ICommand.Caption
            Get
                Return m_caption
            End Get
        End Property
        Public Overridable ReadOnly Property Message() As String Implements ICommand.Message
            Get
                Return m_message
            End Get
        End Property
        Public Overridable ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
            Get
                Return m_toolTip
            End Get
        End Property
        Public Overridable ReadOnly Property Name() As String Implements ICommand.Name
            Get
                Return m_name
            End Get
        End Property
    End Class
End Namespace
