Imports System.Reflection
Imports System.Text
Imports System.Threading
Imports System.Xml.Serialization
Imports H2242MT
Imports Mono.Data.Sqlite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>CommDB whose save dialog answers with strSaveAs (Nothing: cancelled).</summary>
Public Class TestCommDB
    Inherits CommDB.clsCommDB
    Public Shared strSaveAs As String

    Protected Overrides Function fncSaveDialog(ByVal dlg As SaveFileDialog) As DialogResult
        If strSaveAs Is Nothing Then Return DialogResult.Cancel
        dlg.FileName = strSaveAs
        Return DialogResult.OK
    End Function
End Class

''' <summary>Runs the program as Sub Main does, on a fresh database, settings file and screen definition.</summary>
Public Module TestHelper

    ''' <summary>Where the program looks for INI\ and DB\: its start-up folder (under the test host, the host's).</summary>
    Public ReadOnly strAppDir As String = Application.StartupPath
    Private ReadOnly strSampleDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample")
    Public ReadOnly strDefFile As String = Path.Combine(strAppDir, "INI", "H2242MT_品番詳細売上詳細表.xml")
    Public ReadOnly strIniFile As String = Path.Combine(strAppDir, "INI", "CommDB.xml")
    Public ReadOnly strOutDir As String = Path.Combine(Path.GetTempPath(), "H2242MT_test")
    Public ReadOnly ShiftJIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    ''' <summary>The texts of the message boxes the run showed (and the helper closed).</summary>
    Public lstMessage As New List(Of String)

    ''' <summary>A new database with the sample data, and the sample settings edited by subIni.</summary>
    Public Sub subPrepare(Optional ByVal strSQL As String = "", Optional ByVal subIni As Action(Of CommDB.cls初期設定) = Nothing)
        Directory.CreateDirectory(Path.Combine(strAppDir, "INI"))
        Dim strDB As String = Path.Combine(strAppDir, "DB", "H2242MT.db")
        Directory.CreateDirectory(Path.GetDirectoryName(strDB))
        If File.Exists(strDB) Then File.Delete(strDB)
        Using cnn As New SqliteConnection("Data Source=" & strDB)
            cnn.Open()
            For Each strText As String In {File.ReadAllText(Path.Combine(strSampleDir, "schema.sql")), File.ReadAllText(Path.Combine(strSampleDir, "sample.sql")), strSQL}
                If strText = "" Then Continue For
                Using cmd As New SqliteCommand(strText, cnn)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        Dim xs As New XmlSerializer(GetType(CommDB.cls初期設定))
        Dim ini As CommDB.cls初期設定
        Using r As New StreamReader(Path.Combine(strSampleDir, "CommDB.xml"))
            ini = CType(xs.Deserialize(r), CommDB.cls初期設定)
        End Using
        If subIni IsNot Nothing Then subIni(ini)
        Using w As New StreamWriter(strIniFile, False, Encoding.UTF8)
            xs.Serialize(w, ini)
        End Using
        If File.Exists(strDefFile) Then File.Delete(strDefFile)
        If Directory.Exists(strOutDir) Then Directory.Delete(strOutDir, True)
        Directory.CreateDirectory(strOutDir)
    End Sub

    ''' <summary>The settings file as the program left it.</summary>
    Public Function fncIni() As CommDB.cls初期設定
        Using r As New StreamReader(strIniFile)
            Return CType(New XmlSerializer(GetType(CommDB.cls初期設定)).Deserialize(r), CommDB.cls初期設定)
        End Using
    End Function

    ''' <summary>Rewrites the screen definition (the program writes the default one at its first start).</summary>
    Public Sub subDefEdit(ByVal fnc As Func(Of String, String))
        File.WriteAllText(strDefFile, fnc(File.ReadAllText(strDefFile, ShiftJIS)), ShiftJIS)
    End Sub

    ''' <summary>
    ''' Starts the program (on its own UI thread) and, once the condition screen is shown, runs subScreen on it.
    ''' Every other window that opens is handed to fncDialog first; message boxes it leaves are closed and their
    ''' text kept in lstMessage. Returns False when the condition screen never opened.
    ''' </summary>
    Public Function fncRun(ByVal subScreen As Action(Of Frmプリント範囲.mFrmプリント範囲), Optional ByVal fncDialog As Func(Of Form, Boolean) = Nothing) As Boolean
        Dim exError As Exception = Nothing
        Dim blnShown As Boolean = False
        Dim t As New Thread(
            Sub()
                Try
                    subReset()
                    Dim frmScreen As Frmプリント範囲.mFrmプリント範囲 = gFrmプリント範囲
                    Dim blnRan As Boolean = False
                    ' Ready once the program's own start handlers (added before the screen opened) have returned.
                    AddHandler frmScreen.Shown, Sub() AddHandler frmScreen.Frmプリント範囲_Disp_New_Go, Sub() blnShown = True
                    ' The steps start once the screen is up with no dialog of its start still open.
                    Dim subStep As Action = Sub()
                                                If blnRan Or Not blnShown OrElse fncDialogOpen() Then Exit Sub
                                                blnRan = True
                                                ' Outside the tick: Mono does not tick a timer again while its Tick runs.
                                                frmScreen.BeginInvoke(New Action(Sub()
                                                                                     Try
                                                                                         subScreen(frmScreen)
                                                                                     Catch ex As Exception
                                                                                         exError = ex
                                                                                         Application.Exit()
                                                                                     End Try
                                                                                 End Sub))
                                            End Sub
                    Dim frmMain As New mFrmH2242MT
                    Using tmr As New System.Windows.Forms.Timer With {.Interval = 150}
                        AddHandler tmr.Tick, Sub()
                                                 subDialogs(fncDialog)
                                                 subStep()
                                             End Sub
                        tmr.Start()
                        ' Application.Run on a test thread can miss the quit of the program that closed inside
                        ' the condition screen's loop, so the messages are pumped here until the form is gone.
                        frmMain.Show()
                        Do Until frmMain.IsDisposed
                            Application.DoEvents()
                            Thread.Sleep(10)
                        Loop
                    End Using
                Catch ex As Exception
                    exError = ex
                End Try
            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        If Not t.Join(180000) Then Throw New TimeoutException("the program did not end")
        If exError IsNot Nothing Then Throw New Exception("run failed: " & exError.ToString(), exError)
        Return blnShown
    End Function

    Private Function fncDialogOpen() As Boolean
        Return Application.OpenForms.Cast(Of Form).Any(Function(f) f.Visible And Not (TypeOf f Is mFrmH2242MT Or TypeOf f Is Frmプリント範囲.mFrmプリント範囲))
    End Function

    Private Sub subDialogs(ByVal fncDialog As Func(Of Form, Boolean))
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
            If TypeOf frm Is mFrmH2242MT Or TypeOf frm Is Frmプリント範囲.mFrmプリント範囲 Or Not frm.Visible Then Continue For
            If fncDialog IsNot Nothing AndAlso fncDialog(frm) Then Continue For
            If frm.GetType().Name = "MessageBoxForm" Then
                lstMessage.Add(String.Join("|", frm.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).
                    Where(Function(f) f.FieldType Is GetType(String)).Select(Function(f) CStr(f.GetValue(frm)))))
                frm.Close()
            End If
        Next
    End Sub

    ''' <summary>The globals as a new process has them.</summary>
    Private Sub subReset()
        gobjCommDB = New TestCommDB
        gobjTenpo = New MsGet.clsTenpo
        gobjBumon = New MsGet.clsBumon
        gobjTanto = New MsGet.clsTanto
        gobjSystm = New MsGet.clsSystm
        gobjSname = New MsGet.clsSname
        gobjEigyo = New MsGet.clsEigyo
        gFrmMs_Get = New MsGet.FrmMs_Get
        gFrm集計明細 = New Frm集計明細.mFrm集計明細
        gFrmプリント範囲 = New Frmプリント範囲.mFrmプリント範囲
        gobj日付管理 = New 日付管理.cls日付管理
        gobjPassWord = New CommDB.FrmPassWord
        mcnnMate = New SqliteConnection
        gdtbMain = New DataTable
        gdtbkyaku = New DataTable
        gdtbTenpo = New DataTable
        gdtbsname = New DataTable
        ReDim gudt項目Data(23)
        ReDim gudtチェックボックス項目Data(3)
        ReDim gudtラジオボックス項目Data(3)
        ReDim gudt帳票ヘッダー項目Data(4)
        ReDim gudtCommandData(5)
        gintCS_Type = 0
        gintRbnFlag1 = 0
        gintRbnFlag2 = 0
        lstMessage.Clear()
    End Sub

    ''' <summary>Presses function key intKey (13-24: Shift+F1-F12) on the condition screen.</summary>
    Public Sub subKey(ByVal frm As Frmプリント範囲.mFrmプリント範囲, ByVal intKey As Integer)
        frm.CntFP.cntFkey_Down_Chk(intKey)
    End Sub

    ''' <summary>A private member of the main form, for the rules that only the form reaches.</summary>
    Public Function fncCall(ByVal frm As mFrmH2242MT, ByVal strName As String, ParamArray objArg() As Object) As Object
        Return GetType(mFrmH2242MT).GetMethod(strName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(frm, objArg)
    End Function

    ''' <summary>The CSV's lines (Shift_JIS).</summary>
    Public Function fncCSV(ByVal strFile As String) As String()
        Return File.ReadAllLines(strFile, ShiftJIS)
    End Function

    ''' <summary>The text of the condition screen's message line.</summary>
    Public Function fncMsg(ByVal frm As Frmプリント範囲.mFrmプリント範囲) As String
        Return frm.CntFP.mcntFPstrMsg
    End Function

End Module
