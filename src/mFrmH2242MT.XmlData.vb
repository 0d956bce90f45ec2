' Declares a nested Structure whose fields are all strings, one per screen or report setting such
' as title, store, dates, classification levels, check and radio states, four header lines and
' printer; non-text values are stored as text.
Partial Class mFrmH2242MT
    Inherits System.Windows.Forms.Form

    '【P→R】専用構造体
    Public Structure XmlData
        ''' <summary>
        ''' Because XmlData is a Structure, assigning it copies every field, so changing a copy
        ''' leaves the source value unchanged.
        ''' </summary>
        Public Xml名称 As String
        Public Xmlタイトル As String
        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String
        Public Xml大分類 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml仕入先 As String
        Public Xmlメーカー As String
        Public Xml商品 As String
        Public Xml得意先 As String
        Public Xml担当者 As String
        Public Xmlクラス As String
        Public Xml委託 As String
        Public Xmlレポート As String
        Public Xmlレジ As String
        Public Xml品番 As String
        Public Xmlカラー As String
        Public Xmlサイズ As String
        Public Xml季節 As String
        Public Xml年月日 As String
        Public Xml年月日２ As String
        Public Xml年月日３ As String
        Public Xml年月日４ As String
        ''' <summary>
        ''' Check and radio states are stored as strings, so whatever reads them must convert the
        ''' text back itself.
        ''' </summary>
        Public Xmlチェック1 As String
        Public Xmlチェック2 As String
        Public Xmlチェック3 As String
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String
        ''' <summary>
        ''' Headers A to D give a report four separate header strings.
        ''' </summary>
        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String
        Public Xmlプリンター As String
    End Structure

End Class
