Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' 基底クラス. Holds the settings of INI\初期設定.xml, the database connection and the services the
''' program shares: the database clock, messages, slip numbers, the log, plain SQL into a table
''' and CSV writing. The master classes inherit it and receive the connection from the main form.
''' </summary>
Public Class clsCommDB

    ''' <summary>
    ''' Must hold the program's base folder before pfc共通開始 runs, because the settings path is this
    ''' value followed directly by mstr初期設定_File. psbログ出力 also combines it with the log folder.
    ''' </summary>
    Public mstrPATH As String
    ''' <summary>
    ''' Every command in this class and in the derived classes runs on this connection, so pfcDBOpen
    ''' must have opened it before any query method is called.
    ''' </summary>
    Public mcnnMate As NpgsqlConnection
    Public mobjcommDB As clsCommDB
    Public mintKaisya As Integer

    ''' <summary>
    ''' The database date as an eight-digit yyyyMMdd integer. Only pfcGetSysdate fills it.
    ''' </summary>
    Public mintSYSDATE As Integer
    ''' <summary>
    ''' The time as HHmmss held as an integer, so the leading zero is lost: 09:05:07 becomes 90507.
    ''' </summary>
    Public mintSYSDATE_Time As Integer
    ''' <summary>
    ''' Only a successful FncGET_MSG sets it. When nothing is found, the previous text stays.
    ''' </summary>
    Public mstrMsg_1 As String
    ''' <summary>
    ''' pfcGetUriitzSEQ_999 fills it, and each call takes a new value from the sequence.
    ''' </summary>
    Public mintUritzSEQ_999 As Integer

    '-- ＣＳＶ書出し
    Public mstrCSV_Write_Title As String
    ''' <summary>
    ''' Serves as the dialog's starting folder, and is replaced by the folder of the chosen file so
    ''' the next dialog opens there.
    ''' </summary>
    Public mstrCSV_Write_Path As String
    Public mstrCSV_Write_Name As String
    Public mstrCSV_Write_Filter As String
    Public mstrCSV_Write_Filter_Chk As String
    ''' <summary>
    ''' The full path pfcCSV_Write_Item writes to; valid only after pfcCSV_Write_Main returned
    ''' status 0.
    ''' </summary>
    Public mstrCSV_Write_File_Name As String
    ''' <summary>
    ''' Status from pfcCSV_Write_Main: 0 means a file was chosen, 1 means no operator is set, 2
    ''' means the dialog was cancelled, and 9 means the dialog failed.
    ''' </summary>
    Public mintCSV_Write_Status As Integer

    ''' <summary>
    ''' The settings file, the log and the CSV files are all read and written in this encoding.
    ''' </summary>
    Protected Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Joined to mstrPATH by plain concatenation rather than Path.Combine, so a trailing separator
    ''' on mstrPATH gives a doubled one.
    ''' </summary>
    Private mstr初期設定_File As String = "\INI\初期設定.xml"

    ''' <summary>
    ''' Read whole by pfc共通開始 and written back whole by psb共通終了, so any field changed in between,
    ''' such as the operator, is saved at the end.
    ''' </summary>
    Public Xml初期設定 As udtXml初期設定

    ''' <summary>
    ''' The element names of the settings file.
    ''' </summary>
    Public Structure udtXml初期設定
        Public Xml会社 As String
        Public Xml店舗 As String
        Public Xml名称 As String
        Public Xml端末 As String
        Public Xml端末名称 As String
        ''' <summary>
        ''' pfcCSV_Write_Main treats the operator as missing when Val of this text is 0, so an empty
        ''' or non-numeric value counts as no operator.
        ''' </summary>
        Public Xml担当者 As String
        Public Xml複数起動 As String
        ''' <summary>
        ''' pfcDBOpen passes this text unchanged as the Npgsql connection string.
        ''' </summary>
        Public Xmlオラクル As String
        Public XmlCSV_READ_PATH As String
        Public XmlCSV_READ_PATHLast As String
        Public XmlCSV_READ_Last As String
        Public XmlCSV_WRITE_PATH As String
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlCSV_WRITE_Last As String
        Public XmlEXCEL_PATH As String
        ''' <summary>
        ''' A folder relative to mstrPATH, created on each log write if it is absent.
        ''' </summary>
        Public XmlPDF_PATH As String
        Public XmlLOG_PATH As String
        Public XmlLOG As String
        Public Xml端末Level As String
        Public Xml担当Level As String
        Public XmlメンテMode As String
        Public Xml実行チェック As String
        Public XmlSuperPassWord As String
        Public XmlPrintNo As String
        Public Xml検索 As String
        Public Xml処理店舗 As String
        Public Xmlプリンター As String
        Public Xml週開始曜日 As String
    End Structure

    '******************************************************************************
    '*　共通開始、終了                                                  
    '*
    '******************************************************************************
    Public Function pfc共通開始() As Boolean
        ' XmlSerializer maps each public field of the structure to an element of the same name;
        ' any element missing from the file leaves its field as Nothing.
        Dim serializer As New XmlSerializer(GetType(udtXml初期設定))

        ' Any failure, such as a missing file or malformed XML, returns False instead of raising,
        ' and Xml初期設定 keeps its previous value.
        Try
            Using srXml_Read As New StreamReader(mstrPATH & mstr初期設定_File, Shift_JIS)
                Xml初期設定 = serializer.Deserialize(srXml_Read)
            End Using
            pfc共通開始 = True
        Catch ex As Exception
            pfc共通開始 = False
        End Try
    End Function

    ''' <summary>
    ''' No Try here, so a write error reaches the caller. The file is overwritten in full, so
    ''' calling this before a successful pfc共通開始 writes an empty structure over it.
    ''' </summary>
    Public Sub psb共通終了()
        Dim serializer As New XmlSerializer(GetType(udtXml初期設定))

        Using swXml_Write As New StreamWriter(mstrPATH & mstr初期設定_File, False, Shift_JIS)
            serializer.Serialize(swXml_Write, Xml初期設定)
        End Using
    End Sub

    '******************************************************************************
    '*　ＤＢ接続、システム日付、メッセージ、伝票番号
    '*
    '******************************************************************************
    Public Function pfcDBOpen() As Boolean
        Try
            ' A bad connection string or an unreachable server both end in False. mcnnMate may
            ' then hold a connection that never opened.
            mcnnMate = New NpgsqlConnection(Xml初期設定.Xmlオラクル)
            mcnnMate.Open()
            pfcDBOpen = True
        Catch ex As Exception
            pfcDBOpen = False
        End Try
    End Function

    Public Sub pfcGetSysdate()
        Dim dtmNow As Date

        ' Taking the time from the database server rather than the PC gives every terminal the
        ' same date.
        Using cmd As New NpgsqlCommand("SELECT LOCALTIMESTAMP", mcnnMate)
            dtmNow = cmd.ExecuteScalar()
        End Using
        mintSYSDATE = CInt(Format(dtmNow, "yyyyMMdd"))
        mintSYSDATE_Time = CInt(Format(dtmNow, "HHmmss"))
    End Sub

    ''' <summary>
    ''' ExecuteScalar keeps only the first column of the first row, so with ORDER BY NO the
    ''' lowest-numbered message in the range wins. intFrom greater than intTo finds no row and
    ''' returns False.
    ''' </summary>
    Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
        Dim objMsg As Object

        Using cmd As New NpgsqlCommand("SELECT MSG FROM MSG WHERE NO BETWEEN @FROM AND @TO ORDER BY NO", mcnnMate)
            cmd.Parameters.AddWithValue("FROM", intFrom)
            cmd.Parameters.AddWithValue("TO", intTo)
            objMsg = cmd.ExecuteScalar()
        End Using
        If objMsg Is Nothing Then
            FncGET_MSG = False
        Else
            mstrMsg_1 = objMsg
            FncGET_MSG = True
        End If
    End Function

    Public Sub pfcGetUriitzSEQ_999()
        ' A nextval is not undone by a rollback, so each call uses up a number even if the
        ' caller's transaction later fails.
        Using cmd As New NpgsqlCommand("SELECT NEXTVAL('URIITZ_SEQ_999')", mcnnMate)
            mintUritzSEQ_999 = CInt(cmd.ExecuteScalar())
        End Using
    End Sub

    '******************************************************************************
    '*　ログ出力
    '*
    '******************************************************************************
    Public Sub psbログ出力(ByVal strLog As String)
        Dim strLOG_PATH As String

        ' If XmlLOG_PATH is an absolute path, Path.Combine returns it and ignores mstrPATH.
        strLOG_PATH = Path.Combine(mstrPATH, Xml初期設定.XmlLOG_PATH)
        Directory.CreateDirectory(strLOG_PATH)
        ' Each call appends one line made of the PC's local time, a space, the text and a newline.
        File.AppendAllText(Path.Combine(strLOG_PATH, Xml初期設定.XmlLOG), _
                           Format(Now, "yyyy/MM/dd HH:mm:ss") & " " & strLog & vbNewLine, Shift_JIS)
    End Sub

    '******************************************************************************
    '*　ＳＱＬ実行 --> DataTable
    '*
    '******************************************************************************
    Public Function pfcSQL_DataTable_EXEC(ByVal strSQL As String, ByVal dtbTable As DataTable) As Boolean
        ' The SQL runs exactly as given, with no parameters. Fill adds rows to whatever dtbTable
        ' already holds.
        Try
            Using adp As New NpgsqlDataAdapter(strSQL, mcnnMate)
                adp.Fill(dtbTable)
            End Using
            pfcSQL_DataTable_EXEC = True
        Catch ex As Exception
            pfcSQL_DataTable_EXEC = False
        End Try
    End Function

    '******************************************************************************
    '*　ＣＳＶ書出し　ファイル指定、書込み
    '*
    '******************************************************************************
    Public Sub pfcCSV_Write_Main()
        ' Checked before any dialog opens, so a missing operator never shows the save dialog.
        If Val(Xml初期設定.Xml担当者) = 0 Then
            mintCSV_Write_Status = 1
            Exit Sub
        End If
        Try
            Using dlgSave As New SaveFileDialog
                dlgSave.Title = mstrCSV_Write_Title
                dlgSave.InitialDirectory = mstrCSV_Write_Path
                dlgSave.FileName = mstrCSV_Write_Name
                dlgSave.Filter = mstrCSV_Write_Filter
                If dlgSave.ShowDialog() = DialogResult.OK Then
                    mstrCSV_Write_File_Name = dlgSave.FileName
                    mstrCSV_Write_Path = Path.GetDirectoryName(dlgSave.FileName)
                    mintCSV_Write_Status = 0
                Else
                    mintCSV_Write_Status = 2
                End If
            End Using
        Catch ex As Exception
            mintCSV_Write_Status = 9
        End Try
    End Sub

    Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strText As String) As Boolean
        Try
            ' blnAppend False creates or overwrites the file, and True appends to it. No line
            ' ending is added, so strText must carry its own.
            Using swCSV As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                swCSV.Write(strText)
            End Using
            pfcCSV_Write_Item = True
        Catch ex As Exception
            pfcCSV_Write_Item = False
        End Try
    End Function

End Class
