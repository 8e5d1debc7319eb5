''' <summary>
''' Makes Enter act like Tab by sending a Tab keystroke and reporting the key handled, so focus
''' moves on; every other key gets base handling.
''' </summary>
Public Class StdCheckBox
    Inherits CheckBox

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Try
            If keyData = System.Windows.Forms.Keys.Enter Then
                SendKeys.Send("{TAB}")
                Return True
            else
                Return MyBase.ProcessDialogKey(keyData)
            end if
        Catch ex As Exception
        End Try
    End Function
End Class
