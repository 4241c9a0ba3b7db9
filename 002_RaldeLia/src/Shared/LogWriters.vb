' The names under which the wizards write to the log, each a delegate to the one log writer
' (RaldeLia.ETGWLog.WriteToLog) whose file the log viewer shows.
Partial Public Module LogWriters
    ''' <summary>
    ''' Calling a field such as AddInfoMessage(text, title, stamp) runs its lambda. The lambda hands
    ''' the three values unchanged, as Object, to ETGWLog.WriteToLog and returns its Boolean.
    ''' Nothing is checked or converted here, so any conversion or failure caused by an odd value
    ''' happens inside WriteToLog. These are ReadOnly module fields: each is set when the module's
    ''' type initializes and cannot be pointed elsewhere afterwards.
    ''' </summary>
    Public ReadOnly AddInfoMessage As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    ''' <summary>
    ''' All the three-argument fields share the type Func(Of Object, Object, Object, Boolean). Any
    ''' of them can therefore be stored in, or passed to, a variable or parameter of that type in
    ''' place of another.
    ''' </summary>
    Public ReadOnly AddLogEntry As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    Public ReadOnly addMessageToArray As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    ''' <summary>
    ''' Overloads are chosen by argument count, so with two arguments the first one is the title,
    ''' not the text. AddMessageToLogFile("Step 2", True) writes an empty text under the title "Step
    ''' 2" with stamp True.
    ''' </summary>
    Public Function AddMessageToLogFile(ByVal title As Object, ByVal stamp As Object) As Boolean
        Return Global.RaldeLia.ETGWLog.WriteToLog("", title, stamp)
    End Function
    ''' <summary>
    ''' With three arguments this overload forwards them as given. Unlike the delegate fields around
    ''' it, this is a real method, which is what lets the name carry two overloads.
    ''' </summary>
    Public Function AddMessageToLogFile(ByVal text As Object, ByVal title As Object, ByVal stamp As Object) As Boolean
        Return Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    End Function
    Public ReadOnly addTextToTraceFile As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    Public ReadOnly AddToLog As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    Public ReadOnly AppendFile As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    Public ReadOnly DoWriteString As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    Public ReadOnly ET_WriteToStatusWindow As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    Public ReadOnly ETLogFileWrite As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    Public ReadOnly ETUserLogApp10 As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    Public ReadOnly fWriteLog As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    ''' <summary>
    ''' HideInputDialog hides nothing; like its neighbours, it only forwards text, title and stamp
    ''' to WriteToLog.
    ''' </summary>
    Public ReadOnly HideInputDialog As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    Public ReadOnly InsertLog As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    Public ReadOnly LogFileAddContent As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    ''' <summary>
    ''' MsgError takes only the text, and the title and stamp are fixed. MsgError("failed") is the
    ''' same call as WriteToLog("failed", "", True).
    ''' </summary>
    Public ReadOnly MsgError As Func(Of Object, Boolean) = Function(text) Global.RaldeLia.ETGWLog.WriteToLog(text, "", True)
    Public ReadOnly MsgValue As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    Public ReadOnly pWriteLog As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    Public ReadOnly sAddToLogfile As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    Public ReadOnly setText As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    Public ReadOnly settextevents As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    Public ReadOnly ShowMessage As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    ''' <summary>
    ''' ShowMessageBox and ShowMsgBox open no dialog; both only write to the log through the same
    ''' writer.
    ''' </summary>
    Public ReadOnly ShowMessageBox As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    Public ReadOnly ShowMsgBox As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    Public ReadOnly UpdateLogFile As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    Public ReadOnly UpdateLogInTextFile As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    ''' <summary>
    ''' UpdateMessages takes text and title, and the stamp is always True. UpdateMessages("done",
    ''' "Dissolve") becomes WriteToLog("done", "Dissolve", True).
    ''' </summary>
    Public ReadOnly UpdateMessages As Func(Of Object, Object, Boolean) = Function(text, title) Global.RaldeLia.ETGWLog.WriteToLog(text, title, True)
    Public ReadOnly UpdateStatus As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    ''' <summary>
    ''' UpdateWithError has the same shape as UpdateMessages, so its caller cannot turn the stamp
    ''' off.
    ''' </summary>
    Public ReadOnly UpdateWithError As Func(Of Object, Object, Boolean) = Function(text, title) Global.RaldeLia.ETGWLog.WriteToLog(text, title, True)
    Public ReadOnly VisLogEvents As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    Public ReadOnly WriteETGToolboxMessage As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    Public ReadOnly WriteinInfoTextbox As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    Public ReadOnly WriteLogFile As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    Public ReadOnly WriteLogLine As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    Public ReadOnly WriteString As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    ''' <summary>
    ''' As a module member, WriteText can be called unqualified from code that sees the module.
    ''' WMessages.WriteText below is a separate field that needs its class name.
    ''' </summary>
    Public ReadOnly WriteText As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
End Module
Partial Public NotInheritable Class AddinLogger
    ''' <summary>
    ''' Each class below is Partial and NotInheritable. Partial lets every declaration of the same
    ''' class name in the same namespace merge into one class, and NotInheritable keeps that class
    ''' from being derived from.
    ''' </summary>
    Public Shared ReadOnly LogMessage As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
