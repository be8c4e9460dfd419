Imports System.Reflection

''' <summary>
''' Answers a dialog that the program opens modally, as a user would, once it shows.
''' </summary>
Public Module Dialogs
    Private ReadOnly _waiting As New List(Of Timer)

    ''' <summary>A test that failed before its dialog opened leaves no answer for the next one.</summary>
    Public Sub ForgetAnswers()
        _waiting.ForEach(Sub(t) t.Stop())
        _waiting.Clear()
    End Sub

    ''' <summary>A form is visible while its Load handler still runs; it counts as shown once Mono raised Shown.</summary>
    Public Sub WhenShown(Of T As Form)(answer As Action(Of T), Optional match As Func(Of T, Boolean) = Nothing)
        Dim shownRaised = GetType(Form).GetField("shown_raised", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim timer As New Timer With {.Interval = 200}
        _waiting.Add(timer)
        AddHandler timer.Tick,
            Sub()
                Dim form = Application.OpenForms.OfType(Of T)().LastOrDefault(Function(f) f.Visible AndAlso CBool(shownRaised.GetValue(f)) AndAlso (match Is Nothing OrElse match(f)))
                If form IsNot Nothing Then
                    timer.Stop()
                    answer(form)
                End If
            End Sub
        timer.Start()
    End Sub

    ''' <summary>Answers the next message box with the button named, noting its text.</summary>
    Public Sub WhenMessage(button As String, Optional texts As List(Of String) = Nothing)
        WhenShown(Of Form)(
            Sub(box)
                texts?.Add(CStr(Field(box, "msgbox_text")))
                CType(Field(box, "buttons"), Button()).First(Function(b) b IsNot Nothing AndAlso b.Text.Replace("&", "") = button).PerformClick()
            End Sub, Function(f) f.GetType().Name = "MessageBoxForm")
    End Sub

    Public Function Field(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function
End Module
