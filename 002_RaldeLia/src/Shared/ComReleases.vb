' The names under which the wizards release the host objects they are done with, each a delegate to
' RaldeLia.ComObjects.Release.
Partial Public Module ComReleases
    ''' <summary>
    ''' Every field in this file is a ReadOnly Action(Of Object) bound to ComObjects.Release. A call
    ''' such as ComRelease(obj) fully releases a COM object's runtime wrapper and does nothing for
    ''' Nothing or a managed object.
    ''' </summary>
    Public ReadOnly ComRelease As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
    ''' <summary>
    ''' Release goes through FinalReleaseComObject, which drops the wrapper's count to zero at once.
    ''' Any other variable still holding the same object then fails on its next call, so release
    ''' only after the last use by every holder.
    ''' </summary>
    Public ReadOnly DeleteObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
    Public ReadOnly destroyObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
    Public ReadOnly dReleaseObj As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
    Public ReadOnly ETReleaseObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
    Public ReadOnly FreeObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
    Public ReadOnly FreeReleaseMap As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
    Public ReadOnly LiberarObjetos As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
    Public ReadOnly ReleaseComObj As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
    Public ReadOnly ReleaseCOMObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
    Public ReadOnly ReleaseObj As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
    Public ReadOnly ReleaseObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
    Public ReadOnly ReleaseObjects As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
    ''' <summary>
    ''' Nothing is cast to IUnknown; this is the same Release as the fields above.
    ''' </summary>
    Public ReadOnly ReleaseObjectToIUnknown As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
End Module
Partial Public NotInheritable Class ClsComFunctions
    ''' <summary>
    ''' Partial, so this shared field joins any other declaration of ClsComFunctions in the root
    ''' namespace; the classes below each add their release name or names the same way.
    ''' </summary>
    Public Shared ReadOnly pReleaseCOM As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
End Class
Partial Public NotInheritable Class clsGeneral
    Public Shared ReadOnly ReleaseObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
End Class
Partial Public NotInheritable Class ClsUtil
    Public Shared ReadOnly ReleaseObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
End Class
Partial Public NotInheritable Class ComHelper
    Public Shared ReadOnly ReleaseObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
End Class
Partial Public NotInheritable Class ComReleaser
    Public Shared ReadOnly ReleaseCOMObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
End Class
Partial Public NotInheritable Class ET_Utilities
    Public Shared ReadOnly ET_ReleaseComObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
End Class
Partial Public NotInheritable Class General
    Public Shared ReadOnly clearObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
End Class
Partial Public NotInheritable Class GeneralFunctions
    Public Shared ReadOnly ReleaseComObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
End Class
Partial Public NotInheritable Class GeneralTools
    Public Shared ReadOnly ReleaseObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
End Class
Partial Public NotInheritable Class GeoUtils
    Public Shared ReadOnly ReleaseObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
End Class
Partial Public NotInheritable Class InputCheck
    Public Shared ReadOnly releaseComObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
End Class
Partial Public NotInheritable Class M_Utility
    Public Shared ReadOnly DisposeInterface As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
End Class
Partial Public NotInheritable Class modCOM
    Public Shared ReadOnly ReleaseComObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
End Class
Partial Public NotInheritable Class modUtil
    Public Shared ReadOnly ReleaseObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
End Class
Partial Public NotInheritable Class SystemFunctions
    Public Shared ReadOnly SysCleaning As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
End Class
Partial Public NotInheritable Class ToolsModule
    Public Shared ReadOnly ET_ReleaseComObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
End Class
Partial Public NotInheritable Class TorvaRiaWolf
    Partial Public NotInheritable Class cESRIgp
        ''' <summary>
        ''' The field lives in the nested class, so callers write
        ''' TorvaRiaWolf.cESRIgp.ReleaseCOMObject(obj); the outer class adds no member here.
        ''' </summary>
        Public Shared ReadOnly ReleaseCOMObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
    End Class
End Class
Partial Public NotInheritable Class UtilAO
    Public Shared ReadOnly ReleaseCOM As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
End Class
Partial Public NotInheritable Class Utilities
    ''' <summary>
    ''' Utilities carries two names for the same release, and its nested FunctionsSystem carries a
    ''' third; all three behave identically.
    ''' </summary>
    Public Shared ReadOnly ReleaseComObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
    Public Shared ReadOnly ReleaseObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
    Partial Public NotInheritable Class FunctionsSystem
        Public Shared ReadOnly ReleaseComObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
    End Class
End Class
Partial Public NotInheritable Class WTools
    Public Shared ReadOnly ReleaseObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
End Class
Namespace RaldeLia
    Partial Public NotInheritable Class ET
        Public Shared ReadOnly ReleaseCOMObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
        Partial Public NotInheritable Class AppFRMW
            Public Shared ReadOnly FRMWRelComObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
        End Class
    End Class
    Partial Public NotInheritable Class modAO
        Public Shared ReadOnly ReleaseComObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
        ''' <summary>
        ''' The lower-case finalReleaseCOMObject differs from ReleaseComObject only in name; both
        ''' perform the same final release.
        ''' </summary>
        Public Shared ReadOnly finalReleaseCOMObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
    End Class
    Partial Public NotInheritable Class [Module]
        Partial Public NotInheritable Class [Module]
            ''' <summary>
            ''' The brackets let the keyword Module serve as a class name, here for both the outer
            ''' and the nested class.
            ''' </summary>
            Public Shared ReadOnly ReleaseCOMObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
        End Class
    End Class
    Partial Public NotInheritable Class Tools
        Partial Public NotInheritable Class Utilities
            ''' <summary>
            ''' Tools.Utilities inside RaldeLia is a separate type from the root-level Utilities
            ''' above, though both expose a release delegate.
            ''' </summary>
            Public Shared ReadOnly ReleaseObject As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
        End Class
    End Class
End Namespace

Namespace RaldeLia
    ' BuildTINWizard releases with ComReleaser(object), a name that DissolveEventsWizard's container
    ' ComReleaser takes in the namespace: this one lives in the wizard's own scope.
    Partial Class BuildTINWizard
        ''' <summary>
        ''' Private and Shared, so the field is visible only within BuildTINWizard; as a class
        ''' member it wins the name lookup over any type of the same name outside the class.
        ''' </summary>
        Private Shared ReadOnly ComReleaser As Action(Of Object) = AddressOf Global.RaldeLia.ComObjects.Release
    End Class
End Namespace
