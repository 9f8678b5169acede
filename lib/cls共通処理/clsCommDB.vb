Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' 共通クラス: the settings file (INI\初期設定.xml, Shift_JIS), the database connection, the server
''' date, the message master, the print number and the file dialog and writer for CSV and PDF output.
''' </summary>
Public Class clsCommDB

    ''' <summary>初期設定ファイルの内容。XmlSerializer が各フィールドを同名の要素に写す。</summary>
    Public Structure XmlIniData
        ''' <summary>
        ''' Every field is a string, so numbers in the file are parsed where they are used.
        ''' </summary>
        Public Xml会社 As String, Xml店舗 As String, Xml名称 As String, Xml端末 As String, Xml端末名称 As String
        Public Xml担当者 As String, Xml複数起動 As String, Xmlオラクル As String
        Public XmlCSV_READ_PATH As String, XmlCSV_READ_PATHLast As String, XmlCSV_READ_Last As String
        Public XmlCSV_WRITE_PATH As String, XmlCSV_WRITE_PATHLast As String, XmlCSV_WRITE_Last As String
        Public XmlEXCEL_PATH As String, XmlPDF_PATH As String, XmlLOG_PATH As String, XmlLOG As String
        Public Xml端末Level As String, Xml担当Level As String, XmlメンテMode As String, Xml実行チェック As String
        Public XmlSuperPassWord As String, XmlPrintNo As String, Xml検索 As String, Xml処理店舗 As String
        Public Xmlプリンター As String, Xml週開始曜日 As String, Xml下代表示 As String, XmlTotalPage As String
    End Structure

    ''' <summary>
    ''' Must be set before pfc共通開始 and psb共通終了, because mstrIni_File is built from it.
    ''' </summary>
    Public mstrPATH As String = ""                  'プログラムのフォルダ
    Public Xml初期設定 As New XmlIniData
    Public mcnnMate As NpgsqlConnection
    Public mintSYSDATE As Integer                   'サーバー日付(yyyyMMdd)
    Public mintSYSDATE_Time As Integer              'サーバー時刻(HHmmss)
    Public mstrMsg_1 As String = ""                 'FncGET_MSG で読んだメッセージ
    Public mintPrintSEQ_999 As Integer              '印字SEQ(1～999)

    Public mstrCSV_Write_Title As String = "", mstrCSV_Write_Path As String = "", mstrCSV_Write_Name As String = ""
    Public mstrCSV_Write_Filter As String = "", mstrCSV_Write_Filter_Chk As String = ""
    Public mstrCSV_Write_File_Name As String = ""
    ''' <summary>0 選択された、1 取消、2 拡張子相違、9 失敗</summary>
    Public mintCSV_Write_Status As Integer

    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    Private serializer As New XmlSerializer(GetType(XmlIniData))

    Private ReadOnly Property mstrIni_File As String
        Get
            Return mstrPATH & "\INI\初期設定.xml"
        End Get
    End Property

    ''' <summary>初期設定ファイルを読む。読めなければ False。</summary>
    Public Function pfc共通開始(ByVal objOwner As Object) As Boolean
        Try
            ' The file is read as Shift_JIS and must match the XmlIniData layout.
            Using sr As New StreamReader(mstrIni_File, Shift_JIS)
                Xml初期設定 = CType(serializer.Deserialize(sr), XmlIniData)
            End Using
            ' Val yields 0 for an empty or non-numeric value.
            mintPrintSEQ_999 = Val(Xml初期設定.XmlPrintNo)
            Return True
        Catch ex As Exception
            ' On failure Xml初期設定 keeps its previous contents.
            Return False
        End Try
    End Function

    ''' <summary>印字SEQ を戻し、初期設定ファイルを書き戻す。</summary>
    Public Sub psb共通終了()
        Xml初期設定.XmlPrintNo = CStr(mintPrintSEQ_999)
        ' Overwrites the whole file. This method has no Try, so a write error reaches the caller.
        Using sw As New StreamWriter(mstrIni_File, False, Shift_JIS)
            serializer.Serialize(sw, Xml初期設定)
        End Using
    End Sub

    ''' <summary>Xmlオラクル の接続文字列でデータベースに接続する。</summary>
    Public Function pfcDBOpen() As Boolean
        Try
            ' The connection string comes from the settings file, so pfc共通開始 must run first.
            mcnnMate = New NpgsqlConnection(Xml初期設定.Xmlオラクル)
            mcnnMate.Open()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>サーバーの日付と時刻を mintSYSDATE、mintSYSDATE_Time に読む。</summary>
    Public Function pfcGetSysdate() As Boolean
        Try
            ' Both values come from now() in one statement, so date and time match.
            Using cmd As New NpgsqlCommand("SELECT to_char(now(), 'YYYYMMDD'), to_char(now(), 'HH24MISS')", mcnnMate)
                Using dr = cmd.ExecuteReader()
                    dr.Read()
                    mintSYSDATE = CInt(dr.GetString(0))
                    ' Leading zeros are lost. For example, "093005" becomes 93005.
                    mintSYSDATE_Time = CInt(dr.GetString(1))
                End Using
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>メッセージマスタの intFrom～intTo を読み、最初の文を mstrMsg_1 に置く。無ければ False。</summary>
    Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
        mstrMsg_1 = ""
        Try
            ' ExecuteScalar returns the first row, which is the lowest message number in the
            ' range.
            Using cmd As New NpgsqlCommand("SELECT msg FROM msg WHERE no BETWEEN @p0 AND @p1 ORDER BY no", mcnnMate)
                cmd.Parameters.AddWithValue("p0", intFrom)
                cmd.Parameters.AddWithValue("p1", intTo)
                Dim obj As Object = cmd.ExecuteScalar()
                ' Nothing means no rows. A null msg makes CStr throw, which returns False below.
                If obj Is Nothing Then Return False
                mstrMsg_1 = CStr(obj)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 書出しファイルの選択。mstrCSV_Write_Title/_Path/_Name/_Filter で開き、_Filter_Chk で終わる名前なら
    ''' mstrCSV_Write_File_Name と _Path を置いて状態 0。取消は 1、拡張子違いは 2、失敗は 9。
    ''' </summary>
    Public Sub pfcCSV_Write_Main()
        ' Cleared first, so any status other than 0 leaves no file name.
        mstrCSV_Write_File_Name = ""
        Try
            Using dlg As New SaveFileDialog
                dlg.Title = mstrCSV_Write_Title
                dlg.InitialDirectory = mstrCSV_Write_Path
                dlg.FileName = mstrCSV_Write_Name
                dlg.Filter = mstrCSV_Write_Filter
                If dlg.ShowDialog() <> DialogResult.OK Then
                    mintCSV_Write_Status = 1
                ElseIf Not dlg.FileName.EndsWith(mstrCSV_Write_Filter_Chk, StringComparison.OrdinalIgnoreCase) Then
                    mintCSV_Write_Status = 2
                Else
                    mstrCSV_Write_File_Name = dlg.FileName
                    ' Remembers the chosen folder as the next dialog's starting folder.
                    mstrCSV_Write_Path = Path.GetDirectoryName(dlg.FileName)
                    mintCSV_Write_Status = 0
                End If
            End Using
        Catch ex As Exception
            mintCSV_Write_Status = 9
        End Try
    End Sub

    ''' <summary>mstrCSV_Write_File_Name に文を Shift_JIS で書く(blnAppend で追記)。書けなければ False。</summary>
    Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
        Try
            ' When blnAppend is False, the file is replaced.
            Using sw As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                sw.Write(strData)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
