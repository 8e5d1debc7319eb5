''' <summary>
''' Form meant to be embedded in another container, showing a progress bar with a status label. The
''' minimum, maximum and value properties pass straight to the bar and refresh the label as
''' value/maximum. The alignment and width properties and every resize re-run RedrawControls, which
''' places the label below the bar or to its right.
''' </summary>
Public Class frmProgressBar
    Inherits Form

    ''' <summary>
    ''' Label sits below the bar by default; _iLabelWidth is the space kept for the label in Right
    ''' mode.
    ''' </summary>
    Private _eLabelAlignment As EnumLabelAlignment = EnumLabelAlignment.Bottom
    Private _iLabelWidth As Integer = 60

    Public Sub New()
        MyBase.New()
        ' TopLevel must be false before the form can be added as a child of another form or
        ' container.
        TopLevel = False
        InitializeComponent()
    End Sub

#Region "Properties"
    Public Property LabelAlignment As EnumLabelAlignment
        Get
            Return _eLabelAlignment
        End Get
        Set(value As EnumLabelAlignment)
            _eLabelAlignment = value
            RedrawControls
        End Set
    End Property

    Public Property LabelWidth As Integer
        Get
            Return _iLabelWidth
        End Get
        Set(value As Integer)
            _iLabelWidth = value
            RedrawControls
        End Set
    End Property

    Public Property ProgressBarMinimum As Integer
        Get
            Return prgProgressBar.Minimum
        End Get
        Set(value As Integer)
            prgProgressBar.Minimum = value
            SetText
        End Set
    End Property

    Public Property ProgressBarMaximum As Integer
        Get
            Return prgProgressBar.Maximum
        End Get
        Set(value As Integer)
            prgProgressBar.Maximum = value
            SetText
        End Set
    End Property

    Public Property ProgressBarValue As Integer
        Get
            Return prgProgressBar.Value
        End Get
        Set(value As Integer)
            ' ProgressBar rejects values outside Minimum to Maximum, and this setter lets that
            ' exception through.
            prgProgressBar.Value = value
            SetText
        End Set
    End Property

#End Region

#Region "Private methods"
    Private Sub SetText()
        Try
            With prgProgressBar
                ' A value of 0 clears the label instead of showing 0/max; value 3 with maximum 10
                ' shows 3/10.
                If .Value = 0 Then
                    lblStatus.Text = ""
                Else
                    lblStatus.Text = CStr(.Value) & "/" & CStr(.Maximum)
                end If
            End With
        Catch err As Exception

        End Try
    End Sub

    Private Sub RedrawControls
        Try
            With prgProgressBar
                .Location = New Point(0, 0)
                If _eLabelAlignment = EnumLabelAlignment.Bottom Then
                    .Width = Me.Width
                    With lblStatus
                        ' Only the label's position and width follow the bar; its height is left
                        ' unchanged.
                        .Top = prgProgressBar.Top + prgProgressBar.Height
                        .Left = prgProgressBar.Left
                        .Width = prgProgressBar.Width
                    End With
                Else
                    ' For a form 300 wide, the bar gets 240 and the label starts at 240 with width
                    ' 60; a form narrower than the label width keeps the bar's previous width.
                    If Me.Width >= _iLabelWidth Then
                        .Width = Me.Width - _iLabelWidth
                    end if
                    With lblStatus
                        .Top = prgProgressBar.Top
                        .Left = prgProgressBar.Left + prgProgressBar.Width
                        If Me.Width > .Left Then
                            .Width = Me.Width - .Left
                        end if
                    End With
                End If
            End With
        Catch err As Exception

        End Try
    End Sub
#End Region

#Region "Event handlers"

    Private Sub frmProgressBar_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Try
            RedrawControls
        Catch err As Exception

        End Try
    End Sub

#End Region
End Class
