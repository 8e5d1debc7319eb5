''' <summary>
''' Makes Enter behave as Tab by sending a Tab keystroke and claiming the key; other keys are
''' processed by the base radio button.
''' </summary>
Public Class StdRadioButton
    Inherits RadioButton

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Try
            If keyData = Keys.Enter Then
                SendKeys.Send("{TAB}")
                Return True
            else
                Return MyBase.ProcessDialogKey(keyData)
            end if
        Catch ex As Exception
        End Try
    End Function
End Class
