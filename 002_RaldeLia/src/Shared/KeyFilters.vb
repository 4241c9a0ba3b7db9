' The names of the wizards' numeric key filters, each a delegate to RaldeLia.KeyFilter.Reject (True drops
' the key). The third argument, where given, allows a leading minus sign.
Partial Public Module KeyFilters
    ''' <summary>
    ''' CBool(negative) becomes Reject's allowNegative, and wholeNumbers keeps its False default, so
    ''' one decimal separator is always allowed. Example: on an empty box, AllowOnlyNumber(box,
    ''' "-"c, True) sees caret 0 and rest "", and returns False (typed); with False as the third
    ''' argument it returns True (dropped).
    ''' </summary>
    Public ReadOnly AllowOnlyNumber As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    ''' <summary>
    ''' The delegate type has three parameters, so callers must pass the third. Nothing converts to
    ''' False and the string "True" to True. A value CBool cannot convert throws
    ''' InvalidCastException before Reject runs.
    ''' </summary>
    Public ReadOnly AllowOnlyNumeric As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    ''' <summary>
    ''' The key may be a Char, such as e.KeyChar, or a number. A number goes through ChrW as a
    ''' character code, not as a Keys value, so 46 is read as "."
    ''' </summary>
    Public ReadOnly AllowOnlyNumericInput As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    ''' <summary>
    ''' Example: the box holds "12.5" with the caret at the end. Pressing "." leaves rest "12.5",
    ''' which contains ".", so the result is True and the key is dropped. With all of "12.5"
    ''' selected, rest is "", the result is False, and the "." replaces the selection.
    ''' </summary>
    Public ReadOnly AppendNumberValueToTextBox As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly Asc190 As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly CheckKeyPress As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly checknumbers As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    ''' <summary>
    ''' In a culture whose decimal separator is ",", both "." and "," are accepted, but only one of
    ''' either per box. With "3,5" in the box, a "." is dropped because rest already contains ",".
    ''' </summary>
    Public ReadOnly CheckNumericKey As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly CheckTextKeyPress As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    ''' <summary>
    ''' A minus needs the caret at 0 and no "-" left outside the selection. Pressing "-" before "7"
    ''' gives "-7"; a second "-", or a "-" after digits, is dropped. With "-5" and the "-" selected,
    ''' rest is "5" and a new "-" passes.
    ''' </summary>
    Public ReadOnly EnhanceTextboxDoubleKeypress As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly ET_AllowOnlyNumbers As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    ''' <summary>
    ''' Every other character returns True, including letters, "+", "e" and space. So exponent forms
    ''' and thousands separators cannot be typed into these boxes.
    ''' </summary>
    Public ReadOnly ET_CheckUserString As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly ETranslateKeyPressNumericOnly As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly fDefaultNumeric As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly GeneralValidateNumericTextKeyPress As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    ''' <summary>
    ''' Without a third argument, allowNegative and wholeNumbers stay False. "-" is always dropped
    ''' here, and one decimal separator still passes.
    ''' </summary>
    Public ReadOnly HandleKeyforDecimalTextBox As Func(Of Object, Object, Boolean) = Function(box, key) Global.RaldeLia.KeyFilter.Reject(box, key)
    Public ReadOnly HandleKeyForDoubleTextBox As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    ''' <summary>
    ''' Like every name in this file, isNotNumeric returns True when the key is to be dropped. The
    ''' same polarity holds for isNumber below, so callers assign the result to e.Handled as it is.
    ''' </summary>
    Public ReadOnly isNotNumeric As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly isNumber As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly isValidKeyAsciiPositiveNumeric As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly KeyPress_Numeric As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly KeyPressOnlyNumber As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    ''' <summary>
    ''' When box is not a TextBoxBase, such as a ComboBox or Nothing, rest stays "" and caret 0. A
    ''' separator then always passes, and a minus passes whenever negatives are allowed, however
    ''' many the control already holds.
    ''' </summary>
    Public ReadOnly MapTextBox As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly NumberandDecimalTextOnly As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly NumbersOnly As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly NumericCheck As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    ''' <summary>
    ''' This two-argument form allows decimals and never negatives, so it behaves the same as
    ''' HandleKeyforDecimalTextBox above.
    ''' </summary>
    Public ReadOnly OnlyDouble As Func(Of Object, Object, Boolean) = Function(box, key) Global.RaldeLia.KeyFilter.Reject(box, key)
    Public ReadOnly SoloNumerosYDecimal As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly TBKeyPress As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly TBPressCheck As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly tdbNumberDotKeyPress As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly TextBoxCharNotAllowedHandled As Func(Of Object, Object, Boolean) = Function(box, key) Global.RaldeLia.KeyFilter.Reject(box, key)
    Public ReadOnly txtKeyPressEvent As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly Validate_A_Number As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly Validate_Field As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    ''' <summary>
    ''' Char.IsDigit accepts any Unicode decimal digit, not only 0 to 9. A digit from another script
    ''' typed here passes the filter just as "5" does.
    ''' </summary>
    Public ReadOnly Validate_Field_Numeric As Func(Of Object, Object, Boolean) = Function(box, key) Global.RaldeLia.KeyFilter.Reject(box, key)
    Public ReadOnly Validate_Number As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly Validate_TextBox_For_Numeric_Only As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    ''' <summary>
    ''' Reject has no notion of coordinates. Whether ValidateCoordInput lets a leading minus through
    ''' depends only on the caller's third argument.
    ''' </summary>
    Public ReadOnly ValidateCoordInput As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly ValidateDecimalInput As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly ValidateKeyPress As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly ValidateNumeric As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly ValidateNumericKey As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public ReadOnly ValidTxtBox As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    ''' <summary>
    ''' Control characters pass before any other test, whatever the box holds, so backspace, Ctrl+C
    ''' and Ctrl+V always pass. Pasted text is never checked by this filter.
    ''' </summary>
    Public ReadOnly ValValue As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    ''' <summary>The key code of F1 under its Visual Basic 6 name.</summary>
    Public Const vbKeyF1 As Keys = Keys.F1
End Module
Partial Public NotInheritable Class analystools
    ''' <summary>
    ''' Class-level filters are Shared fields, reached through the type name, as
    ''' analystools.TolKeyPress(box, key, negative), without creating an instance.
    ''' </summary>
    Public Shared ReadOnly TolKeyPress As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
End Class
Partial Public NotInheritable Class clsGeneral
    Public Shared ReadOnly ValidateNumbers As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
End Class
Partial Public NotInheritable Class ClsUtil
    Public Shared ReadOnly ValidateText As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
End Class
Partial Public NotInheritable Class ET_Utilities
    Public Shared ReadOnly ET_NumberValidate As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
End Class
Partial Public NotInheritable Class General
    Public Shared ReadOnly KeyAscii_validate As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
End Class
Partial Public NotInheritable Class GeneralFunctions
    ''' <summary>
    ''' The control-key and digit tests come before the TextBoxBase cast, so those keys pass without
    ''' the box's text being read.
    ''' </summary>
    Public Shared ReadOnly ValidateNumericKeyPress As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
End Class
Partial Public NotInheritable Class GeneralTools
    Public Shared ReadOnly FilterKeyPress As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
End Class
Partial Public NotInheritable Class GeoUtils
    Public Shared ReadOnly ValidateNumericKey As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
End Class
Partial Public NotInheritable Class InputCheck
    Public Shared ReadOnly keypressValidation As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
End Class
Partial Public NotInheritable Class modETUtilities
    ''' <summary>
    ''' The selection is removed before counting separators. Typing "." over a selected "." in "1.5"
    ''' passes, because rest is then "15".
    ''' </summary>
    Public Shared ReadOnly ET_UI_CheckKeypressForNumberValue As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
End Class
Partial Public NotInheritable Class modGeodatabase
    Public Shared ReadOnly KeyPressHandlerMetros As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
End Class
Partial Public NotInheritable Class modUtil
    ''' <summary>
    ''' This part of the partial class modUtil joins the one that holds ShowHelp in the help opener
    ''' file, both at the root namespace. modUtil is a single class carrying both fields.
    ''' </summary>
    Public Shared ReadOnly IsInvalidKey As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
End Class
Partial Public NotInheritable Class SystemFunctions
    Public Shared ReadOnly ENForceDouble As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
End Class
Partial Public NotInheritable Class ToolsModule
    Public Shared ReadOnly ET_CheckKeyAsciiForClasses As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
End Class
Partial Public NotInheritable Class TorvaRiaWolf
    Partial Public NotInheritable Class WolfFunc
        ''' <summary>
        ''' This three-argument form sits beside the two-argument tbxCtrlKeyPressNbPoi below; the
        ''' delegate type alone decides whether a caller must pass a third argument.
        ''' </summary>
        Public Shared ReadOnly tbxCtrlKeyPressNbNumPoi As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
        ''' <summary>
        ''' With two arguments, negatives are off and one decimal separator is allowed.
        ''' </summary>
        Public Shared ReadOnly tbxCtrlKeyPressNbPoi As Func(Of Object, Object, Boolean) = Function(box, key) Global.RaldeLia.KeyFilter.Reject(box, key)
    End Class
