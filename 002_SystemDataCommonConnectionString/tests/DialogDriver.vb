Imports Xunit

' Windows Forms state is per thread and the dialogs are modal, so the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the modal dialogs as a user would: a timer of the dialog's message loop finds the
''' next form that opens and acts on it.
''' </summary>
Friend Module DialogDriver

    Private oFailure As Exception
    Private ReadOnly oTimers As New List(Of Timer)

    Friend Sub OnNextForm(ByVal fMatch As Func(Of Form, Boolean), ByVal fAction As Action(Of Form))
        Dim oTimer As New Timer With {.Interval = 100}
        oTimers.Add(oTimer)
        AddHandler oTimer.Tick, Sub()
                                    Dim oForm As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso fMatch(f))
                                    If oForm Is Nothing Then Return
                                    oTimer.Stop()
                                    Try
                                        fAction(oForm)
                                    Catch ex As Exception
                                        oFailure = ex
                                        oForm.Close()
                                    End Try
                                End Sub
        oTimer.Start()
    End Sub

    ''' <summary>
    ''' Closes the next message box with the given caption and counts it.
    ''' </summary>
    Friend Sub OnNextMessageBox(ByVal sCaption As String, ByVal oSeen As List(Of String))
        OnNextForm(Function(f) f.Text = sCaption, Sub(f)
                                                     oSeen.Add(f.Text)
                                                     f.Close()
                                                 End Sub)
    End Sub

    ''' <summary>
    ''' Shows the dialog and runs fAction on its form with the current editor; fAction ends by
    ''' clicking OK or Cancel.
    ''' </summary>
    Friend Function ShowDialog(ByVal oDialog As DBConnectionDialog, ByVal fAction As Action(Of DBConnectionDialogForm, ConnectionEditorBase)) As DialogResult
        oFailure = Nothing
        ' A dialog still open after 60 s (say an unexpected message box) fails the test instead of
        ' hanging it.
        OnNextForm(Function(f) False, Nothing)
        Dim oWatchdog As Timer = oTimers.Last
        oWatchdog.Interval = 60000
        AddHandler oWatchdog.Tick, Sub()
                                       oFailure = New TimeoutException("dialog still open")
                                       For Each oForm As Form In Application.OpenForms.Cast(Of Form).Reverse.ToList
                                           oForm.Close()
                                       Next
                                   End Sub
        OnNextForm(Function(f) TypeOf f Is DBConnectionDialogForm,
                   Sub(f) fAction(CType(f, DBConnectionDialogForm), CType(f, DBConnectionDialogForm).BodyPanel.Controls.Cast(Of ConnectionEditorBase).FirstOrDefault()))
        Dim eResult As DialogResult = oDialog.ShowDialog()
        oTimers.ForEach(Sub(t) t.Dispose())
        oTimers.Clear()
        If oFailure IsNot Nothing Then Throw New Exception("dialog action failed", oFailure)
        Return eResult
    End Function

End Module
