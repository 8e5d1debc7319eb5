''' <summary>
''' Moves focus to the next control by sending a Tab keystroke, either when Enter is pressed or when
''' the dropdown calendar closes after a pick.
''' </summary>
Public Class StdDatePicker
    Inherits DateTimePicker
    Private _bIsDroppedDown As Boolean

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Try
            If keyData = Keys.Enter Then
                SendKeys.Send("{TAB}")
                Return True
            Else
                Return MyBase.ProcessDialogKey(keyData)
            End If
        Catch ex As Exception
        End Try
    End Function

    Protected Overrides Sub OnCloseUp(ByVal eventargs As System.EventArgs)
        Try
            ' Base close-up handling, including any CloseUp handlers, runs before the Tab is sent.
            MyBase.OnCloseUp(eventargs)
            SendKeys.Send("{TAB}")
        Catch e As Exception

        End Try
    End Sub
End Class
