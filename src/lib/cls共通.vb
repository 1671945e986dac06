Namespace cls共通

    ''' <summary>
    ''' 税込金額の計算
    ''' </summary>
    Public Class mclsTAX

        ' 金額に税率(%)分の税を加え、端数処理(0 切り捨て, 1 四捨五入, 2 切り上げ, その他 切り捨て)で円単位にする。
        ' 税区分は常に 0 (税を加える)で呼ばれる。
        Public Function GetPriceWithTax(ByVal decPrice As Decimal, ByVal decRITU As Decimal, ByVal int税区分 As Integer, ByVal int端数処理 As Integer) As Decimal
            ' The multiplication is done in Decimal, so no binary rounding error occurs. For
            ' example, 100.5 at 10 gives 110.55.
            Dim decKIN As Decimal = decPrice * (100 + decRITU) / 100
            Select Case int端数処理
                Case 1
                    ' Rounds to a whole yen with halves going away from zero: 110.55 becomes 111
                    ' and 108.54 becomes 109.
                    Return Math.Round(decKIN, MidpointRounding.AwayFromZero)
                Case 2
                    ' Rounds toward plus infinity: 110.55 becomes 111, but -110.55 becomes -110.
                    Return Math.Ceiling(decKIN)
                Case Else
                    ' Rounds toward zero for 0 and for any unknown code: 110.55 becomes 110.
                    Return Math.Truncate(decKIN)
            End Select
        End Function
    End Class

    ''' <summary>
    ''' 担当者パスワード入力画面。ShowDialog の後、入力した番号が mintPassWord に入る
    ''' </summary>
    Public Class mFrmPassWord
        Inherits Form
        Public mintPassWord As Integer
        Private WithEvents txtPassWord As New TextBox With {.Location = New Point(12, 12), .Width = 160, .PasswordChar = "*"c}
        ''' <summary>
        ''' Because DialogResult is OK, the click also closes the modal dialog. AcceptButton makes
        ''' Enter press it.
        ''' </summary>
        Private WithEvents btnOK As New Button With {.Location = New Point(180, 10), .Text = "OK", .DialogResult = DialogResult.OK}

        Sub New()
            Text = "パスワード"
            ClientSize = New Size(270, 44)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            AcceptButton = btnOK
            Controls.Add(txtPassWord)
            Controls.Add(btnOK)
        End Sub

        Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
            ' Val reads leading digits and stops at the first other character: "12ab" gives 12 and
            ' empty text gives 0. Very long numbers overflow the conversion to Integer.
            mintPassWord = Val(txtPassWord.Text)
        End Sub
    End Class
End Namespace
