''' <summary>
''' Turns Enter into a Tab keystroke so focus leaves the combo box, and reports the key handled; all
''' other keys go to the base.
''' </summary>
Public Class StdComboBox
    Inherits ComboBox
    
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
