Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program as Sub Main does, on a thread of its own, and drives its forms from the test.
''' Tests run one at a time (one collection): the program's state is global.
''' </summary>
Public Module TestHost

    ''' <summary>
    ''' The program's folder is Application.StartupPath, which under the test host is the host's own
    ''' folder: its INI is made a link to the INI that the build copied beside the tests.
    ''' </summary>
    Public ReadOnly Property AppPath As String = fncAppPath()
    Public ReadOnly Property LayoutFile As String = IO.Path.Combine(AppPath, "INI", "MT2901_顧客企画実績表.xml")
    Public ReadOnly Property IniFile As String = IO.Path.Combine(AppPath, "INI", "初期設定.xml")
    Private mthd As Thread
    Private mblnShown As Boolean

    Private Function fncAppPath() As String
        Dim strOwn As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
        If Application.StartupPath <> strOwn Then
            Process.Start("ln", "-sfn """ & strOwn & "/INI"" """ & Application.StartupPath & "/INI""").WaitForExit()
        End If
        Return Application.StartupPath
    End Function

    ''' <summary>Starts the program and waits for the range screen.</summary>
    Public Sub StartProgram()
        mthd = New Thread(Sub()
                              gobjCommDB = New clsCommDB : gobjTenpo = New clsTenpo : gobjTanto = New clsTanto
                              gobjKmf = New clsKmf : gobjSname = New clsSname : gobjKikaMf = New clsKikaMf
                              gobjSystm = New clsSystm : mcnnMate = New NpgsqlConnection
                              gdtbTenpo = New DataTable : gdtbTanto = New DataTable : gdtbsname = New DataTable
                              gFrmプリント範囲 = New Frmプリント範囲.Frmプリント範囲 : gFrmMs_Get = New FrmMs_Get
                              AddHandler gFrmプリント範囲.Frmプリント範囲_ShownGo, Sub() mblnShown = True
                              mMT2901.Main()
                          End Sub)
        mblnShown = False
        mthd.SetApartmentState(ApartmentState.STA)
        mthd.IsBackground = True
        mthd.Start()
        WaitFor(Function() mblnShown)
        UI(gFrmプリント範囲, Sub() Application.DoEvents())
    End Sub

    ''' <summary>Waits for the program to end.</summary>
    Public Function Ended() As Boolean
        Return mthd.Join(20000)
    End Function

    Public Sub WaitFor(ByVal cond As Func(Of Boolean), Optional ByVal intMs As Integer = 20000)
        Dim sw = Stopwatch.StartNew()
        Do Until cond()
            If sw.ElapsedMilliseconds > intMs Then Throw New TimeoutException("waited in vain; open: " & String.Join(", ", Application.OpenForms.Cast(Of Form).Select(Function(f) f.GetType().Name & If(f.Visible, "+", "-") & " " & CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)))))
            Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>Runs f on the form's thread and returns its value.</summary>
    Public Function UI(Of T)(ByVal frm As Control, ByVal f As Func(Of T)) As T
        Return frm.Invoke(f)
    End Function

    Public Sub UI(ByVal frm As Control, ByVal a As Action)
        frm.Invoke(a)
    End Sub

    ''' <summary>Starts a on the form's thread without waiting (for what opens a modal form).</summary>
    Public Sub Post(ByVal frm As Control, ByVal a As Action)
        frm.BeginInvoke(a)
    End Sub

    ''' <summary>Waits for an open form of type T (other than those given) and returns it.</summary>
    Public Function WaitForm(Of T As Form)(ParamArray ByVal notThese() As Form) As T
        Dim frm As T = Nothing
        WaitFor(Function()
                    frm = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible AndAlso Not notThese.Contains(f))
                    Return frm IsNot Nothing
                End Function)
        Return frm
    End Function

    ''' <summary>The function-key panel of a form.</summary>
    Public Function KeyPanel(ByVal frm As Form) As cntFkeyPanel.cntFkeyPanel
        Return frm.Controls.OfType(Of cntFkeyPanel.cntFkeyPanel).First()
    End Function

    ''' <summary>Presses function key n on the form's key panel, without waiting.</summary>
    Public Sub PressKey(ByVal frm As Form, ByVal n As Integer)
        Post(frm, Sub() KeyPanel(frm).cntFkey_Down_Chk(n))
    End Sub

    ''' <summary>Waits for a message box, closes it and returns its text.</summary>
    Public Function WaitMessage() As String
        Dim frm As Form = Nothing
        WaitFor(Function()
                    frm = Application.OpenForms.OfType(Of Form).FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible)
                    Return frm IsNot Nothing
                End Function)
        Dim strText As String = frm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm)
        UI(frm, Sub() frm.Close())
        Return strText
    End Function

    ''' <summary>The text of message n of the message master.</summary>
    Public Function Msg(ByVal n As Integer) As String
        Return Sql("SELECT msg FROM msg WHERE no = " & n)
    End Function

    Public Function Sql(ByVal strSQL As String) As Object
        Using cnn As New NpgsqlConnection("Host=localhost;Port=5432;Database=mt2901;Username=mt2901;Password=mt2901")
            cnn.Open()
            Using cmd As New NpgsqlCommand(strSQL, cnn)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>Empties company 1's stores, staff, customers, promotions and sales.</summary>
    Public Sub ClearData()
        Sql("DELETE FROM tenpo WHERE kaisya = 1; DELETE FROM tanto WHERE kaisya = 1; DELETE FROM kmf WHERE kaisya = 1;" &
            "DELETE FROM kikamf WHERE kaisya = 1; DELETE FROM kikatr WHERE kaisya = 1; DELETE FROM urtzm WHERE kaisya = 1")
    End Sub

End Module