End Class
Partial Public NotInheritable Class UtilAO
    Public Shared ReadOnly KeyAscii_Double As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
End Class
Partial Public NotInheritable Class Utilities
    ''' <summary>
    ''' Utilities is partial and also holds the nested HelpFunctions from the help opener file.
    ''' These filters and that class belong to one Utilities type.
    ''' </summary>
    Public Shared ReadOnly Decimales As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    Public Shared ReadOnly FilterKeyPress As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    ''' <summary>
    ''' This is the only name that sets wholeNumbers. Any "." or culture separator returns True, and
    ''' allowNegative is False, so "-" is dropped too. Only digits and control keys get through:
    ''' with "12" in the box, "." is dropped and "3" is typed.
    ''' </summary>
    Public Shared ReadOnly Numbers As Func(Of Object, Object, Boolean) = Function(box, key) Global.RaldeLia.KeyFilter.Reject(box, key, False, True)
    Public Shared ReadOnly ValidateKeyPress As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    ''' <summary>
    ''' Unlike Numbers just above, this form leaves wholeNumbers False, so one decimal separator is
    ''' accepted.
    ''' </summary>
    Public Shared ReadOnly ValidateNumberKey As Func(Of Object, Object, Boolean) = Function(box, key) Global.RaldeLia.KeyFilter.Reject(box, key)
    Partial Public NotInheritable Class FunctionsSystem
        Public Shared ReadOnly KeyPressNumber As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
    End Class
End Class
Partial Public NotInheritable Class WTools
    Public Shared ReadOnly ValidateKeyPress As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
End Class
Namespace RaldeLia
    Partial Public NotInheritable Class ET
        ''' <summary>
        ''' RaldeLia.ET is partial and also holds AppFRMW's help opener; this declaration adds the
        ''' filters to that same class. The two-argument form allows a decimal point and no minus.
        ''' </summary>
        Public Shared ReadOnly NumericFormatText As Func(Of Object, Object, Boolean) = Function(box, key) Global.RaldeLia.KeyFilter.Reject(box, key)
        ''' <summary>
        ''' Reject never looks at the value being built. "0" is a digit and always passes, so a zero
        ''' can be typed here, and a minus passes when the third argument is True.
        ''' </summary>
        Public Shared ReadOnly NumericNotZeroAndNegativeFormatText As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
        Partial Public NotInheritable Class AppFRMW
            ''' <summary>
            ''' AppFRMW is reached as RaldeLia.ET.AppFRMW.CheckNumericKey. It is distinct from the
            ''' module-level CheckNumericKey, though both call Reject the same way.
            ''' </summary>
            Public Shared ReadOnly CheckNumericKey As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
        End Class
    End Class
    Partial Public NotInheritable Class Tools
        Partial Public NotInheritable Class Utilities
            ''' <summary>
            ''' RaldeLia.Tools also holds the nested Help class from the help opener file. These two
            ''' nested classes, Help and Utilities, share one partial Tools.
            ''' </summary>
            Public Shared ReadOnly FilterNumericKey As Func(Of Object, Object, Object, Boolean) = Function(box, key, negative) Global.RaldeLia.KeyFilter.Reject(box, key, CBool(negative))
        End Class
    End Class
End Namespace
