Imports System.Reflection

''' <summary>
''' Answers the message boxes that a test's path shows on this thread, with the given button,
''' confirms its common dialogs (typing FileName in a file dialog), and keeps their texts.
''' </summary>
Public Class MessageBoxCatcher
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Public FileName As String
    Private ReadOnly m_answer As DialogResult
    Private WithEvents m_timer As New Timer With {.Interval = 100}

    Public Sub New(Optional ByVal answer As DialogResult = DialogResult.OK)
        m_answer = answer
        m_timer.Start()
    End Sub

    Private Sub m_timer_Tick(sender As Object, e As EventArgs) Handles m_timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType.Name = "MessageBoxForm" Then
                Texts.Add(CStr(f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.DialogResult = m_answer
            ElseIf f.GetType.Name = "DialogForm" AndAlso f.AcceptButton IsNot Nothing Then
                ' a common dialog, such as the print or save dialog: confirmed with its own button
                Texts.Add(f.Text)
                If FileName IsNot Nothing Then
                    Dim controlli As New List(Of Control) From {f}
                    For i As Integer = 0 To Integer.MaxValue
                        If i >= controlli.Count Then Exit For
                        controlli.AddRange(controlli(i).Controls.Cast(Of Control))
                    Next
                    controlli.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = FileName
                End If
                f.AcceptButton.PerformClick()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_timer.Dispose()
    End Sub
End Class
