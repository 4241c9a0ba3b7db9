' The names under which the wizards open their help, each a delegate to the one help opener
' (RaldeLia.ETGWAppSc.NewHelp).
Partial Public Module HelpOpeners
    ''' <summary>
    ''' Both arguments arrive as Object, so NewHelp's parameters are filled by run-time conversion:
    ''' hWnd becomes an Integer and topic a String. A caller passing Me.Handle.ToInt32 and "" ends
    ''' up in NewHelp exactly as a direct call would. A value that has no conversion to Integer
    ''' fails with InvalidCastException when the delegate is invoked, not when the caller is
    ''' compiled.
    ''' </summary>
    Public ReadOnly AccessingETReference As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    ''' <summary>
    ''' As a ReadOnly module field, the delegate is built once, when the module is first used, and
    ''' cannot be replaced afterwards. A caller writes ApplicationHelp(hWnd, topic), and Visual
    ''' Basic turns that into Invoke on this field.
    ''' </summary>
    Public ReadOnly ApplicationHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    ''' <summary>
    ''' Nothing is checked on the way through. An empty topic reaches NewHelp unchanged and opens
    ''' the help file at its start, and a Nothing topic converts to a Nothing String.
    ''' </summary>
    Public ReadOnly EF_ShowHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public ReadOnly ET_Help As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    ''' <summary>
    ''' NewHelp always looks for VelriVan.chm in the help folder under the application's directory.
    ''' So every name in this file opens that one file, and only the topic string, handed on as
    ''' ShowHelp's third argument, differs between calls.
    ''' </summary>
    Public ReadOnly ET_HTMLHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public ReadOnly ETAboutGeoWizard10 As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public ReadOnly ETGLLaunchHtmlHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public ReadOnly ETHtmlHelp10 As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    ''' <summary>
    ''' NewHelp turns hWnd back into a control with Control.FromHandle. A handle of a window that no
    ''' WinForms control owns yields Nothing there, so the help is then opened without a WinForms
    ''' owner.
    ''' </summary>
    Public ReadOnly Handles_h_et_win32api_showtopic As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public ReadOnly Help_Open As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public ReadOnly HTMLHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public ReadOnly LaunchHelpForTopic As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public ReadOnly LoadHTMLHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public ReadOnly LORBEVANShowHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public ReadOnly OfflineHelpBtn As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public ReadOnly OpenHelpTopic As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public ReadOnly OpenHtmlHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    ''' <summary>
    ''' Visual Basic names are case-insensitive. A caller writing openNewHelp or OpenNewHelp reaches
    ''' this same field, and a second module field differing only in case would not compile.
    ''' </summary>
    Public ReadOnly openNewHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public ReadOnly QuickKeyHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public ReadOnly ReplyHtmlHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public ReadOnly ShowETGHelpWindow As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    ''' <summary>
    ''' Module members are visible unqualified across the project, so a bare ShowHelp(hWnd, topic)
    ''' in a form reaches this field. The exception is when a member of the caller's own type, or of
    ''' an enclosing type, has the same name; the nearer one wins.
    ''' </summary>
    Public ReadOnly ShowHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public ReadOnly ShowHelpByTopic As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public ReadOnly ShowHelpTopic As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public ReadOnly ShowHTMLHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public ReadOnly ShowHTMLHelpTopic As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public ReadOnly ShowTopic As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public ReadOnly ShowWindow As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public ReadOnly ShowWizardHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public ReadOnly VelriVanHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public ReadOnly WinHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    ''' <summary>
    ''' The order of these fields carries no meaning: all of them forward identically, so a caller
    ''' can move from one name to another without any change in behaviour.
    ''' </summary>
    Public ReadOnly WzHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
End Module
Partial Public NotInheritable Class ClsHelp
    ''' <summary>
    ''' Class-level openers are Shared, so callers reach them through the type name, as
    ''' ClsHelp.ShowHelp(hWnd, topic), without an instance.
    ''' </summary>
    Public Shared ReadOnly ShowHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
End Class
Partial Public NotInheritable Class clsMarshal
    Public Shared ReadOnly HelpShow As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
End Class
Partial Public NotInheritable Class clsWinAPI
    ''' <summary>
    ''' Despite sitting in a class named after a Win32 wrapper, ShowChm calls no API itself;
    ''' everything goes through NewHelp and WinForms' Help.ShowHelp.
    ''' </summary>
    Public Shared ReadOnly ShowChm As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
End Class
Partial Public NotInheritable Class esriTools
    Partial Public NotInheritable Class ETHtmlHelp
        ''' <summary>
        ''' Reached as esriTools.ETHtmlHelp.Showhelp. The lower-case h makes no difference, because
        ''' names match regardless of case.
        ''' </summary>
        Public Shared ReadOnly Showhelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    End Class
End Class
Partial Public NotInheritable Class ET_Win32
    ''' <summary>
    ''' This shares the name WinHelp with the module field above. Inside ET_Win32 an unqualified
    ''' WinHelp binds to this Shared field first; elsewhere ET_Win32.WinHelp selects it explicitly.
    ''' Both reach the same opener either way.
    ''' </summary>
    Public Shared ReadOnly WinHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
End Class
Partial Public NotInheritable Class ETHelper
    Public Shared ReadOnly OpenHelpIndex As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
End Class
Partial Public NotInheritable Class HelpFunctions
    ''' <summary>
    ''' Three names on one class all forward to the same call, so HlpShow, ShowHelp and
    ''' ShowHelpTopic behave identically for any pair of arguments.
    ''' </summary>
    Public Shared ReadOnly HlpShow As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public Shared ReadOnly ShowHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public Shared ReadOnly ShowHelpTopic As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
