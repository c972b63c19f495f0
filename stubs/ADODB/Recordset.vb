' Stand-in for ADODB (ActiveX Data Objects, a COM library not to be had here). The program's compiled VB files only
' import the namespace and declare one Recordset field that nothing uses (frmAbxBreakpointsGeneral), so the stand-in
' holds that type alone.
Namespace ADODB

    Public Class Recordset
    End Class

End Namespace