End Class
Partial Public NotInheritable Class ClsLog
    Public Shared ReadOnly SaveLog As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
End Class
Partial Public NotInheritable Class clsLog
    ''' <summary>
    ''' Visual Basic names are case-insensitive, so ClsLog and clsLog are one class. Their two
    ''' partial declarations merge, giving that class both SaveLog and WriteLog.
    ''' </summary>
    Public Shared ReadOnly WriteLog As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
End Class
Partial Public NotInheritable Class CT_Win32
    Public Shared ReadOnly AddTextToRichBoxReport As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
End Class
Partial Public NotInheritable Class ETLog
    Public Shared ReadOnly manageLog As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
End Class
Partial Public NotInheritable Class GP_arcmap
    Public Shared ReadOnly ET_addMessageToCatalog As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
End Class
Partial Public NotInheritable Class LogFunctions
    ''' <summary>
    ''' LogFunctions.WriteLog, LogUtils.WriteLog and clsLog.WriteLog are separate fields in separate
    ''' classes, so a call must name its class to pick one.
    ''' </summary>
    Public Shared ReadOnly WriteLog As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
End Class
Partial Public NotInheritable Class Logs
    Public Shared ReadOnly LogCreate As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
End Class
Partial Public NotInheritable Class LogTools
    Public Shared ReadOnly WriteLogEntry As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
End Class
Partial Public NotInheritable Class LogUtils
    Public Shared ReadOnly WriteLog As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
End Class
Partial Public NotInheritable Class LogWriter
    Public Shared ReadOnly WriteEntry As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
End Class
Partial Public NotInheritable Class modLog
    ''' <summary>
    ''' This field has the same name as the method it forwards to. The Global.RaldeLia.ETGWLog path
    ''' in the lambda makes the call reach the log writer; inside modLog, an unqualified WriteToLog
    ''' would resolve to this field itself.
    ''' </summary>
    Public Shared ReadOnly WriteToLog As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
End Class
Partial Public NotInheritable Class ProtocolModule
    Public Shared ReadOnly ET_WriteProtocol As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
End Class
Partial Public NotInheritable Class StatusFunctions
    Public Shared ReadOnly ShowStatusMessage As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
End Class
Partial Public NotInheritable Class TorvaRiaWolf
    Partial Public NotInheritable Class cTorvaRiaWolf
        ''' <summary>
        ''' These fields are reached through the nested class, as
        ''' TorvaRiaWolf.cTorvaRiaWolf.writeDQReportLine. Both write report lines only to the shared
        ''' log.
        ''' </summary>
        Public Shared ReadOnly writeDQReportLine As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
        Public Shared ReadOnly writELineReportLine As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    End Class
