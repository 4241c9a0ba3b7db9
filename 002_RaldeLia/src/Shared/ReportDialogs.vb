' The report dialogs the wizards show when they end: each is RaldeLia.WizardReport with its text box
' under the name the wizard uses (its own name, Box, where the wizard uses that).
Public Class aerrform : Inherits Global.RaldeLia.WizardReport
    ''' <summary>
    ''' VB runs this initializer after WizardReport's constructor, so the property holds whatever
    ''' Box is at that point. The property is ReadOnly and keeps that reference even if Box later
    ''' refers to another control.
    ''' </summary>
    Public ReadOnly Property TextBox1 As TextBox = Box
End Class
Public Class CheckResult : Inherits Global.RaldeLia.WizardReport
    ''' <summary>
    ''' Another name for the single box: text set through lblDesc is exactly the text of Box.
    ''' </summary>
    Public ReadOnly Property lblDesc As TextBox = Box
End Class
Public Class CreateCenterlinesResults : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property resultsLabel As TextBox = Box
End Class
Public Class dbfrmStat : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property labMessage As TextBox = Box
End Class
Public Class EndDlg : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property lblMessage As TextBox = Box
End Class
Public Class ErrorText : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property txtMessage As TextBox = Box
End Class
Public Class ET_InfoResults : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property labInfo As TextBox = Box
End Class
Public Class ETErrorHandler : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property lblError As TextBox = Box
End Class
''' <summary>
''' Adds nothing to WizardReport, so its text is reached only through Box.
''' </summary>
Public Class ETGWResultForm : Inherits Global.RaldeLia.WizardReport : End Class
Public Class ETReport : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property tbResults As TextBox = Box
End Class
Public Class ExportResultForm : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property lblResult As TextBox = Box
End Class
Public Class FEasyTrace : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property dlgmsg As TextBox = Box
End Class
Public Class finalp : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property labDescription As TextBox = Box
End Class
Public Class FinalReport : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property LabelResume As TextBox = Box
End Class
Public Class FinishDisplay : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property txt1 As TextBox = Box
End Class
Public Class Form_Report : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property txtSummary As TextBox = Box
End Class
Public Class FormGeneralFR : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property lisInfo As TextBox = Box
End Class
Public Class FormShowResults : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property txtResult As TextBox = Box
End Class
Public Class fResults : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property ResultsText As TextBox = Box
End Class
''' <summary>
''' Gives no extra name for the box; callers of frm_Help reach the text through the inherited Box.
''' </summary>
Public Class frm_Help : Inherits Global.RaldeLia.WizardReport
End Class
Public Class frmEndResult : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property l1 As TextBox = Box
End Class
Public Class FrmError : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property lblTitle As TextBox = Box
End Class
Public Class frmIconView : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property Label2 As TextBox = Box
End Class
''' <summary>
''' A plain WizardReport under another type name. A type test for frmInfo sees a distinct class,
''' though all its behaviour is the base's.
''' </summary>
Public Class frmInfo : Inherits Global.RaldeLia.WizardReport
End Class
Public Class frmInfoGW : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property gbListaErrores As TextBox = Box
End Class
Public Class frmLogDialog : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property Label2 As TextBox = Box
End Class
Public Class frmMessage : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property txtMessage As TextBox = Box
End Class
Public Class frmMessages : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property Label3 As TextBox = Box
End Class
Public Class frmOuterProgress : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property labAction As TextBox = Box
End Class
Public Class GP_Result : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property lblResult As TextBox = Box
End Class
Public Class frmReport : Inherits Global.RaldeLia.WizardReport
    ''' <summary>
    ''' Label1 and txtReport are the same control. Setting Label1.Text to "A" and then
    ''' txtReport.Text to "B" leaves only "B" shown, so the two can never hold separate texts.
    ''' </summary>
    Public ReadOnly Property Label1 As TextBox = Box
    Public ReadOnly Property txtReport As TextBox = Box
End Class
''' <summary>
''' Has the same shape as TorvaRiaWolf.frmResult below but is a separate type. All three of its
''' names point to Box.
''' </summary>
Public Class frmResult : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property labComp1 As TextBox = Box
    Public ReadOnly Property labResult As TextBox = Box
    ''' <summary>
    ''' The third name for the same Box. frmMessage and ErrorText also expose a txtMessage, each
    ''' bound to its own instance's box.
    ''' </summary>
    Public ReadOnly Property txtMessage As TextBox = Box
