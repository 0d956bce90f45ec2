' Stand-in for the maker's common module CommDB (gobjCommDB): the settings file INI\CommDB.xml,
' the database (a SQLite file in place of Oracle), messages, the save dialog of the CSV/PDF
' export, the log and the print serial. Written from what H2242MT calls.
Imports System.Text
Imports System.Xml.Serialization

Namespace CommDB

    ''' <summary>The settings file INI\CommDB.xml, one text field a setting.</summary>
    Public Class cls初期設定
        Public Xml会社 As String
        Public Xml店舗 As String
        Public Xml名称 As String
        Public Xml端末 As String
        Public Xml端末名称 As String
        Public Xml担当者 As String
        Public Xml複数起動 As String
        Public Xmlオラクル As String = ""
        Public XmlCSV_READ_PATH As String
        Public XmlCSV_READ_PATHLast As String
        Public XmlCSV_READ_Last As String
        Public XmlCSV_WRITE_PATH As String
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlCSV_WRITE_Last As String
        Public XmlEXCEL_PATH As String
        Public XmlPDF_PATH As String
        Public XmlLOG_PATH As String = "LOG"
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
        Public Xml下代表示 As String
        Public XmlTotalPage As String
        Public Xml画面解像度 As String
    End Class

    Public Class clsCommDB

        Private Shared mobjShift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
        Private Shared mobjSerializer As New XmlSerializer(GetType(cls初期設定))

        Public Xml初期設定 As New cls初期設定
        Public mstrPATH As String = ""
        Public gintSYS_TYPE As Integer
        Public mstrSYSTEM_DIR As String = ""
        Public mcnnMate As SqliteConnection

        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        Public mstrMsg_1 As String = ""
        Public mintPrintSEQ_999 As Integer

        Public mstrCSV_Write_Title As String
        Public mstrCSV_Write_Path As String
        Public mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter As String
        Public mstrCSV_Write_Filter_Chk As String
        Public mstrCSV_Write_File_Name As String = ""
        Public mintCSV_Write_Status As Integer

        Private Function fnc設定File() As String
            Return Path.Combine(mstrPATH, "INI", "CommDB.xml")
        End Function

        ''' <summary>Reads the settings file; False when it is missing or unreadable.</summary>
        Public Function pfc共通開始(ByVal objOwner As Object) As Boolean
            If Not File.Exists(fnc設定File()) Then Return False
            Try
                Using f As New StreamReader(fnc設定File(), Encoding.UTF8)
                    Xml初期設定 = CType(mobjSerializer.Deserialize(f), cls初期設定)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Writes the settings back.</summary>
        Public Sub psb共通終了()
            Using f As New StreamWriter(fnc設定File(), False, Encoding.UTF8)
                mobjSerializer.Serialize(f, Xml初期設定)
            End Using
        End Sub

        ''' <summary>Opens the database file named by Xmlオラクル (relative to mstrPATH); False when missing.</summary>
        Public Function pfcDBOpen() As Boolean
            Dim strFile As String = Path.Combine(mstrPATH, Xml初期設定.Xmlオラクル.Replace("\"c, Path.DirectorySeparatorChar))
            If Not File.Exists(strFile) Then Return False
            Try
                mcnnMate = New SqliteConnection("Data Source=" & strFile & ";FailIfMissing=True")
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>The database clock: mintSYSDATE yyyyMMdd, mintSYSDATE_Time HHmmss.</summary>
        Public Function pfcGetSysdate() As Boolean
            Dim strNow As String = CStr(fncSQL_Scalar(mcnnMate, "SELECT strftime('%Y%m%d%H%M%S', 'now', 'localtime')"))
            mintSYSDATE = CInt(strNow.Substring(0, 8))
            mintSYSDATE_Time = CInt(strNow.Substring(8))
            Return True
        End Function

        ''' <summary>Message intNo into mstrMsg_1; False when the message does not exist.</summary>
        Public Function FncGET_MSG(ByVal intNo As Integer, ByVal intNo2 As Integer) As Boolean
            Dim objMsg As Object = fncSQL_Scalar(mcnnMate, "SELECT MSG FROM MESSAGE WHERE MSGNO = @p0", intNo)
            If objMsg Is Nothing Then Return False
            mstrMsg_1 = CStr(objMsg)
            Return True
        End Function

        ''' <summary>The save dialog of the CSV and PDF exports. Status 0 saved, 1 cancelled, 2 error.</summary>
        Public Function pfcCSV_Write_Main() As Boolean
            mintCSV_Write_Status = 2
            Try
                Using dlg As New SaveFileDialog
                    dlg.Title = mstrCSV_Write_Title
                    dlg.FileName = mstrCSV_Write_Name
                    dlg.Filter = mstrCSV_Write_Filter
                    If mstrCSV_Write_Path <> "" AndAlso Directory.Exists(mstrCSV_Write_Path) Then dlg.InitialDirectory = mstrCSV_Write_Path
                    If fncSaveDialog(dlg) <> DialogResult.OK Then
                        mintCSV_Write_Status = 1
                        Return False
                    End If
                    mstrCSV_Write_File_Name = dlg.FileName
                End Using
                If Not mstrCSV_Write_File_Name.ToUpper.EndsWith(mstrCSV_Write_Filter_Chk.ToUpper) Then
                    mstrCSV_Write_File_Name &= mstrCSV_Write_Filter_Chk.ToLower
                End If
                mstrCSV_Write_Path = Path.GetDirectoryName(mstrCSV_Write_File_Name)
                File.WriteAllBytes(mstrCSV_Write_File_Name, New Byte() {})
                mintCSV_Write_Status = 0
                Return True
            Catch ex As Exception
                mintCSV_Write_Status = 2
                Return False
            End Try
        End Function

        ''' <summary>Shows the save dialog; a test answers it by overriding this.</summary>
        Protected Overridable Function fncSaveDialog(ByVal dlg As SaveFileDialog) As DialogResult
            Return dlg.ShowDialog()
        End Function

        ''' <summary>Appends strData in Shift_JIS to the chosen file, a line end added when blnLine.</summary>
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnLine As Boolean, ByVal strData As String) As Boolean
            Try
                File.AppendAllText(mstrCSV_Write_File_Name, strData & If(blnLine, vbCrLf, ""), mobjShift_JIS)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>A dated line into LOG_yyyyMMdd.log of the log folder.</summary>
        Public Sub psbログ出力(ByVal strLog As String)
            Dim strDir As String = Path.Combine(mstrPATH, Xml初期設定.XmlLOG_PATH.Replace("\"c, Path.DirectorySeparatorChar))
            Directory.CreateDirectory(strDir)
            File.AppendAllText(Path.Combine(strDir, "LOG_" & Format(Now, "yyyyMMdd") & ".log"),
                               Format(Now, "yyyy/MM/dd HH:mm:ss") & "," & strLog & vbCrLf, Encoding.UTF8)
        End Sub

        ''' <summary>The next print serial of the company into mintPrintSEQ_999.</summary>
        Public Function pfcGetRrinrSEQ_999() As Boolean
            fncSQL_Scalar(mcnnMate, "UPDATE PRINTSEQ SET SEQ = SEQ + 1 WHERE KAISYA = @p0", CInt(Xml初期設定.Xml会社))
            mintPrintSEQ_999 = CInt(fncSQL_Scalar(mcnnMate, "SELECT SEQ FROM PRINTSEQ WHERE KAISYA = @p0", CInt(Xml初期設定.Xml会社)))
            Return True
        End Function

    End Class

    ''' <summary>Parameterised SQL on the stand-in database: @p0, @p1 ... take the values in order.</summary>
    Public Module modSQL

        Private Function fncCommand(ByVal cnn As SqliteConnection, ByVal strSQL As String, ByVal objPara() As Object) As SqliteCommand
            Dim cmd As New SqliteCommand(strSQL, cnn)
            For i As Integer = 0 To objPara.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, objPara(i))
            Next
            Return cmd
        End Function

        Public Function fncSQL_Scalar(ByVal cnn As SqliteConnection, ByVal strSQL As String, ByVal ParamArray objPara() As Object) As Object
            Using cmd As SqliteCommand = fncCommand(cnn, strSQL, objPara)
                Dim obj As Object = cmd.ExecuteScalar()
                Return If(IsDBNull(obj), Nothing, obj)
            End Using
        End Function

        Public Function fncSQL_Table(ByVal cnn As SqliteConnection, ByVal strSQL As String, ByVal ParamArray objPara() As Object) As DataTable
            Dim dtb As New DataTable
            Using cmd As SqliteCommand = fncCommand(cnn, strSQL, objPara), rdr As SqliteDataReader = cmd.ExecuteReader()
                dtb.Load(rdr)
            End Using
            Return dtb
        End Function

    End Module

    ''' <summary>Screen settings of the preview (gobj画面) by the settings' Xml画面解像度.</summary>
    Public Class cls画面
        Public Pint画面解像度 As Integer
        Public PintStartPosition As Integer
        Public PintFrmWidth As Integer
        Public PintFrmHeight As Integer
        Public PintVewWidth As Integer
        Public PintVewHeight As Integer
        Public PdecZoom As Decimal

        Public Sub sub画面Check()
            Select Case Pint画面解像度
                Case 1      ' 1280 x 1024
                    PintStartPosition = 0 : PintFrmWidth = 1270 : PintFrmHeight = 980 : PdecZoom = 1.0D
                Case 2      ' 800 x 600
                    PintStartPosition = 1 : PintFrmWidth = 800 : PintFrmHeight = 600 : PdecZoom = 0.6D
                Case Else   ' 1024 x 768
                    PintStartPosition = 0 : PintFrmWidth = 1016 : PintFrmHeight = 740 : PdecZoom = 0.8D
            End Select
            PintVewWidth = PintFrmWidth - 16
            PintVewHeight = PintFrmHeight - 40
        End Sub
    End Class

    ''' <summary>The password dialog (gobjPassWord): the number typed goes to mintPassWord, -1 when not a number.</summary>
    Public Class FrmPassWord
        Inherits Form

        Public mintPassWord As Integer = -1
        Private WithEvents txtPassWord As New TextBox With {.Location = New Point(20, 40), .Width = 200, .PasswordChar = "*"c}
        Private WithEvents btnOK As New Button With {.Text = "OK", .Location = New Point(230, 38), .DialogResult = DialogResult.OK}

        Public Sub New()
            Text = "パスワード"
            ClientSize = New Size(320, 90)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            Controls.Add(New Label With {.Text = "パスワードを入力して下さい。", .Location = New Point(20, 14), .AutoSize = True})
            Controls.Add(txtPassWord)
            Controls.Add(btnOK)
            AcceptButton = btnOK
        End Sub

        Private Sub FrmPassWord_Shown(sender As Object, e As EventArgs) Handles Me.Shown
            txtPassWord.Text = ""
            txtPassWord.Focus()
        End Sub

        Private Sub FrmPassWord_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
            If DialogResult = DialogResult.OK AndAlso IsNumeric(txtPassWord.Text) Then
                mintPassWord = CInt(txtPassWord.Text)
            Else
                mintPassWord = -1
            End If
        End Sub

    End Class

End Namespace