End Class
Partial Public NotInheritable Class UIUtil
    Public Shared ReadOnly LogOperation As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
End Class
Partial Public NotInheritable Class Utilities
    Partial Public NotInheritable Class ReportFunctions
        Public Shared ReadOnly RepVarForm As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    End Class
End Class
Partial Public NotInheritable Class WMessages
    ''' <summary>
    ''' WMessages.WriteText is reached with its class name, unlike the module's WriteText, even
    ''' though both forward identically.
    ''' </summary>
    Public Shared ReadOnly WriteText As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
End Class
Namespace RaldeLia
    Partial Public NotInheritable Class ET
        ''' <summary>
        ''' Inside namespace RaldeLia this class is RaldeLia.ET, the same partial class that holds
        ''' LogFile further down. ET therefore carries both SetStringToRegedit and the nested
        ''' LogFile. SetStringToRegedit itself writes only to the log, not to the registry.
        ''' </summary>
        Public Shared ReadOnly SetStringToRegedit As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    End Class
    Partial Public NotInheritable Class modGeneralFunctions
        ''' <summary>
        ''' Mind the order: the second argument is the stamp, not a title, and the title is always
        ''' "". SetDialogsToInvisible("x", False) logs "x" with stamp False and changes no dialog.
        ''' </summary>
        Public Shared ReadOnly SetDialogsToInvisible As Func(Of Object, Object, Boolean) = Function(text, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, "", stamp)
    End Class
    Partial Public NotInheritable Class modtrace
        Public Shared ReadOnly Trace As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    End Class
    Partial Public NotInheritable Class [Module]
        Partial Public NotInheritable Class [Module]
            ''' <summary>
            ''' The brackets escape the keyword Module. This declares a class named Module nested in
            ''' a class of the same name, called as RaldeLia.[Module].[Module].WriteRTlogFile.
            ''' </summary>
            Public Shared ReadOnly WriteRTlogFile As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
        End Class
    End Class
    Partial Public NotInheritable Class Tools
        Partial Public NotInheritable Class AppRegistry
            ''' <summary>
            ''' Despite the name AppRegistry.SaveValue, this only writes text, title and stamp to
            ''' the log.
            ''' </summary>
            Public Shared ReadOnly SaveValue As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
        End Class
    End Class
End Namespace
Namespace VelriVan
    Partial Public NotInheritable Class BaseUtil
        ''' <summary>
        ''' This class is in namespace VelriVan, outside RaldeLia. It still reaches the same log
        ''' writer because the lambda names it from the Global root.
        ''' </summary>
        Public Shared ReadOnly MyCreateFileLogGeoWizards As Func(Of Object, Object, Object, Boolean) = Function(text, title, stamp) Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
    End Class
End Namespace

Namespace RaldeLia
    ' AggregatePolygonsWizard writes its log as ET.LogFile: a line of text and title, and the end of
    ' the command with its status.
    Partial Public NotInheritable Class ET
        Partial Public NotInheritable Class LogFile
            ''' <summary>
            ''' Unlike the delegate fields, the stamp here is a Boolean with default True. A
            ''' two-argument call such as WriteLog_Separator_Line(text, title) therefore stamps the
            ''' line.
            ''' </summary>
            Public Shared Function WriteLog_Separator_Line(ByVal text As Object, ByVal title As Object, Optional ByVal stamp As Boolean = True) As Boolean
                Return Global.RaldeLia.ETGWLog.WriteToLog(text, title, stamp)
            End Function

            ''' <summary>
            ''' The status goes through CStr before writing, so a numeric status 0 is logged as the
            ''' text "0", under title "" with stamp False. CStr(Nothing) gives "". A status object
            ''' with no conversion to String throws InvalidCastException before anything is written.
            ''' </summary>
            Public Shared Function WriteLog_EndCommand(ByVal status As Object) As Boolean
                Return Global.RaldeLia.ETGWLog.WriteToLog(CStr(status), "", False)
            End Function
        End Class
    End Class
End Namespace
