''' <summary>
''' Turns Enter into a Tab keystroke only while the tab strip itself holds focus.
''' </summary>
Public Class StdTabControl
    Inherits TabControl


    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Try
            ' When a control on a page has focus, Focused is false here, so Enter passes to base
            ' handling.
            If keyData = Keys.Enter And Focused Then
                SendKeys.Send("{TAB}")
                Return True
            else
                Return MyBase.ProcessDialogKey(keyData)
            end if
        Catch ex As Exception
        End Try
    End Function
End Class
