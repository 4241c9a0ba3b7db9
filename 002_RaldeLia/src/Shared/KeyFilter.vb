Namespace RaldeLia
    ''' <summary>
    ''' The numeric key filter of the wizards' number boxes. Reject returns True (the key press is
    ''' handled, so dropped) for a key that would not keep the box a number: control keys and digits
    ''' pass, one decimal separator passes unless only whole numbers are wanted, and a minus sign
    ''' passes at the start when negative numbers are allowed.
    ''' </summary>
    Public Module KeyFilter
        Public Function Reject(ByVal box As Object, ByVal key As Object, Optional ByVal allowNegative As Boolean = False, Optional ByVal wholeNumbers As Boolean = False) As Boolean
            Dim c As Char = If(TypeOf key Is Char, CChar(key), ChrW(CInt(key)))
            If Char.IsControl(c) OrElse Char.IsDigit(c) Then Return False
            Dim tb As TextBoxBase = TryCast(box, TextBoxBase)
            Dim rest As String = ""
            Dim caret As Integer = 0
            If tb IsNot Nothing Then
                rest = tb.Text.Remove(tb.SelectionStart, tb.SelectionLength)
                caret = tb.SelectionStart
            End If
            Dim separator As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            If c = "."c OrElse c.ToString() = separator Then
                Return wholeNumbers OrElse rest.Contains(".") OrElse rest.Contains(separator)
            End If
            If c = "-"c Then Return Not (allowNegative AndAlso caret = 0 AndAlso Not rest.Contains("-"))
            Return True
        End Function
    End Module
End Namespace
