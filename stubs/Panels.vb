' Stand-ins for the maker's common controls: the function-key panel (cntFkeyPanel86), the
' header panel (cntHaedPanel86) and the input box NnsTextBox.
Namespace cntFkeyPanel86

    ''' <summary>24 function keys (13-24 are Shift+F1-F12), a message line and a progress bar.</summary>
    Public Class cntFkeyPanel86
        Inherits UserControl

        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String = ""
        Public mcntFPintPbar(1) As Integer

        Public Event cntFkey_Down(ByVal e As Integer)

        Private mlblMsg As New Label With {.Location = New Point(2, 2), .Size = New Size(560, 18), .ForeColor = Color.Blue}
        Private mpgbBar As New ProgressBar With {.Location = New Point(570, 2), .Size = New Size(220, 16)}
        Private mbtnKey(24) As Button

        Public Sub New()
            Size = New Size(796, 99)
            Controls.Add(mlblMsg)
            Controls.Add(mpgbBar)
            For i As Integer = 1 To 24
                Dim intKey As Integer = i
                mbtnKey(i) = New Button With {.Location = New Point(2 + ((i - 1) Mod 12) * 66, 22 + ((i - 1) \ 12) * 38), .Size = New Size(64, 36), .TabStop = False}
                AddHandler mbtnKey(i).Click, Sub() cntFkey_Down_Chk(intKey)
                Controls.Add(mbtnKey(i))
            Next
            mcntFP_Init()
        End Sub

        Public Sub mcntFP_Init()
            For i As Integer = 0 To 24
                mcntFPintF_FUNC(i) = False
                mcntFPstrL_NAME(i) = ""
                mcntFPstrB_NAME(i) = ""
                mcntFPcolBColor(i) = SystemColors.Control
                mcntFPcolFColor(i) = Color.Black
            Next
            mcntFPstrMsg = ""
        End Sub

        ''' <summary>1 the keys, 5 the message, 6 the progress bar (mcntFPintPbar(0) maximum, (1) value).</summary>
        Public Sub cntsubFP_Disp(ByVal intKbn As Integer)
            Select Case intKbn
                Case 1
                    For i As Integer = 1 To 24
                        mbtnKey(i).Text = If(i > 12 And mcntFPstrL_NAME(i) <> "", "S-", "") & Trim(mcntFPstrL_NAME(i)) & vbCrLf & mcntFPstrB_NAME(i)
                        mbtnKey(i).BackColor = mcntFPcolBColor(i)
                        mbtnKey(i).ForeColor = mcntFPcolFColor(i)
                        mbtnKey(i).Enabled = mcntFPintF_FUNC(i)
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                Case 6
                    mpgbBar.Maximum = Math.Max(mcntFPintPbar(0), 1)
                    mpgbBar.Value = Math.Max(0, Math.Min(mcntFPintPbar(1), mpgbBar.Maximum))
            End Select
            Refresh()
        End Sub

        ''' <summary>Raises cntFkey_Down for key intKey when it is enabled.</summary>
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            If intKey >= 1 And intKey <= 24 AndAlso mcntFPintF_FUNC(intKey) Then RaiseEvent cntFkey_Down(intKey)
        End Sub
    End Class

End Namespace

Namespace cntHaedPanel86

    ''' <summary>The header: 0 title, 1 program ID, 2 version, 3-8 store, terminal and staff, 11 printer.</summary>
    Public Class cntHeadPanel86
        Inherits UserControl

        Public mcntHP_NAME(11) As String
        Private mlblTitle As New Label With {.Location = New Point(10, 8), .Size = New Size(520, 32), .Font = New Font(FontFamily.GenericSansSerif, 16, FontStyle.Bold)}
        Private mlblPGM As New Label With {.Location = New Point(540, 8), .Size = New Size(250, 18), .TextAlign = ContentAlignment.TopRight}
        Private mlblInfo As New Label With {.Location = New Point(10, 50), .Size = New Size(780, 20)}

        Public Sub New()
            Size = New Size(800, 80)
            BackColor = Color.LightSteelBlue
            Controls.AddRange(New Control() {mlblTitle, mlblPGM, mlblInfo})
            mcntHP_Init()
        End Sub

        Public Sub mcntHP_Init()
            For i As Integer = 0 To 11
                mcntHP_NAME(i) = ""
            Next
        End Sub

        Public Sub mcntHP_Disp()
            mlblTitle.Text = mcntHP_NAME(0)
            mlblPGM.Text = mcntHP_NAME(1) & "  " & mcntHP_NAME(2)
            mlblInfo.Text = mcntHP_NAME(3) & mcntHP_NAME(4) & "   " & mcntHP_NAME(5) & mcntHP_NAME(6) & "   " &
                            mcntHP_NAME(7) & mcntHP_NAME(8) & "   " & mcntHP_NAME(11)
        End Sub
    End Class

End Namespace

Namespace NnsTextBox

    ''' <summary>The maker's input box; a TextBox.</summary>
    Public Class NnsTextBox
        Inherits TextBox
    End Class

End Namespace
