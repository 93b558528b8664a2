Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' Settings dialog: the printer name of this program's screen definition. OK writes it back to the
''' definition file; Cancel changes nothing.
''' </summary>
Public Class FrmMT0907_設定

    ''' <summary>
    ''' The definition file is read and written in this one encoding, so a load followed by OK keeps
    ''' its text intact.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' The whole definition is deserialized into one object, so OK rewrites every field of the file
    ''' and not only the printer.
    ''' </summary>
    Private serializer As XmlSerializer = New XmlSerializer(GetType(mFrmMT0907.XmlData))
    Private mXml画面定義 As mFrmMT0907.XmlData
    Private mstrXml画面定義_File As String

    Private Sub FrmMT0907_設定_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strPrinter As String

        ' The path is joined from the range form's file name, which must be set before this dialog
        ' loads.
        mstrXml画面定義_File = gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File
        Using srXml_Read As New StreamReader(mstrXml画面定義_File, Shift_JIS)
            mXml画面定義 = serializer.Deserialize(srXml_Read)
        End Using
        For Each strPrinter In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            cboプリンター.Items.Add(strPrinter)
        Next
        cboプリンター.Text = mXml画面定義.Xmlプリンター
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The printer is taken from the combo's text as it stands when OK is pressed.
        mXml画面定義.Xmlプリンター = cboプリンター.Text
        ' False overwrites the file instead of appending to it.
        Using sw項目定義_Write As New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
            serializer.Serialize(sw項目定義_Write, mXml画面定義)
        End Using
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
