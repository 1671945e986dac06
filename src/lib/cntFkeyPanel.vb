Namespace cntFkeyPanel

    ''' <summary>
    ''' 画面下部のファンクションキー(F1～F12)、メッセージ行、進捗バー。配列の添字はキー番号(1～24)
    ''' </summary>
    Public Class cntFkeyPanel
        Inherits UserControl
        ''' <summary>
        ''' Sized 0 to 24, but only 1 to 12 have buttons. Element 0 is not used for a key.
        ''' </summary>
        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String
        ' 0 最大値, 1 現在値
        Public mcntFPintPbar(1) As Integer
        ''' <summary>
        ''' Carries the key number. It is raised only through cntFkey_Down_Chk, so only enabled keys
        ''' produce it.
        ''' </summary>
        Public Event cntFkey_Down(ByVal e As Integer)
        ''' <summary>
        ''' True on MouseEnter and False on MouseLeave, with the key number.
        ''' </summary>
        Public Event cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer)
        ''' <summary>
        ''' Index 0 stays Nothing. The buttons are 1 to 12, matching the key numbers.
        ''' </summary>
        Private ReadOnly mbtnFkey(12) As Button
        Private ReadOnly mlblMsg As New Label With {.Location = New Point(10, 8), .Size = New Size(640, 20)}
        Private ReadOnly mpbr As New ProgressBar With {.Location = New Point(660, 6), .Size = New Size(340, 20)}

        Sub New()
            Size = New Size(1012, 100)
            Controls.Add(mlblMsg)
            Controls.Add(mpbr)
            For intI = 1 To 12
                ' Each key is 83 pixels to the right of the previous one, so F1 starts at 6 and
                ' F12 at 919, ending at 999 within the 1012 width. Tag carries the key number to
                ' the handlers.
                mbtnFkey(intI) = New Button With {.Location = New Point(6 + (intI - 1) * 83, 34), .Size = New Size(80, 60), .Tag = intI}
                ' The click goes through the enabled check instead of raising the event directly.
                AddHandler mbtnFkey(intI).Click, Sub(sender, e) cntFkey_Down_Chk(sender.Tag)
                AddHandler mbtnFkey(intI).MouseEnter, Sub(sender, e) RaiseEvent cntFkey_Mouse(True, sender.Tag)
                AddHandler mbtnFkey(intI).MouseLeave, Sub(sender, e) RaiseEvent cntFkey_Mouse(False, sender.Tag)
                Controls.Add(mbtnFkey(intI))
            Next
        End Sub

        Public Sub mcntFP_Init()
            ' ReDim without Preserve resets all flags to False, so every key is disabled and blank
            ' until the caller fills the arrays and calls cntsubFP_Disp(1).
            ReDim mcntFPintF_FUNC(24), mcntFPstrL_NAME(24), mcntFPstrB_NAME(24), mcntFPcolBColor(24), mcntFPcolFColor(24), mcntFPintPbar(1)
            mcntFPstrMsg = ""
            cntsubFP_Disp(1)
            cntsubFP_Disp(5)
            cntsubFP_Disp(6)
        End Sub

        ' 1 キー, 5 メッセージ, 6 進捗バーを表示する
        Public Sub cntsubFP_Disp(ByVal intKBN As Integer)
            Select Case intKBN
                Case 1
                    For intI = 1 To 12
                        With mbtnFkey(intI)
                            .Text = mcntFPstrL_NAME(intI) & vbCrLf & mcntFPstrB_NAME(intI)
                            ' Setting the fields alone changes nothing on screen. cntsubFP_Disp
                            ' must be called with the matching code.
                            .Enabled = mcntFPintF_FUNC(intI)
                            .BackColor = mcntFPcolBColor(intI)
                            .ForeColor = mcntFPcolFColor(intI)
                        End With
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                Case 6
                    ' Maximum is set first because the Value setter throws when outside Minimum to
                    ' Maximum. For example, maximum 10 with value 11 throws.
                    mpbr.Maximum = mcntFPintPbar(0)
                    mpbr.Value = mcntFPintPbar(1)
            End Select
        End Sub

        ' 有効なキーなら cntFkey_Down を起こす
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            ' Numbers above 24 throw. Keys 13 to 24 can raise the event when flagged, even though
            ' they have no button.
            If mcntFPintF_FUNC(intKey) Then RaiseEvent cntFkey_Down(intKey)
        End Sub
    End Class
End Namespace
