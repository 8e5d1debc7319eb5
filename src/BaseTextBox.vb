''' <summary>
''' Extends the standard text box with a stored minimum length and a required flag; this class only
''' holds them and never checks the text against either.
''' </summary>
Public Class BaseTextBox
    Inherits TextBox

    Private _iMinLength As Integer
    Private _bRequired As Boolean

    Public Property MinLength As Integer
        Get
            Return _iMinLength
        End Get
        Set(value As Integer)
            _iMinLength = value
        End Set
    End Property

    Public Property Required As Boolean
        Get
            Return _bRequired
        End Get
        Set(value As Boolean)
            _bRequired = value
        End Set
    End Property
End Class
