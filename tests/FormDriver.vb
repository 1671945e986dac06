Imports System.Reflection
Imports System.Threading

''' <summary>
''' Starts the program's form on a UI thread of its own, as its Sub Main does, presses its keys and
''' answers its dialogs as a user would.
''' </summary>
Friend Module FormDriver
    ' What to do with each dialog that opens, in order; Messages gets the text of each message box.
    Friend ReadOnly Answers As New Queue(Of Action(Of Form))
    Friend ReadOnly Messages As New List(Of String)

    Friend Sub RunForm(ByVal test As Action(Of mFrmH8423NE))
        Dim err As Exception = Nothing
        Dim th As New Thread(
            Sub()
                Dim tmr As New Windows.Forms.Timer With {.Interval = 100}
                AddHandler tmr.Tick, AddressOf AnswerDialog
                tmr.Start()
                Try
                    ' A new start of the program: the module's objects and table as its initializer leaves them.
                    Messages.Clear()
                    Answers.Clear()
                    gdtbCSV = Nothing
                    gobjCommDB = New clsCommDB.mclsCommDB
                    gobjTanto = New clsTANTO.mclsTANTO
                    gobjPassWord = New cls共通.mFrmPassWord
                    Dim frm As New mFrmH8423NE
                    frm.Show()
                    test(frm)
                    If Not frm.IsDisposed Then frm.Close()
                    Application.DoEvents()
                Catch ex As Exception
                    err = ex
                End Try
                tmr.Dispose()
            End Sub)
        th.SetApartmentState(ApartmentState.STA)
        th.Start()
        th.Join()
        If err IsNot Nothing Then Throw New Exception(err.ToString())
    End Sub

    Friend Sub Press(ByVal frm As Form, ByVal key As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm, {New KeyEventArgs(key)})
    End Sub

    ' Types the file's path into the file dialog and presses Enter.
    Friend Function ChooseFile(ByVal strPath As String) As Action(Of Form)
        Return Sub(dlg)
                   Descendants(dlg).OfType(Of ComboBox).First(Function(cbo) cbo.DropDownStyle = ComboBoxStyle.DropDown).Text = strPath
                   dlg.AcceptButton.PerformClick()
               End Sub
    End Function

    Friend Function Click(ByVal strButton As String) As Action(Of Form)
        Return Sub(dlg) Descendants(dlg).OfType(Of Button).First(Function(btn) btn.Text = strButton).PerformClick()
    End Function

    Private Function Descendants(ByVal ctl As Control) As IEnumerable(Of Control)
        Return ctl.Controls.Cast(Of Control).SelectMany(Function(child) {child}.Concat(Descendants(child)))
    End Function

    Private Sub AnswerDialog(sender As Object, e As EventArgs)
        Dim dlg As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(frm) frm.Modal AndAlso frm.Visible)
        If dlg Is Nothing Then Return
        Dim fldText As FieldInfo = dlg.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        If fldText IsNot Nothing Then Messages.Add(fldText.GetValue(dlg))
        If Answers.Count > 0 Then Answers.Dequeue()(dlg) Else Click("OK")(dlg)
    End Sub
End Module
