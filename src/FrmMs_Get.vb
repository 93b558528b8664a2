Option Strict Off
Option Explicit On

''' <summary>
''' Master lookup form. The program hands it the connection and never shows it.
''' </summary>
Public Class FrmMs_Get
    Inherits System.Windows.Forms.Form

    Public mcnnMate As NpgsqlConnection

End Class