End Class
Public Class frmResultDisplayWithSpacer : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property lblExpln As TextBox = Box
End Class
Public Class frmResults : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property lblResults As TextBox = Box
    ''' <summary>
    ''' lblResults and txtResults return one control, so whichever is written last decides the text
    ''' shown.
    ''' </summary>
    Public ReadOnly Property txtResults As TextBox = Box
End Class
Public Class frmResultsWrapper : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property labMsg As TextBox = Box
End Class
Public Class frmShowLabel : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property lblMessage As TextBox = Box
End Class
Public Class frmShowLog : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property txtLog As TextBox = Box
End Class
''' <summary>
''' Adds nothing to WizardReport, so its text is reached only through the inherited Box.
''' </summary>
Public Class FrmStats : Inherits Global.RaldeLia.WizardReport : End Class
Public Class frmTable : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property labTitle As TextBox = Box
End Class
Public Class LinearReport : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property txtReport As TextBox = Box
End Class
Public Class M_Report : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property labStatus As TextBox = Box
End Class
Public Class MessageForm3 : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property labDescription As TextBox = Box
End Class
Public Class messageSelected : Inherits Global.RaldeLia.WizardReport : End Class
Public Class MetadataResults : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property labResult As TextBox = Box
End Class
Public Class MsgForm : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property rtbMessage As TextBox = Box
End Class
Public Class OneTextBox : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property txtLogs As TextBox = Box
End Class
Public Class progress_dialog2 : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property labProcess As TextBox = Box
End Class
Public Class ProgressDialog2 : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property ResultText As TextBox = Box
    ''' <summary>
    ''' ResultText and labAction are one control. A progress message set through labAction replaces
    ''' any result text shown through ResultText.
    ''' </summary>
    Public ReadOnly Property labAction As TextBox = Box
End Class
Public Class ReportDialog : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property RichTextBox1 As TextBox = Box
End Class
Public Class ReportForm : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property txtReturnMessage As TextBox = Box
End Class
''' <summary>
''' Has no box name of its own; callers use the inherited Box.
''' </summary>
Public Class ResForm : Inherits Global.RaldeLia.WizardReport
End Class
Public Class resulterrordlg : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property textresult As TextBox = Box
End Class
''' <summary>
''' Four names, one control: labIntro, labResult, lblOutLayer and rtb each return the same Box, so
''' whichever is written last sets the text of all four. Declared outside any namespace, this type
''' is distinct from RaldeLia.ResultForm and RaldeLia.Tools.ResultForm below.
''' </summary>
Public Class ResultForm : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property labIntro As TextBox = Box
    Public ReadOnly Property labResult As TextBox = Box
    Public ReadOnly Property lblOutLayer As TextBox = Box
    Public ReadOnly Property rtb As TextBox = Box
End Class
Public Class ResultFrm : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property analResult As TextBox = Box
End Class
Public Class ResultMessageForm : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property labMessage As TextBox = Box
End Class
Public Class ResultOK : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property labResult As TextBox = Box
End Class
Public Class ResultsForm : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property txtResult As TextBox = Box
End Class
Public Class ShowFeedBack : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property txtFeedback As TextBox = Box
End Class
Public Class ShowText : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property txtShowText As TextBox = Box
End Class
Public Class SplitResults : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property tbCont As TextBox = Box
End Class
Public Class success : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property labeSuccess As TextBox = Box
End Class
Public Class t_FeedBack : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property lblOptionReturnsMessage As TextBox = Box
End Class
Public Class TransposeLineSegmentsProgress : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property lblMessage As TextBox = Box
End Class
Public Class TResult : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property lblResult As TextBox = Box
End Class
Public Class utlText : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property txtInfo As TextBox = Box
End Class
Public Class VectorR : Inherits Global.RaldeLia.WizardReport
    ''' <summary>
    ''' The field initializer runs before the body of Sub New, so olb already exists when the
    ''' constructor adds it.
    ''' </summary>
    Public ReadOnly olb As New ListBox With {.Dock = DockStyle.Fill}
    Public Sub New()
        ' Controls.Add places the list at the back of the z-order, behind the controls
        ' WizardReport already holds.
        Controls.Add(olb)
        ' Moves the list to the top of the z-order, so the filled list is drawn above the
        ' inherited controls instead of being covered by them.
        olb.BringToFront()
    End Sub
End Class
Public Class WaIniPrevisual : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property TextBox1 As TextBox = Box
End Class
Public Class WGTELogFR : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property txtMessages As TextBox = Box
End Class
Public Class WGTEMsg : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property txtmsg As TextBox = Box
End Class
''' <summary>
''' Code inside namespace RaldeLia that names Window1 gets RaldeLia.Window1 below, because the
''' enclosing namespace is searched before the root one. This type is reached from outside RaldeLia,
''' or as Global.Window1.
''' </summary>
Public Class Window1 : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property txtGetFileContents As TextBox = Box
End Class
Public Class wizardST3 : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property labFinished As TextBox = Box
End Class
Public Class wNotification : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property txtInfo As TextBox = Box
End Class
Public Class WzResult : Inherits Global.RaldeLia.WizardReport
    Public ReadOnly Property labDescription As TextBox = Box
