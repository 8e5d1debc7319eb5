''' <summary>
''' Text box that moves on with Enter unless it accepts returns, selects all text on focus, and
''' raises ValueChanged on leaving only if the text changed while focused; text assigned through the
''' Text property is never counted as a change.
''' </summary>
Public Class StdTextBox
    Inherits BaseTextBox

    Private _bValueHasChanged As Boolean
    Private _bIsLoading As Boolean

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Try
            If keyData = Keys.Enter And Not AcceptsReturn Then
                SendKeys.Send("{TAB}")
                Return True
            else
                Return MyBase.ProcessDialogKey(keyData)
            end if
        Catch ex As Exception
        End Try
    End Function

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        Try
            ' Reset on each focus arrival, so ValueChanged reports only edits made during this
            ' visit.
            _bValueHasChanged = False
            MyBase.OnGotFocus(e)
            SelectAll()
        Catch ex As Exception
        End Try
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
        If _bValueHasChanged Then
          RaiseEvent ValueChanged(Me, New EventArgs())
        end if
    End Sub

    Public Event ValueChanged(ByVal sender As Object, ByVal e As EventArgs)

    Public Overrides Property Text As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            ' Clearing the flag also drops any pending edit, so assigning Text while focused
            ' cancels the event on leaving.
            _bValueHasChanged = False
            ' _bIsLoading is true only while the base assignment raises OnTextChanged, which then
            ' skips marking a change.
            _bIsLoading = True
            MyBase.Text = value
            _bIsLoading = False
        End Set
    End Property

    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        MyBase.OnTextChanged(e)
        If Not _bIsLoading Then _bValueHasChanged = True
    End Sub

    ''' <summary>
    ''' Detaches every ValueChanged subscriber on disposal so the control keeps no references to
    ''' them.
    ''' </summary>
    Private Sub StdTextBox_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If ValueChangedEvent IsNot Nothing Then
            For Each d As [Delegate] In ValueChangedEvent.GetInvocationList()
                RemoveHandler ValueChanged, DirectCast(d, ValueChangedEventHandler)
            Next
        End If
    End Sub
End Class
