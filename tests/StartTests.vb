Imports H2242MT

''' <summary>Job 1 (start) and job 7 (staff number, exit), and the rules of the start.</summary>
Public Class StartTests

    <Fact>
    Public Sub Start_WritesTheDefinitionAndShowsItsScreen()
        subPrepare()
        Dim strHead() As String = Nothing
        ' fncRun returns True only when the condition screen actually opened.
        Dim blnShown As Boolean = fncRun(Sub(frm)
                                             strHead = frm.CntHP.mcntHP_NAME
                                             Assert.True(frm.txt店舗From.Visible And frm.txt品番to.Visible And frm.txtメーカーFrom.Visible)
                                             Assert.False(frm.txt部門From.Visible)
                                             ' The month field holds a seven-character value in
                                             ' the form "yyyy/MM".
                                             Assert.Equal("2026/11".Length, frm.txt年月From.Text.Length)
                                             Assert.Equal(Format(Today, "yyyy/MM/dd"), frm.txt日付From.Text)
                                             Assert.True(frm.rbn1_3.Checked)
                                             Assert.True(frm.rbn2_6.Checked)
                                             Assert.True(frm.chk1_1.Checked And frm.chk1_2.Checked And frm.chk3_1.Visible)
                                             Assert.False(frm.chk3_1.Checked)
                                             ' F5, F8, Shift+F1 and Shift+F5 must all be enabled
                                             ' at start.
                                             Assert.True(frm.Fkey(5) And frm.Fkey(8) And frm.Fkey(13) And frm.Fkey(17))
                                             subKey(frm, 1)
                                         End Sub)
        Assert.True(blnShown)
        Assert.True(File.Exists(strDefFile))
        ' Header entry 2 is not checked; the rest are the title, program, store, terminal and a
        ' staff number padded to five digits.
        Assert.Equal({"品番詳細別売上詳細表", "H2242MT", "店舗番号:", "1", "端末番号:", "1", "担当者:", "00001"},
                     {strHead(0), strHead(1), strHead(3), strHead(4), strHead(5), strHead(6), strHead(7), strHead(8)})
    End Sub

    <Fact>
    Public Sub Exit_SavesStaffPaddedAndClosesTheDatabase()
        subPrepare()
        fncRun(Sub(frm)
                   ' The staff number is set to 42 and the exit must save it padded as "00042".
                   frm.glngIni担当者 = 42
                   subKey(frm, 1)
               End Sub)
        Assert.Equal("00042", fncIni().Xml担当者)
        Assert.Equal(ConnectionState.Closed, mcnnMate.State)
    End Sub

    <Theory>
    <InlineData("3", 3)>
    <InlineData("1", 1)>
    <InlineData("", 6)>
    <InlineData("x", 6)>
    <InlineData("7", 6)>
    <InlineData("2.5", 2)>
    Public Sub CommandArgument_PresetsThePeriodRadio(ByVal strArg As String, ByVal intBox As Integer)
        ' Calls the command handler directly on a new main form, without starting the program.
        Dim frmMain As New mFrmH2242MT
        gFrmプリント範囲 = New Frmプリント範囲.mFrmプリント範囲
        ReDim gFrmプリント範囲.gudtラジオボックス項目Data(3)
        ' Only radio group 2 is flagged, and that is the one the command argument presets.
        gFrmプリント範囲.gudtラジオボックス項目Data(2).mintFlag = 1
        gudtCommandData(1).mstrConnand = strArg
        fncCall(frmMain, "subCommand_処理")
        Dim udt As Frmプリント範囲.udtボックス項目Data = gFrmプリント範囲.gudtラジオボックス項目Data(2)
        Dim blnChk() As Boolean = {udt.mblnchkNm1_Chk, udt.mblnchkNm2_Chk, udt.mblnchkNm3_Chk, udt.mblnchkNm4_Chk, udt.mblnchkNm5_Chk, udt.mblnchkNm6_Chk}
        ' Counts position from 1: the checked box's index plus one; an argument of "", "x" or "7"
        ' falls back to box 6.
        Assert.Equal(intBox, Array.IndexOf(blnChk, True) + 1)
        ' Exactly one box in the group may end up checked.
        Assert.Equal(1, blnChk.Count(Function(b) b))
    End Sub

    <Theory>
    <InlineData(0, 0, 1)>
    <InlineData(1, 0, 2)>
    <InlineData(0, 1, 3)>
    <InlineData(1, 1, 4)>
    Public Sub ColourAndSizeTypes_GiveTheCSType(ByVal intColor As Integer, ByVal intSize As Integer, ByVal intCS As Integer)
        ' Colour and size switches are VALUE1 of SNAME 999/49 and 999/50.
        subPrepare("UPDATE SNAME SET VALUE1 = " & intColor & " WHERE MAIN = 999 AND SUB = 49; UPDATE SNAME SET VALUE1 = " & intSize & " WHERE MAIN = 999 AND SUB = 50;")
        fncRun(Sub(frm) subKey(frm, 1))
        Assert.Equal(intCS, gintCS_Type)
    End Sub

    <Fact>
    Public Sub SupplierSwitch_WithSupplierItemOff_WarnsAndEnds()
        ' Switch 999/330 set to 1 makes the program use "GSIIRE", and with the supplier item off
        ' in the definition the start ends with a warning that names it.
        subPrepare("UPDATE SNAME SET VALUE1 = 1 WHERE MAIN = 999 AND SUB = 330;")
        Dim blnShown As Boolean = fncRun(Sub(frm) subKey(frm, 1))
        Assert.False(blnShown)
        Assert.Equal("GSIIRE", gstr_GMAKER)
        Assert.Contains(lstMessage, Function(s) s.Contains("[ 仕入先 ]"))
    End Sub

    <Fact>
    Public Sub BrandItemOff_WarnsAndEnds_FreeSelectionDoesNot()
        subPrepare()
        fncRun(Sub(frm) subKey(frm, 1))
        ' Flag 0000 turns the brand item off, which stops the start; flag 0010 (free selection)
        ' lets it start.
        subDefEdit(Function(s) s.Replace("ブランド*: ,0001,", "ブランド*: ,0000,"))
        Assert.False(fncRun(Sub(frm) subKey(frm, 1)))
        Assert.Contains(lstMessage, Function(s) s.Contains("[ ブランド ]"))
        subDefEdit(Function(s) s.Replace("ブランド*: ,0000,", "ブランド*: ,0010,"))
        Assert.True(fncRun(Sub(frm) subKey(frm, 1)))
    End Sub

    <Fact>
    Public Sub UnreadableDefinition_ShowsMessage90()
        subPrepare()
        ' A truncated definition with no closing tag, which the program cannot read.
        File.WriteAllText(strDefFile, "<XmlData><Xml店舗>broken</Xml店舗>")
        fncRun(Sub(frm) subKey(frm, 1))
        Assert.Contains(lstMessage, Function(s) s.Contains("画面定義ファイルが読めません。"))
    End Sub

End Class