End Class
Partial Public NotInheritable Class HelpHelper
    Public Shared ReadOnly ShowHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
End Class
Partial Public NotInheritable Class HelpModule
    Public Shared ReadOnly ET_ShowHTMLHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
End Class
Partial Public NotInheritable Class HelpTools
    Public Shared ReadOnly ShowHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
End Class
Partial Public NotInheritable Class HelpUtil
    Public Shared ReadOnly ShowHTMLHelpByTopic As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
End Class
Partial Public NotInheritable Class HelpUtils
    Public Shared ReadOnly ShowHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
End Class
Partial Public NotInheritable Class HTML
    Public Shared ReadOnly showHTMLHelpFile As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
End Class
Partial Public NotInheritable Class modEts_General
    Public Shared ReadOnly ShowETHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
End Class
Partial Public NotInheritable Class modFunctionsWizards
    Public Shared ReadOnly ShowHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
End Class
Partial Public NotInheritable Class ModGeneral
    Public Shared ReadOnly showWebHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
End Class
Partial Public NotInheritable Class modHelp
    Public Shared ReadOnly OpenHelpTopic As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public Shared ReadOnly ShowContextHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public Shared ReadOnly ShowHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public Shared ReadOnly ShowHelpTopic As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
End Class
Partial Public NotInheritable Class modHtmlHelp
    Public Shared ReadOnly ShowHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
End Class
Partial Public NotInheritable Class modUtil
    ''' <summary>
    ''' modUtil is declared Partial here and again beside the key filters, both at the root
    ''' namespace. The two parts therefore make one class holding both ShowHelp and IsInvalidKey.
    ''' </summary>
    Public Shared ReadOnly ShowHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
End Class
Partial Public NotInheritable Class modUtilities
    Public Shared ReadOnly HtmlHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    Public Shared ReadOnly ShowChmHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
End Class
Partial Public NotInheritable Class TorvaRiaWolf
    Partial Public NotInheritable Class WolfHelp
        ''' <summary>
        ''' TorvaRiaWolf also gains WolfFunc in the key filter file. As partial declarations in the
        ''' same namespace, both nested classes belong to the one TorvaRiaWolf.
        ''' </summary>
        Public Shared ReadOnly showHelpFile As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    End Class
End Class
Partial Public NotInheritable Class Utilities
    Partial Public NotInheritable Class HelpFunctions
        ''' <summary>
        ''' This nested Utilities.HelpFunctions is a different class from the top-level
        ''' HelpFunctions above. Code inside Utilities that names HelpFunctions gets this nested
        ''' one.
        ''' </summary>
        Public Shared ReadOnly ShowHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    End Class
End Class
Partial Public NotInheritable Class w32
    Public Shared ReadOnly ShowHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
End Class
Partial Public NotInheritable Class WHelp
    Public Shared ReadOnly ShowHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
End Class
Namespace RaldeLia
    Partial Public NotInheritable Class ET
        Partial Public NotInheritable Class AppFRMW
            ''' <summary>
            ''' The Global. prefix starts the lookup at the root namespace. As a result, nested
            ''' names declared inside RaldeLia, such as Tools.Help or ET, cannot capture the
            ''' reference to ETGWAppSc.
            ''' </summary>
            Public Shared ReadOnly FRMWStartAssistant As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
        End Class
    End Class
    Partial Public NotInheritable Class modErrorHandler
        Public Shared ReadOnly ShowHTMLHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    End Class
    Partial Public NotInheritable Class modUtilidadesGenerales
        Public Shared ReadOnly msHTMLHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    End Class
    Partial Public NotInheritable Class modWindows
        Public Shared ReadOnly showHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    End Class
    Partial Public NotInheritable Class Tools
        Partial Public NotInheritable Class Help
            ''' <summary>
            ''' Inside RaldeLia.Tools, the name Help binds to this nested class ahead of
            ''' System.Windows.Forms.Help. So Help.ShowHelp(hWnd, topic) written there invokes this
            ''' delegate field.
            ''' </summary>
            Public Shared ReadOnly ShowHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
        End Class
    End Class
End Namespace
Namespace VelriVan
    Partial Public NotInheritable Class UIUtil
        ''' <summary>
        ''' This is the same forwarder for code in the VelriVan namespace, reached as
        ''' UIUtil.ShowHelp.
        ''' </summary>
        Public Shared ReadOnly ShowHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
    End Class
End Namespace

Namespace RaldeLia
    ' PolylinesToPolygonsWizard opens its help as Help.ShowHelp(hWnd, topic), the name of a WinForms class.
    Partial Class PolylinesToPolygonsWizard
        ''' <summary>
        ''' Private and nested, this class is visible only inside PolylinesToPolygonsWizard. There
        ''' it shadows the imported WinForms Help class, so the wizard's Help.ShowHelp(hWnd, topic)
        ''' reaches NewHelp instead of WinForms' ShowHelp overloads. NewHelp itself names
        ''' System.Windows.Forms.Help in full and is unaffected.
        ''' </summary>
        Private NotInheritable Class Help
            ''' <summary>
            ''' ShowHelp is a field, not a method, so the call syntax Help.ShowHelp(a, b) works only
            ''' through Visual Basic's implicit delegate Invoke. Other ShowHelp overload shapes are
            ''' not available through this name.
            ''' </summary>
            Public Shared ReadOnly ShowHelp As Action(Of Object, Object) = Sub(hWnd, topic) Global.RaldeLia.ETGWAppSc.NewHelp(hWnd, topic)
        End Class
    End Class
End Namespace
