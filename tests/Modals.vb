Imports System.Windows.Forms
Imports System.Reflection

''' <summary>
''' Answers the modal message boxes and file dialogs that open while it is in use, from a timer
''' that ticks inside their modal loop: each message box gets the next DialogResult given (OK once
''' the next answer is no DialogResult) and its text is kept; each file dialog gets the next path
''' typed and confirmed, or is cancelled when the next answer is no path.
''' </summary>
Friend Class Modals
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly answers As Queue(Of Object)
    Private WithEvents timer As New Timer With {.Interval = 50}

    Public Sub New(ParamArray answers() As Object)
        Me.answers = New Queue(Of Object)(answers)
        timer.Start()
    End Sub

    Private Shared Function Field(ByVal owner As Object, ByVal name As String) As Object
        Dim t As Type = owner.GetType()
        While t.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic) Is Nothing
            t = t.BaseType
        End While
        Return t.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(owner)
    End Function

    Private Sub Answer() Handles timer.Tick
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            Select Case form.GetType().Name
                Case "MessageBoxForm"
                    Messages.Add(CStr(Field(form, "msgbox_text")))
                    form.DialogResult = If(answers.Count > 0 AndAlso TypeOf answers.Peek() Is DialogResult, CType(answers.Dequeue(), DialogResult), DialogResult.OK)
                Case "DialogForm"
                    Dim dialog As Object = Field(form, "owner")
                    If answers.Count = 0 OrElse TypeOf answers.Peek() IsNot String Then
                        CType(Field(dialog, "cancelButton"), Button).PerformClick()
                    Else
                        CType(Field(dialog, "fileNameComboBox"), ComboBox).Text = CStr(answers.Dequeue())
                        CType(Field(dialog, "openSaveButton"), Button).PerformClick()
                    End If
            End Select
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class
