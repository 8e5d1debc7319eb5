''' <summary>
''' Runs a form as a host program does (Application.Run) and feeds it one step per timer tick, so
''' that keys and clicks reach the controls through the message loop, and a step can answer the
''' dialog that an earlier step opened. Keys go in with SendKeys, clicks with xdotool.
''' </summary>
Module Ui
    Public Sub Run(ByVal frmHost As Form, ByVal ParamArray actSteps() As Action)
        Dim excFailure As Exception = Nothing
        Dim lstTimers As New List(Of Timer)
        Dim StartStep As Action(Of Integer) = Nothing
        StartStep = Sub(iStep)
                        ' A timer of its own for each step still fires while an earlier step waits
                        ' in a modal dialog.
                        Dim tmrStep As New Timer With {.Interval = 150}
                        lstTimers.Add(tmrStep)
                        AddHandler tmrStep.Tick, Sub()
                                                     tmrStep.Stop()
                                                     If excFailure IsNot Nothing OrElse iStep = actSteps.Length Then
                                                         ' The dialogs close one a tick, the newest first, then the host form.
                                                         If Application.OpenForms.Count > 0 Then
                                                             StartStep(iStep)
                                                             Application.OpenForms(Application.OpenForms.Count - 1).Close()
                                                         End If
                                                         Return
                                                     End If
                                                     StartStep(iStep + 1)
                                                     Try
                                                         actSteps(iStep)()
                                                     Catch ex As Exception
                                                         excFailure = ex
                                                     End Try
                                                 End Sub
                        tmrStep.Start()
                    End Sub
        AddHandler frmHost.Shown, Sub() StartStep(0)
        Application.Run(frmHost)
        lstTimers.ForEach(Sub(tmrStep) tmrStep.Dispose())
        If excFailure IsNot Nothing Then Throw excFailure
    End Sub

    Public Sub Press(ByVal sKeys As String)
        SendKeys.Send(sKeys)
    End Sub

    Public Sub Click(ByVal ctlTarget As Control, Optional ByVal ptAt As Point? = Nothing)
        Dim ptScreen As Point = ctlTarget.PointToScreen(If(ptAt, New Point(ctlTarget.Width \ 2, ctlTarget.Height \ 2)))
        Process.Start("xdotool", String.Format("mousemove {0} {1} click 1", ptScreen.X, ptScreen.Y)).WaitForExit()
    End Sub

    Public Sub Hover(ByVal ctlTarget As Control)
        Dim ptScreen As Point = ctlTarget.PointToScreen(New Point(ctlTarget.Width \ 2, ctlTarget.Height \ 2))
        Process.Start("xdotool", String.Format("mousemove {0} {1} sleep 0.1 mousemove_relative 1 1", ptScreen.X, ptScreen.Y)).WaitForExit()
    End Sub

    Public Sub ClickRow(ByVal dgGrid As DataGridView, ByVal iRow As Integer)
        Click(dgGrid, dgGrid.GetRowDisplayRectangle(iRow, False).Location + New Size(20, 5))
    End Sub

    ''' <summary>
    ''' Clicks the button of the open dialog (a message box or a listing) that shows that text.
    ''' </summary>
    Public Sub Answer(ByVal sButton As String)
        Click(Buttons(Form.ActiveForm).First(Function(btnAnswer) btnAnswer.Text = sButton))
    End Sub

    Private Function Buttons(ByVal ctlParent As Control) As IEnumerable(Of Button)
        Return ctlParent.Controls.OfType(Of Button).Concat(ctlParent.Controls.Cast(Of Control).SelectMany(AddressOf Buttons))
    End Function

    ''' <summary>
    ''' The forms on screen: the host form alone while no dialog is open.
    ''' </summary>
    Public Function VisibleForms() As Integer
        Return Application.OpenForms.Cast(Of Form).Count(Function(frmOpen) frmOpen.Visible AndAlso frmOpen.TopLevel)
    End Function

    Public Function Wait() As Action
        Return Sub()
               End Sub
    End Function
End Module

''' <summary>
''' A lookup box on a host form, followed by its browse button and the next field.
''' </summary>
Public MustInherit Class BoxOnAForm
    Protected frmHost As Form
    Protected btnBrowse As Button
    Protected txtNext As TextBox

    Protected Sub PutOnAForm(ByVal atbBox As AdvancedTextBox)
        frmHost = New Form
        btnBrowse = New Button With {.Left = 110, .Text = "..."}
        txtNext = New TextBox With {.Top = 40}
        frmHost.Controls.AddRange({atbBox, btnBrowse, txtNext})
        atbBox.BrowseButton = btnBrowse
    End Sub
End Class
