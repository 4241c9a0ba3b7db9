' Stand-in for the COM class "ADODB.Recordset" that CreateObject names (no COM here). Its caller keeps
' named lines in it as in the keyed list: Exists(name), Add(name, line); the core reads it as a
' dictionary, in the order added.
Namespace ADODB
    <ProgId("ADODB.Recordset")>
    Public Class Recordset
        Inherits Collections.ArrayList
    End Class
End Namespace
