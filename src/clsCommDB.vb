Imports System.Xml.Serialization

''' <summary>
''' The system settings, serialised as XML in Shift_JIS. Every value is kept as a String; Load
''' converts them.
''' </summary>
Public Class XmlSystem
    Public Xml会社 As String
    Public Xml店舗 As String
    Public Xml名称 As String
    Public Xml端末 As String
    Public Xml端末名称 As String
    Public Xml担当者 As String
    Public Xml複数起動 As String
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
    ''' <summary>Back (B) and fore (F) colours of keys F5 to F8 (FrmMT2203_設定), as ColorTranslator.ToHtml text.</summary>
    Public XmlB表示, XmlF表示, XmlB即印字, XmlF即印字, XmlBＰＤＦ, XmlFＰＤＦ, XmlBＣＳＶ, XmlFＣＳＶ As String
End Class

''' <summary>
''' The common object: settings, the database connection, the server clock, message texts, and the
''' CSV/PDF file choice and writing.
''' </summary>
Public Class clsCommDB

    ''' <summary>The settings file, relative to mstrPATH.</summary>
    Public Const C_初期設定_File As String = "\INI\初期設定.xml"
    Private ReadOnly Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    Private ReadOnly serializer As New XmlSerializer(GetType(XmlSystem))

    Public mstrPATH As String = ""
    Public Xml初期設定 As New XmlSystem
    Public mcnnMate As New NpgsqlConnection
    Public mintSYSDATE As Integer
    Public mintSYSDATE_Time As Integer
    Public mstrMsg_1 As String = ""
    Public mintPrintSEQ_999 As Integer

    Public mstrCSV_Write_Title As String = ""
    Public mstrCSV_Write_Path As String = ""
    Public mstrCSV_Write_Name As String = ""
    Public mstrCSV_Write_Filter As String = ""
    Public mstrCSV_Write_Filter_Chk As String = ""
    Public mstrCSV_Write_File_Name As String = ""
    Public mintCSV_Write_Status As Integer

    ''' <summary>
    ''' Reads the settings file, and the key colours into the globals (a missing one keeps its
    ''' default); False when the file is missing or cannot be read.
    ''' </summary>
    Public Function pfc共通開始(ByVal objPara As Object) As Boolean
        Try
            Using objsr As New StreamReader(mstrPATH & C_初期設定_File, Shift_JIS)
                Xml初期設定 = CType(serializer.Deserialize(objsr), XmlSystem)
            End Using
            With Xml初期設定
                gcolB表示 = fnc色(.XmlB表示, gcolB表示) : gcolF表示 = fnc色(.XmlF表示, gcolF表示)
                gcolB即印字 = fnc色(.XmlB即印字, gcolB即印字) : gcolF即印字 = fnc色(.XmlF即印字, gcolF即印字)
                gcolBＰＤＦ = fnc色(.XmlBＰＤＦ, gcolBＰＤＦ) : gcolFＰＤＦ = fnc色(.XmlFＰＤＦ, gcolFＰＤＦ)
                gcolBＣＳＶ = fnc色(.XmlBＣＳＶ, gcolBＣＳＶ) : gcolFＣＳＶ = fnc色(.XmlFＣＳＶ, gcolFＣＳＶ)
            End With
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function fnc色(ByVal strColor As String, ByVal colDefault As Color) As Color
        Return If(String.IsNullOrEmpty(strColor), colDefault, ColorTranslator.FromHtml(strColor))
    End Function

    ''' <summary>Writes the settings back to their file, with the key colours of the globals.</summary>
    Public Sub psb共通終了()
        With Xml初期設定
            .XmlB表示 = ColorTranslator.ToHtml(gcolB表示) : .XmlF表示 = ColorTranslator.ToHtml(gcolF表示)
            .XmlB即印字 = ColorTranslator.ToHtml(gcolB即印字) : .XmlF即印字 = ColorTranslator.ToHtml(gcolF即印字)
            .XmlBＰＤＦ = ColorTranslator.ToHtml(gcolBＰＤＦ) : .XmlFＰＤＦ = ColorTranslator.ToHtml(gcolFＰＤＦ)
            .XmlBＣＳＶ = ColorTranslator.ToHtml(gcolBＣＳＶ) : .XmlFＣＳＶ = ColorTranslator.ToHtml(gcolFＣＳＶ)
        End With
        Using objsw As New StreamWriter(mstrPATH & C_初期設定_File, False, Shift_JIS)
            serializer.Serialize(objsw, Xml初期設定)
        End Using
    End Sub

    ''' <summary>Opens the connection named by Xmlオラクル; False when the database cannot be reached.</summary>
    Public Function pfcDBOpen() As Boolean
        Try
            mcnnMate = New NpgsqlConnection(Xml初期設定.Xmlオラクル)
            mcnnMate.Open()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>The server's date (yyyyMMdd) and time (HHmmss).</summary>
    Public Sub pfcGetSysdate()
        Using cmd As New NpgsqlCommand("SELECT to_char(now(), 'YYYYMMDD'), to_char(now(), 'HH24MISS')", mcnnMate)
            Using rdr = cmd.ExecuteReader()
                rdr.Read()
                mintSYSDATE = CInt(rdr.GetString(0))
                mintSYSDATE_Time = CInt(rdr.GetString(1))
            End Using
        End Using
    End Sub

    ''' <summary>Puts the text of the first message numbered intFrom to intTo into mstrMsg_1.</summary>
    Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
        Using cmd As New NpgsqlCommand("SELECT msg_text FROM msgmf WHERE msg_no BETWEEN @f AND @t ORDER BY msg_no", mcnnMate)
            cmd.Parameters.AddWithValue("f", intFrom)
            cmd.Parameters.AddWithValue("t", intTo)
            Dim objMsg As Object = cmd.ExecuteScalar()
            If objMsg Is Nothing Then Return False
            mstrMsg_1 = CStr(objMsg)
            Return True
        End Using
    End Function

    ''' <summary>
    ''' The save-file dialog for CSV and PDF output. Sets the chosen file and its folder, and the
    ''' status: 0 chosen, 1 the name does not end in mstrCSV_Write_Filter_Chk, 2 cancelled, 9 failed.
    ''' </summary>
    Public Sub pfcCSV_Write_Main()
        Try
            ' A folder that does not exist opens the dialog in its default folder.
            Using dlg As New SaveFileDialog With {.Title = mstrCSV_Write_Title, .InitialDirectory = mstrCSV_Write_Path,
                                                  .FileName = mstrCSV_Write_Name, .Filter = mstrCSV_Write_Filter}
                If dlg.ShowDialog() <> DialogResult.OK Then
                    mintCSV_Write_Status = 2
                    Return
                End If
                mstrCSV_Write_File_Name = dlg.FileName
                mstrCSV_Write_Path = Path.GetDirectoryName(dlg.FileName)
                mintCSV_Write_Status = If(dlg.FileName.EndsWith(mstrCSV_Write_Filter_Chk, StringComparison.OrdinalIgnoreCase), 0, 1)
            End Using
        Catch ex As Exception
            mintCSV_Write_Status = 9
        End Try
    End Sub

    ''' <summary>Writes strData and a line end to the chosen file in Shift_JIS; blnAppend False starts it anew.</summary>
    Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
        Try
            Using objsw As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                objsw.Write(strData & vbCrLf)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
