Option Strict Off
Option Explicit On

''' <summary>
''' Report print form. The program creates it in gFrmプリント範囲_Out and never shows it.
''' </summary>
Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form

End Class
