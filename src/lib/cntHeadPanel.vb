Namespace cntHaedPanel

    ''' <summary>
    ''' 画面上部の見出し: 0 処理名, 1 プログラムID, 2 バージョン, 3・4 店舗, 5・6 端末, 7・8 担当者番号, 9 担当者名
    ''' </summary>
    Public Class cntHeadPanel
        Inherits UserControl
        Public mcntHP_NAME(9) As String
        Private ReadOnly mlbl(9) As Label

        Sub New()
            Size = New Size(1012, 96)
            BackColor = Color.SteelBlue
            ForeColor = Color.White
            ' Positions by label index: 0 at top centre, 1 and 2 stacked at the left, and 3 to 9
            ' along one row at y 64.
            Dim intX() As Integer = {250, 10, 10, 10, 90, 260, 340, 510, 580, 650}
            Dim intY() As Integer = {12, 12, 36, 64, 64, 64, 64, 64, 64, 64}
            For intI = 0 To 9
                mlbl(intI) = New Label With {.Location = New Point(intX(intI), intY(intI)), .AutoSize = True, .Font = New Font(Font.FontFamily, 11)}
                Controls.Add(mlbl(intI))
            Next
            ' Only the processing name gets the large bold font; the other labels stay at 11
            ' points.
            mlbl(0).Font = New Font(Font.FontFamily, 18, FontStyle.Bold)
        End Sub

        Public Sub mcntHP_Init()
            ' Clears every name to Nothing, then redraws, so all ten labels go blank.
            ReDim mcntHP_NAME(9)
            mcntHP_Disp()
        End Sub

        ''' <summary>
        ''' Must be called after changing mcntHP_NAME; writing the array alone does not update the
        ''' labels.
        ''' </summary>
        Public Sub mcntHP_Disp()
            For intI = 0 To 9
                mlbl(intI).Text = mcntHP_NAME(intI)
            Next
        End Sub
    End Class
End Namespace
