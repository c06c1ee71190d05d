Imports System.Reflection
''' <summary>
''' Answers the modal windows that the code under test opens. While it lives, a timer on the test's
''' thread records the text of each message box in Messages and presses its first button (OK or
''' Yes); any other modal form is handed to onForm, which must close it.
''' </summary>
Public NotInheritable Class ModalWatcher
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly mOnForm As Action(Of Form)
    Private ReadOnly mTimer As New Timer With {.Interval = 100}
    Private ReadOnly mHandedOn As New HashSet(Of Form)

    Public Sub New(Optional ByVal onForm As Action(Of Form) = Nothing)
        mOnForm = onForm
        AddHandler mTimer.Tick, AddressOf Answer
        mTimer.Start()
    End Sub

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        For Each form As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not form.Modal OrElse Not form.Visible Then Continue For
            Dim text As FieldInfo = form.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If text IsNot Nothing Then
                Messages.Add(CStr(text.GetValue(form)))
                Dim buttons As FieldInfo = form.GetType().GetField("buttons", BindingFlags.NonPublic Or BindingFlags.Instance)
                CType(buttons.GetValue(form), Button())(0).PerformClick()
            ElseIf mOnForm IsNot Nothing AndAlso mHandedOn.Add(form) Then
                ' Later, so that a message box the form opens is answered by the next tick.
                form.BeginInvoke(mOnForm, form)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mTimer.Dispose()
    End Sub
End Class
