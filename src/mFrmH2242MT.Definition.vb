' Loads the screen layout definition for this report form from an XML file, creating a default
' file when none exists, and copies its comma-separated entries into shared item, checkbox, radio
' and report-header arrays. subXml_画面定義_Read picks the path and deserializes the file into
' mXml画面定義 with the shared Shift_JIS encoding and serializer. When the file is absent, it instead
' calls subXML_NoFile to fill and write defaults. Both paths end in subXml_to_項目Data, which splits
' each string on commas and hands the pieces, with a fixed target index, to per-kind conversion
' routines, finishing with the command string. subCommand_処理 works afterwards on the print-range
' form's second radio group and reads values that must already be set there and in
' gudtCommandData.
Imports System.IO
Imports System.Xml.Serialization

Partial Public Class mFrmH2242MT
    Inherits System.Windows.Forms.Form

    'Xmlファイル項目定義
    '   共通メイン定義Xmlファイル
    Private mstr画面定義_File As String = "\INI\H2242MT_品番詳細売上詳細表.xml"
    ''' <summary>
    ''' The same encoding is used for both reading and writing, so the Japanese captions in a
    ''' default file written here read back unchanged.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' One serializer built for XmlData serves both the read and the write path, so mXml画面定義 has to
    ''' stay a type that this serializer can handle.
    ''' </summary>
    Private serializer As New XmlSerializer(GetType(XmlData))


    Private mblnBumonFree_Get As Boolean = False
    Private mblnMakerFree_Get As Boolean = False
    Private mblnkisetFree_Get As Boolean = False

    Public Sub New()

        InitializeComponent()

    End Sub

    '************************************************************************************************
    '* Module名      : サブルーチン Command項目の処理
    '*
    '*
    '************************************************************************************************
    Private Sub subCommand_処理()

        ' Acts only when none of the eight options in the print-range form's second radio group is
        ' checked and that group's flag is 1; any existing selection is left untouched.
        With gFrmプリント範囲.gudtラジオボックス項目Data(2)
            If .mblnchkNm1_Chk = False And
                .mblnchkNm2_Chk = False And
                .mblnchkNm3_Chk = False And
                .mblnchkNm4_Chk = False And
                .mblnchkNm5_Chk = False And
                .mblnchkNm6_Chk = False And
                .mblnchkNm7_Chk = False And
                .mblnchkNm8_Chk = False Then
                If .mintFlag = 1 Then
                    ' Empty, non-numeric, zero, 6 and any other number all select option 6, while
                    ' 1 through 5 select the matching option. For example, a command of "3" checks
                    ' option 3, and "9" falls through to the Else branch and checks option 6.
                    If gudtCommandData(1).mstrConnand = vbNullString Then
                        .mblnchkNm6_Chk = True       'Commandがない場合売上金額項目を表示
                    ElseIf IsNumeric(gudtCommandData(1).mstrConnand) = False Then
                        .mblnchkNm6_Chk = True       'Commandがない場合売上金額項目を表示
                    ElseIf (CInt(gudtCommandData(1).mstrConnand)) = 0 Then
                        .mblnchkNm6_Chk = True       'Commandがない場合売上金額項目を表示
                    ElseIf (CInt(gudtCommandData(1).mstrConnand)) = 1 Then
                        .mblnchkNm1_Chk = True
                    ElseIf (CInt(gudtCommandData(1).mstrConnand)) = 2 Then
                        .mblnchkNm2_Chk = True
                    ElseIf (CInt(gudtCommandData(1).mstrConnand)) = 3 Then
                        .mblnchkNm3_Chk = True
                    ElseIf (CInt(gudtCommandData(1).mstrConnand)) = 4 Then
                        .mblnchkNm4_Chk = True
                    ElseIf (CInt(gudtCommandData(1).mstrConnand)) = 5 Then
                        .mblnchkNm5_Chk = True
                    ElseIf (CInt(gudtCommandData(1).mstrConnand)) = 6 Then
                        .mblnchkNm6_Chk = True
                    Else
                        .mblnchkNm6_Chk = True
                    End If
                End If
            End If
        End With

    End Sub

    '************************************************************************************************
    '* Module名     : Xml画面定義ファイル読込
    '*
    '*
    '************************************************************************************************
    Private Sub subXml_画面定義_Read()

        ' When gintSYS_TYPE is 1, the system directory is tried first, with a fallback to the
        ' application path if the file is not there; every other type goes straight to the
        ' application path. The relative name already starts with a backslash and is appended
        ' directly.
        With gobjCommDB
            If .gintSYS_TYPE = 1 Then
                mstrXml画面定義_File = .mstrSYSTEM_DIR & mstr画面定義_File
                ' If the file is in neither place, the path stays at the application directory, so
                ' that is where subXML_NoFile writes the default file.
                If File.Exists(mstrXml画面定義_File) = False Then
                    mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
                End If
            Else
                mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
            End If
        End With

        If File.Exists(mstrXml画面定義_File) = True Then
            ' The reader is opened before the Try block, and both the success path and the Catch
            ' close it.
            Dim f As New StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                ' Deserialize returns Object, so this assignment converts the result to the type
                ' of mXml画面定義.
                mXml画面定義 = serializer.Deserialize(f)
                f.Close()

                ' Conversion runs inside the same Try block, so a failure while converting a read
                ' file also ends in the message and the form closing.
                subXml_to_項目Data()

            Catch ex As Exception
                With gobjCommDB
                    ' The message is shown only when FncGET_MSG reports success for code 90/90;
                    ' the form closes either way.
                    If .FncGET_MSG(90, 90) Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                f.Close()
                ' The form is closed because no layout could be applied.
                Me.Close()
            End Try

        Else
            ' With no file present, defaults are written and then converted straight from memory
            ' rather than read back.
            subXML_NoFile()
            subXml_to_項目Data()
        End If


    End Sub

    '************************************************************************************************
    '* Module名      : Xml画面定義ファイルが無い場合Xmlファイル生成
    '*
    '*
    '************************************************************************************************
    Private Sub subXML_NoFile()

        ' This header names the comma-separated columns that every item string below follows.
        ' Field 0 is a placeholder ("Dummy"), so real values start at index 1 after Split.
        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        ' The item strings are listed in the same order as their target indexes 0 to 23 in
        ' subXml_to_項目Data, from the title down to the fourth date.
        mXml画面定義.Xmlタイトル = "Dummy,           ,0000,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,品番詳細別売上詳細表                                    ,                  ,"
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ,0001,003,0220,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0001,000,0220,0176,0002,0001,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000007,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Dummy,基準日付*:     ,0001,001,0220,0202,0003,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000088888888,0000000010,00000000,基準日付を設定してください。                               ,                  ,"
        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0265,0000,0000,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:         ,0000,005,0220,0265,0000,0000,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Dummy,部門*:      　 ,0000,006,0220,0315,0000,0000,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0220,0386,0000,0000,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = "Dummy,ブランド*: ,0001,008,0220,0252,0004,0001,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,ブランドを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,010,0220,0415,0000,0000,0101,00001,0000,商品　　              ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0000,012,0220,0554,0000,0000,0022,00001,0000,得意先　              ,000000001,0000000000000,0000000999999,0000000005,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0220,0234,0000,0000,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0000,009,0220,0256,0000,0000,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml委託 = "Dummy,ランク設定 :   ,0000,019,0220,0480,0000,0000,0999,00001,0001,　　                  ,000000001,0000000000070,0000000000090,0000000002,00000000,ＡＢランクの累積構成比を設定してください。　             　,                  ,"
        mXml画面定義.Xmlレポート = "Dummy,客層 :     ,0000,015,0220,0256,0000,0000,0999,00001,0000,客層　　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,客層を設定してください。　０－９９９９  　　               ,                  ,"
        mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0000,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"
        ' This entry's InitFrom column is blank and its InitTo column holds letters, whereas the
        ' other item strings use digit strings there.
        mXml画面定義.Xml品番 = "Dummy,品番*: 　　　　,0001,021,0220,0302,0005,0001,0030,00001,0000,品番番号　            ,000000001,                ,zzzzzzzzzzzzzzz,0000000015,00000000,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
        mXml画面定義.Xmlカラー = "Dummy,カラー*: 　　,0000,021,0220,0436,0000,0000,1308,00001,0000,カラー　　            ,000000001,0000000000000,0000000000999,0000000003,00000001,カラー番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xmlサイズ = "Dummy,サイズ*: 　　,0000,021,0220,0486,0000,0000,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xml季節 = "Dummy,シーズン*: 　　,0000,021,0220,0160,0000,0001,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000000009,0000000001,00000001,シーズン番号を設定してください。　　　　　　　　　　　　   ,                  ,"
        mXml画面定義.Xml年月日 = "Dummy,  仕入期間*: ,0000,001,0220,0215,0000,0001,0900,00001,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,仕入対象期間を設定してください。                           ,                  ,"
        mXml画面定義.Xml年月日２ = "Dummy,売上期間*: ,0000,001,0220,0265,0000,0001,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,売上対象期間を設定してください。                           ,                  ,"
        mXml画面定義.Xml年月日３ = "Dummy,年月日３*: ,0000,001,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日４ = "Dummy,年月日４*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"

        ' Checkbox and radio strings use a separate layout. After the placeholder come a flag, the
        ' group caption, X, Y, width and height, then eight groups of four fields (flag, X, Y,
        ' caption), which fills indexes 1 to 38 in subチェックボックス定義変換処理.
        mXml画面定義.Xmlチェック1 = "Dummy,1,プリント店舗,220,520,700,062,2,100,024,個別店舗,2,400,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6            ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlチェック2 = "Dummy,0,０を印字する,220,500,590,062,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7,0,588,014,box8,"
        ' The first field reads "Use" instead of "Dummy", but index 0 is never read, so it has no
        ' effect.
        mXml画面定義.Xmlチェック3 = "Use  ,1,前年売上のみ ,020,520,190,062,1,040,024,表示しない ,0,388,024,NotUse  ,0,588,024,NotUse  ,0,788,024,NotUse  ,0,588,024,NotUse  ,0,588,024,box6    ,0,588,014,box7,0,588,014,box8,"

        ' Radio strings follow the same 39-field layout as the checkboxes; the leading full-width
        ' space sits in the ignored index 0.
        mXml画面定義.Xmlラジオ1 = "　Dummy,1,詳細項目　　,220,450,700,062,1,100,024,カラー  ,1,250,024,サイズ  ,2,400,024,ｶﾗｰ+ｻｲｽﾞ,1,550,024,ｻｲｽﾞ+ｶﾗｰ,0,040,130,在庫数　,0,040,155,在庫額　        ,0,040,180,粗利益率,0,040,205,粗利益額,"
        mXml画面定義.Xmlラジオ2 = "　Dummy,1,期間指定    ,020,114,190,300,1,040,040,日 次   ,1,040,080,週      ,1,040,120,月　次  ,1,040,160,４半期  ,1,040,200,年　次  ,1,040,240,期間指定        ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlラジオ3 = "　Dummy,0,横軸項目    ,820,360,180,250,1,040,030,売上数  ,1,040,055,売上額  ,1,040,080,仕入数  ,1,040,105,仕入額  ,1,040,130,在庫数　,1,040,155,在庫額　        ,1,040,180,粗利益率,1,040,205,粗利益額,"


        ' Report header strings are plain lists of column captions, with a placeholder at index 0
        ' and trailing empty entries.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,売上数量  ,売上客数,売上金額,粗利益,予算,部門,売上数量,客点数,客数,売上金額,客単価,点単価,粗利額,粗利率,売上予算対比,部門名称,構成比,前年比,構成比,前年比,構成比,値引金額,前年比,構成比,前年比,粗利予算対比,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,          ,売上数量,客点数  ,客数    ,      　,売上金額,客単価  ,点単価  ,粗利額  ,粗利率  ,売上予算対比,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,品番      ,前年対比,構成比　,前年対比,構成比　,前年対比,        ,構成比　,前年対比,構成比　,粗利予算対比,店舗,ブランド,品番,カラー,サイズ,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        ' An empty printer name is stored and is later copied as-is into gstrPrinterNm.
        mXml画面定義.Xmlプリンター = ""

        ' The writer overwrites any existing file (append is False) at the path chosen by
        ' subXml_画面定義_Read, using the same Shift_JIS encoding the reader expects.
        Dim f As New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        serializer.Serialize(f, mXml画面定義)
        f.Close()

    End Sub

    '************************************************************************************************
    '* Module名      : Xml項目定義ファイルからデータへ変換前処理
    '*
    '*
    '************************************************************************************************
    Private Sub subXml_to_項目Data()

        ' Item 0's home value is set to 14 before any entry is converted.
        gudt項目Data(0).mintHome = 14


        ' One array is reused for every Split; each call below receives the fields of the string
        ' split just before it.
        Dim strData() As String
        strData = Split(mXml画面定義.Xmlタイトル, ",")
        ' Each string is paired with a fixed index into the item arrays, so adding or reordering
        ' an entry means keeping these index arguments in step.
        Call sub各項目定義変換処理(strData, 0)

        strData = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xml年月, ",")
        Call sub各項目定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xml日付, ",")
        Call sub各項目定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xml大分類, ",")
        Call sub各項目定義変換処理(strData, 4)

        strData = Split(mXml画面定義.Xml分類, ",")
        Call sub各項目定義変換処理(strData, 5)

        strData = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(strData, 6)

        strData = Split(mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(strData, 7)

        strData = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(strData, 8)

        strData = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(strData, 9)

        strData = Split(mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(strData, 10)

        strData = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(strData, 11)

        strData = Split(mXml画面定義.Xmlクラス, ",")
        Call sub各項目定義変換処理(strData, 12)

        strData = Split(mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(strData, 13)

        strData = Split(mXml画面定義.Xmlレポート, ",")
        Call sub各項目定義変換処理(strData, 14)

        strData = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(strData, 15)

        strData = Split(mXml画面定義.Xml品番, ",")
        Call sub各項目定義変換処理(strData, 16)

        strData = Split(mXml画面定義.Xmlカラー, ",")
        Call sub各項目定義変換処理(strData, 17)

        strData = Split(mXml画面定義.Xmlサイズ, ",")
        Call sub各項目定義変換処理(strData, 18)

        strData = Split(mXml画面定義.Xml季節, ",")
        Call sub各項目定義変換処理(strData, 19)

        strData = Split(mXml画面定義.Xml年月日, ",")
        Call sub各項目定義変換処理(strData, 20)

        strData = Split(mXml画面定義.Xml年月日２, ",")
        Call sub各項目定義変換処理(strData, 21)

        strData = Split(mXml画面定義.Xml年月日３, ",")
        Call sub各項目定義変換処理(strData, 22)

        strData = Split(mXml画面定義.Xml年月日４, ",")
        Call sub各項目定義変換処理(strData, 23)

        strData = Split(mXml画面定義.Xmlチェック1, ",")
        Call subチェックボックス定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xmlチェック2, ",")
        Call subチェックボックス定義変換処理(strData, 2)

        ' The third checkbox group is converted only when its string is not empty and item 0's
        ' flag is 0. Comparing with vbNullString is true for both an empty string and Nothing.
        ' Item 0 is filled by the title conversion above, so this check must stay after it.
        If mXml画面定義.Xmlチェック3 = vbNullString Then
        Else
            If gudt項目Data(0).mintFlag = 0 Then
                strData = Split(mXml画面定義.Xmlチェック3, ",")
                Call subチェックボックス定義変換処理(strData, 3)
            End If
        End If

        ' The three radio strings are handed to the radio conversion with indexes 1 to 3, using
        ' the same field layout as the checkboxes.
        strData = Split(mXml画面定義.Xmlラジオ1, ",")
        Call subラジオボックス定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xmlラジオ2, ",")
        Call subラジオボックス定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xmlラジオ3, ",")
        Call subラジオボックス定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 4)

        ' The printer name is copied even when empty, as in the default file.
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' The command string is converted last, after all layout data is in place.
        strData = Split(mstrCommand, ",")
        Call subＣｏｍｍａｎｄ項目定義変換処理(strData)
    End Sub

    '************************************************************************************************
    '* Module名      : Xml項目定義ファイルからデータへ変換
    '*
    '*
    '************************************************************************************************
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)


        ' Fills one checkbox group from a split string by fixed position, so a string with fewer
        ' than 39 fields throws IndexOutOfRangeException. Numbers with leading zeros parse
        ' normally; for example, "062" becomes 62.
        With gudtチェックボックス項目Data(intI)
            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)
            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))
            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))
            ' Each flag field is read twice: CBool makes any nonzero number True here, and the
            ' checks further down also mark the box as checked when the value is exactly 2.
            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            ' Captions are trimmed because the definition strings pad them with spaces, as in
            ' "box3    ".
            .mstrchkNm1 = Trim(strData(10))
            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = Trim(strData(14))
            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = Trim(strData(18))
            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = Trim(strData(22))
            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = Trim(strData(26))
            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = Trim(strData(30))
            .mblnchkNm7Flag = CBool(strData(31))
            .mintchkNm7_X = CInt(strData(32))
            .mintchkNm7_Y = CInt(strData(33))
            .mstrchkNm7 = Trim(strData(34))
            .mblnchkNm8Flag = CBool(strData(35))
            .mintchkNm8_X = CInt(strData(36))
            .mintchkNm8_Y = CInt(strData(37))
            .mstrchkNm8 = Trim(strData(38))

            ' These lines only ever set a box to checked and never clear one, so a checked state
            ' that is already set survives a flag other than 2. In Xmlチェック1, for example, fields 7
            ' and 11 are "2", so boxes 1 and 2 get both Flag and Chk set; field 15 is "0", so box
            ' 3 gets neither.
            If CInt(strData(7)) = 2 Then .mblnchkNm1_Chk = True
            If CInt(strData(11)) = 2 Then .mblnchkNm2_Chk = True
            If CInt(strData(15)) = 2 Then .mblnchkNm3_Chk = True
            If CInt(strData(19)) = 2 Then .mblnchkNm4_Chk = True
            If CInt(strData(23)) = 2 Then .mblnchkNm5_Chk = True
            If CInt(strData(27)) = 2 Then .mblnchkNm6_Chk = True
            If CInt(strData(31)) = 2 Then .mblnchkNm7_Chk = True
            If CInt(strData(35)) = 2 Then .mblnchkNm8_Chk = True

        End With

    End Sub

End Class