End Class
Partial Public NotInheritable Class Commons
    Public Class ShowMessages : Inherits Global.RaldeLia.WizardReport
        Public ReadOnly Property labErrorDetected As TextBox = Box
    End Class
End Class
Partial Public NotInheritable Class TorvaRiaWolf
    ''' <summary>
    ''' A nested type, separate from the root frmResult. Both give three names to Box, so text
    ''' written through labComp1 also shows through labResult and txtMessage.
    ''' </summary>
    Public Class frmResult : Inherits Global.RaldeLia.WizardReport
        Public ReadOnly Property labComp1 As TextBox = Box
        Public ReadOnly Property labResult As TextBox = Box
        Public ReadOnly Property txtMessage As TextBox = Box
    End Class
End Class
Partial Public NotInheritable Class Utilities
    ''' <summary>
    ''' This part joins the Utilities part that carries AppCATID, so the type is named
    ''' Utilities.ErrorTraze.
    ''' </summary>
    Public Class ErrorTraze : Inherits Global.RaldeLia.WizardReport
        Public ReadOnly Property lblResult As TextBox = Box
    End Class
End Class
Partial Public NotInheritable Class Wizard20100Forms
    Public Class dlgReport : Inherits Global.RaldeLia.WizardReport
        Public ReadOnly Property rtfReport As TextBox = Box
    End Class
End Class
Namespace RaldeLia
    Public Class FSummary : Inherits Global.RaldeLia.WizardReport
    End Class
    Public Class GPinfo : Inherits Global.RaldeLia.WizardReport
        Public ReadOnly Property txtInfo As TextBox = Box
    End Class
    ''' <summary>
    ''' Inside RaldeLia a bare ResultForm resolves to this type, not the root one or
    ''' Tools.ResultForm. The three share the same four box names but are distinct types, so a value
    ''' of one cannot be cast to another.
    ''' </summary>
    Public Class ResultForm : Inherits Global.RaldeLia.WizardReport
        Public ReadOnly Property labIntro As TextBox = Box
        Public ReadOnly Property labResult As TextBox = Box
        Public ReadOnly Property lblOutLayer As TextBox = Box
        Public ReadOnly Property rtb As TextBox = Box
    End Class
    Public Class Window1 : Inherits Global.RaldeLia.WizardReport
        Public ReadOnly Property txtGetFileContents As TextBox = Box
    End Class
    Partial Public NotInheritable Class ET
        ''' <summary>
        ''' Nested in ET, whose other parts carry the path delegates and AppFRMW, so this type is
        ''' named ET.frmReporter.
        ''' </summary>
        Public Class frmReporter : Inherits Global.RaldeLia.WizardReport
            Public ReadOnly Property gdReporter As TextBox = Box
        End Class
    End Class
    Partial Public NotInheritable Class Tools
        ''' <summary>
        ''' Reached as Tools.ResultForm. From inside Tools the bare name picks this one over
        ''' RaldeLia.ResultForm.
        ''' </summary>
        Public Class ResultForm : Inherits Global.RaldeLia.WizardReport
            Public ReadOnly Property labIntro As TextBox = Box
            Public ReadOnly Property labResult As TextBox = Box
            Public ReadOnly Property lblOutLayer As TextBox = Box
            Public ReadOnly Property rtb As TextBox = Box
        End Class
    End Class
End Namespace
Namespace VelriVan
    ''' <summary>
    ''' VelriVan is separate from RaldeLia, so the base class is written with Global.RaldeLia to
    ''' resolve from the root.
    ''' </summary>
    Public Class LORBEVANResult : Inherits Global.RaldeLia.WizardReport
        Public ReadOnly Property txtResult As TextBox = Box
    End Class
    ''' <summary>
    ''' Label2 here is the Box of a Results form. frmIconView and frmLogDialog also call their box
    ''' Label2, each referring to its own instance's box.
    ''' </summary>
    Public Class Results : Inherits Global.RaldeLia.WizardReport
        Public ReadOnly Property Label2 As TextBox = Box
    End Class
End Namespace
