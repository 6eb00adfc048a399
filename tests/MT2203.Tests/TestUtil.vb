Imports System.Collections.Concurrent
Imports System.Reflection
Imports System.Threading
Imports System.Xml.Serialization

''' <summary>
''' Test helpers: one STA thread runs every test body, modal windows are answered by the test, the
''' test database is reached, and each start of the program gets fresh globals.
''' </summary>
Public Module TestUtil

    Private ReadOnly mQueue As New BlockingCollection(Of Action)
    Private mThread As Thread

    ''' <summary>Runs body on the single UI thread and waits for it; its exception is rethrown.</summary>
    Public Sub OnUi(ByVal body As Action)
        If mThread Is Nothing Then
            mThread = New Thread(Sub()
                                     For Each a In mQueue.GetConsumingEnumerable()
                                         a()
                                     Next
                                 End Sub)
            mThread.SetApartmentState(ApartmentState.STA)
            mThread.IsBackground = True
            mThread.Start()
        End If
        Dim err As Exception = Nothing
        Using done As New ManualResetEventSlim
            mQueue.Add(Sub()
                           Try
                               body()
                           Catch ex As Exception
                               err = ex
                           End Try
                           done.Set()
                       End Sub)
            If Not done.Wait(TimeSpan.FromMinutes(2)) Then Throw New TimeoutException("the UI thread hung")
        End Using
        If err IsNot Nothing Then Throw New Exception(err.ToString(), err)
    End Sub

    ''' <summary>
    ''' Runs body with every modal window that opens meanwhile handed to answer, which must close it
    ''' (or act in it and close it later). Windows opened while answer runs are answered too.
    ''' </summary>
    Public Sub Answering(ByVal answer As Action(Of Form), ByVal body As Action)
        Dim seen As New HashSet(Of Form)
        Dim stopped As New Runtime.CompilerServices.StrongBox(Of Boolean)(False)
        Watch(answer, seen, stopped)
        Try
            body()
        Finally
            stopped.Value = True
        End Try
    End Sub

    Private Sub Watch(ByVal answer As Action(Of Form), ByVal seen As HashSet(Of Form), ByVal stopped As Runtime.CompilerServices.StrongBox(Of Boolean))
        Dim tmr As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 If stopped.Value Then
                                     tmr.Dispose()
                                     Return
                                 End If
                                 Dim frm = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.Modal AndAlso Not seen.Contains(f))
                                 If frm Is Nothing Then Return
                                 seen.Add(frm)
                                 tmr.Dispose()
                                 Watch(answer, seen, stopped)
                                 answer(frm)
                             End Sub
        tmr.Start()
    End Sub

    ''' <summary>The text of a message box (Mono's message box form keeps it in a private field).</summary>
    Public Function MsgText(ByVal frm As Form) As String
        Dim fld = frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(fld Is Nothing, Nothing, CStr(fld.GetValue(frm)))
    End Function

    Public ReadOnly Property Port As String = If(Environment.GetEnvironmentVariable("MT2203_PGPORT"), "54329")
    Public ReadOnly Property TestConn As String = "Host=127.0.0.1;Port=" & Port & ";Database=mt2203_test;Username=postgres"

    ''' <summary>Runs text on the test database with values as @p0, @p1, ...</summary>
    Public Sub Sql(ByVal text As String, ByVal ParamArray values() As Object)
        Using cnn As New NpgsqlConnection(TestConn)
            cnn.Open()
            Using cmd As New NpgsqlCommand(text, cnn)
                For i = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("p" & i, values(i))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public ReadOnly Property AppDir As String = Application.StartupPath
    Public ReadOnly Property SettingsFile As String = AppDir & "/INI/初期設定.xml"
    Public ReadOnly Property DefinitionFile As String = AppDir & "/INI/MT2203_クラス売上推移表.xml"
    ''' <summary>The shipped settings (src/INI): the copy beside the program changes at every exit.</summary>
    Private ReadOnly mShipped As Byte() = File.ReadAllBytes(AppDir & "/../../../../../src/INI/初期設定.xml")

    ''' <summary>Reads the settings file beside the program.</summary>
    Public Function ReadSettings() As XmlSystem
        Using sr As New StreamReader(SettingsFile, Encoding.GetEncoding("Shift_JIS"))
            Return CType(New XmlSerializer(GetType(XmlSystem)).Deserialize(sr), XmlSystem)
        End Using
    End Function

    ''' <summary>Writes the shipped settings beside the program, on the test database, changed by change.</summary>
    Public Sub WriteSettings(Optional ByVal change As Action(Of XmlSystem) = Nothing)
        File.WriteAllBytes(SettingsFile, mShipped)
        Dim xml = ReadSettings()
        xml.Xmlオラクル = TestConn
        If change IsNot Nothing Then change(xml)
        Using sw As New StreamWriter(SettingsFile, False, Encoding.GetEncoding("Shift_JIS"))
            Call New XmlSerializer(GetType(XmlSystem)).Serialize(sw, xml)
        End Using
    End Sub

    ''' <summary>Gives the program the fresh globals of a new start.</summary>
    Public Sub NewProgram()
        If gobjCommDB IsNot Nothing Then gobjCommDB.mcnnMate.Close()
        gobjCommDB = New clsCommDB
        gobjTenpo = New clsTenpo : gobjDbnri = New clsMaster : gobjBunri = New clsMaster
        gobjBumon = New clsMaster : gobjTanto = New clsTanto : gobjSiire = New clsMaster
        gobjMaker = New clsMaster : gobjSyohn = New clsMaster : gobjKmf = New clsMaster
        gobjClass = New clsClass : gobjSNAME = New clsMaster : gobjRegmf = New clsMaster
        gobjSystm = New clsSystm : gobj日付管理 = New cls日付管理
        gFrmプリント範囲 = New Frmプリント範囲
        gFrm集計明細 = New Frm集計明細
        gFrmMs_Get = New FrmMs_Get
        modMT2203.mcnnMate = New NpgsqlConnection
        gdtbMain = New DataTable : gdtbTenpo = New DataTable
        ReDim gudt項目Data(23) : ReDim gudtCommandData(5)
        ReDim gudtチェックボックス項目Data(2) : ReDim gudtラジオボックス項目Data(3)
        ReDim gudt帳票ヘッダー項目Data(4) : ReDim gudtDataHani(12)
    End Sub

    ''' <summary>Fresh globals on the test database, the connection handed out as Load does.</summary>
    Public Sub OpenDb()
        NewProgram()
        gobjCommDB.Xml初期設定.Xmlオラクル = TestConn
        Assert.True(gobjCommDB.pfcDBOpen())
        modMT2203.mcnnMate = gobjCommDB.mcnnMate
        gobjTenpo.mcnnMate = mcnnMate : gobjClass.mcnnMate = mcnnMate : gFrm集計明細.gcnnMate = mcnnMate
    End Sub

    ''' <summary>
    ''' Starts the program as Sub Main does, on fresh globals, and runs it until it ends; answer
    ''' handles every modal window, the print-range dialog first.
    ''' </summary>
    Public Sub RunProgram(ByVal answer As Action(Of Form))
        NewProgram()
        Answering(answer, AddressOf modMT2203.Main)
    End Sub

End Module
