Imports System.Reflection

''' <summary>
''' Answers message boxes and the modal dialogs a test names, as a user would. A Windows Forms
''' timer on the UI thread keeps ticking inside a modal loop; each tick looks for the message box
''' form of Mono's MessageBox (which VB's MsgBox shows), records its text and closes it with the
''' next answer of Answers (OK when none is left), and hands a named dialog to the test's action.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Answers As New Queue(Of DialogResult)

    Private ReadOnly actions As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly handled As New HashSet(Of Form)
    Private WithEvents timer As New Timer With {.Interval = 50}

    Private Shared ReadOnly messageBoxForm As Type = GetType(MessageBox).GetNestedType("MessageBoxForm", BindingFlags.NonPublic)
    Private Shared ReadOnly messageText As FieldInfo = messageBoxForm.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)

    Public Sub New()
        timer.Start()
    End Sub

    ''' <summary>When a form of type T shows modally, runs answer on it (which fills it and closes it).</summary>
    Public Sub OnDialog(Of T As Form)(answer As Action(Of T))
        actions(GetType(T)) = Sub(f) answer(DirectCast(f, T))
    End Sub

    Private Sub timer_Tick(sender As Object, e As EventArgs) Handles timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Visible OrElse Not f.Modal OrElse handled.Contains(f) Then Continue For
            If f.GetType() Is messageBoxForm Then
                handled.Add(f)
                Messages.Add(CStr(messageText.GetValue(f)))
                f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
            ElseIf actions.ContainsKey(f.GetType()) Then
                handled.Add(f)
                actions(f.GetType())(f)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub

End Class
