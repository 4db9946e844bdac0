''' <summary>
''' Test helpers shared by both parts' tests: answering the modal boxes that the code opens, and
''' letting the message loop run while waiting.
''' </summary>
Friend Module ModalBoxes

    ''' <summary>
    ''' Answers the modal boxes (MsgBox, InputBox) opened while thisAction runs: types thisInput
    ''' into the box's text field, if it has one, and presses OK. Returns the captions answered.
    ''' </summary>
    Friend Function AnswerBoxes(ByVal thisAction As Action, Optional ByVal thisInput As String = Nothing) As List(Of String)
        Dim aAnswered As New List(Of String)
        Dim aTimer As New Timer With {.Interval = 100}
        AddHandler aTimer.Tick, Sub()
                                    For Each aForm As Form In Application.OpenForms.Cast(Of Form).ToList
                                        If Not aForm.Modal Then Continue For
                                        aAnswered.Add(aForm.Text)
                                        Dim aOK As Button = Nothing
                                        For Each aControl As Control In AllControls(aForm)
                                            If TypeOf aControl Is TextBox AndAlso thisInput IsNot Nothing Then aControl.Text = thisInput
                                            If TypeOf aControl Is Button AndAlso aControl.Text.Replace("&", "") = "OK" Then aOK = CType(aControl, Button)
                                        Next
                                        If aOK IsNot Nothing Then aOK.PerformClick() Else aForm.Close()
                                    Next
                                End Sub
        aTimer.Start()
        Try
            thisAction()
        Finally
            aTimer.Stop()
            aTimer.Dispose()
        End Try
        Return aAnswered
    End Function

    Private Iterator Function AllControls(ByVal thisParent As Control) As IEnumerable(Of Control)
        For Each aControl As Control In thisParent.Controls
            Yield aControl
            For Each aChild As Control In AllControls(aControl)
                Yield aChild
            Next
        Next
    End Function

    ''' <summary>
    ''' Lets the message loop run until thisCondition holds, for at most thisSeconds.
    ''' </summary>
    Friend Function WaitFor(ByVal thisCondition As Func(Of Boolean), Optional ByVal thisSeconds As Integer = 10) As Boolean
        Dim aEnd As Date = Date.Now.AddSeconds(thisSeconds)
        While Date.Now < aEnd
            Application.DoEvents()
            If thisCondition() Then Return True
            Threading.Thread.Sleep(20)
        End While
        Return thisCondition()
    End Function
End Module
