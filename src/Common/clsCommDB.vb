Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Xml.Serialization
Imports Npgsql

Namespace Global.clsCommDB

    ''' <summary>INI\DBinit.xml の内容</summary>
    Public Structure XmlDBinit
        ''' <summary>
        ''' XmlSerializer maps each public field to an element of the same name. Every value is
        ''' text, so numeric settings such as Xml担当者 are converted by the code that uses them.
        ''' </summary>
        Public Xml会社 As String
        Public Xml店舗 As String
        Public Xml名称 As String
        Public Xml端末 As String
        Public Xml端末名称 As String
        Public Xml担当者 As String
        Public Xml複数起動 As String
        ''' <summary>
        ''' Used as the Npgsql connection string by pfcDBOpen.
        ''' </summary>
        Public Xmlオラクル As String
        Public XmlCSV_READ_PATH As String
        Public XmlCSV_READ_PATHLast As String
        Public XmlCSV_READ_Last As String
        Public XmlCSV_WRITE_PATH As String
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlCSV_WRITE_Last As String
        Public XmlEXCEL_PATH As String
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
        Public XmlTotalPage As String
    End Structure

    '======================================================================================
    '   共通ＤＢ・ファイル処理
    '======================================================================================
    Public Class clsCommDB

        ''' <summary>
        ''' Joined directly with "\INI\DBinit.xml", so it needs no trailing backslash.
        ''' </summary>
        Public mstrPATH As String                       'アプリケーションフォルダ
        Public gintSYS_TYPE As Integer
        Public mstrSYSTEM_DIR As String
        Public Xml初期設定 As XmlDBinit
        Public mcnnMate As New NpgsqlConnection

        ''' <summary>
        ''' An eight-digit date and a six-digit time both fit in Integer. A time before ten o'clock
        ''' loses its leading zero, so "083000" becomes 83000.
        ''' </summary>
        Public mintSYSDATE As Integer                   'yyyyMMdd
        Public mintSYSDATE_Time As Integer              'HHmmss
        Public mstrMsg_1 As String

        Public mstrCSV_Write_Title As String
        Public mstrCSV_Write_Path As String
        Public mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter As String
        Public mstrCSV_Write_Filter_Chk As String
        Public mstrCSV_Write_File_Name As String
        Public mintCSV_Write_Status As Integer          '0 選択 1 取消 2 拡張子違い 9 エラー

        Private Const mstrDBinit_File As String = "\INI\DBinit.xml"
        ''' <summary>
        ''' One encoding serves the settings file and every CSV line.
        ''' </summary>
        Private ReadOnly Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        ''' <summary>
        ''' Built once per instance and shared by loading and saving.
        ''' </summary>
        Private ReadOnly serializer As New XmlSerializer(GetType(XmlDBinit))

        ''' <summary>設定ファイルを読み込む。読めなければ False</summary>
        Public Function pfc共通開始(ByVal objFrm As Object) As Boolean
            ' Any failure, such as a missing file or malformed XML, returns False and leaves
            ' Xml初期設定 as it was.
            Try
                Using sr As New StreamReader(mstrPATH & mstrDBinit_File, Shift_JIS)
                    Xml初期設定 = CType(serializer.Deserialize(sr), XmlDBinit)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>設定の接続先（Xmlオラクル）でデータベースを開く。開けなければ False</summary>
        Public Function pfcDBOpen() As Boolean
            Try
                ' A new connection object replaces mcnnMate even when Open then fails; any
                ' exception gives False.
                mcnnMate = New NpgsqlConnection(Xml初期設定.Xmlオラクル)
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>データベースの日付・時刻を取得</summary>
        Public Sub pfcGetSysdate()
            ' Date and time come from the database server in one statement. PostgreSQL's now() is
            ' fixed for the transaction, so both parts describe the same instant.
            Using cmd As New NpgsqlCommand("SELECT to_char(now(), 'YYYYMMDD'), to_char(now(), 'HH24MISS')", mcnnMate)
                Using rdr = cmd.ExecuteReader()
                    rdr.Read()
                    mintSYSDATE = CInt(rdr.GetString(0))
                    mintSYSDATE_Time = CInt(rdr.GetString(1))
                End Using
            End Using
        End Sub

        ''' <summary>メッセージ表から intNo1 番のメッセージを mstrMsg_1 に取得</summary>
        Public Function FncGET_MSG(ByVal intNo1 As Integer, ByVal intNo2 As Integer) As Boolean
            ' Cleared first so a failed lookup never leaves an older message behind.
            mstrMsg_1 = ""
            Try
                Using cmd As New NpgsqlCommand("SELECT MSG FROM MSGMF WHERE MSG_NO = @NO", mcnnMate)
                    ' The number is passed as a parameter rather than spliced into the SQL text.
                    cmd.Parameters.AddWithValue("NO", intNo1)
                    Dim obj As Object = cmd.ExecuteScalar()
                    ' No matching row gives Nothing and a NULL column gives DBNull; both return
                    ' False.
                    If obj Is Nothing OrElse IsDBNull(obj) Then Return False
                    mstrMsg_1 = CStr(obj)
                    Return True
                End Using
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>保存ダイアログで出力ファイルを選ぶ（結果は mintCSV_Write_Status）</summary>
        Public Sub pfcCSV_Write_Main()
            Try
                Using dlg As New SaveFileDialog
                    dlg.Title = mstrCSV_Write_Title
                    dlg.InitialDirectory = mstrCSV_Write_Path
                    dlg.FileName = mstrCSV_Write_Name
                    dlg.Filter = mstrCSV_Write_Filter
                    ' With AddExtension off, the name is checked as typed. If
                    ' mstrCSV_Write_Filter_Chk is ".csv", "OUT.CSV" passes because case is
                    ' ignored, while "out" or "out.txt" gives status 2.
                    dlg.AddExtension = False
                    If dlg.ShowDialog() <> DialogResult.OK Then
                        mintCSV_Write_Status = 1
                    ElseIf Not dlg.FileName.EndsWith(mstrCSV_Write_Filter_Chk, StringComparison.OrdinalIgnoreCase) Then
                        mintCSV_Write_Status = 2
                    Else
                        mstrCSV_Write_File_Name = dlg.FileName
                        ' The chosen folder becomes the starting folder for the next dialog.
                        mstrCSV_Write_Path = Path.GetDirectoryName(dlg.FileName)
                        mintCSV_Write_Status = 0
                    End If
                End Using
            Catch ex As Exception
                mintCSV_Write_Status = 9
            End Try
        End Sub

        ''' <summary>選ばれたファイルに１行書く（blnAppend = False で新規作成）</summary>
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strLine As String) As Boolean
            Try
                ' The file is opened and closed for every line. False truncates or creates it, so
                ' the first line uses False and later lines True. mstrCSV_Write_File_Name must
                ' already hold a path chosen in pfcCSV_Write_Main.
                Using sw As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                    ' Every line ends with CRLF.
                    sw.Write(strLine & vbCrLf)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>設定ファイルを書き戻す</summary>
        Public Sub psb共通終了()
            ' Overwrites the whole settings file with the current Xml初期設定, and unlike the other
            ' methods, does not catch exceptions.
            Using sw As New StreamWriter(mstrPATH & mstrDBinit_File, False, Shift_JIS)
                serializer.Serialize(sw, Xml初期設定)
            End Using
        End Sub

    End Class

End Namespace
