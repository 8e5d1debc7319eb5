' Stand-in for the DevExpress controls the library uses (DevExpress is not served here):
' SimpleButton is a WinForms Button whose Appearance.BackColor shows while UseBackColor is set,
' and RichEditControl is a WinForms RichTextBox.
Namespace DevExpress.XtraEditors
    Public Class SimpleButton
        Inherits Button

        Public ReadOnly Property Appearance As AppearanceObject
        Public Property ButtonStyle As Controls.BorderStyles

        Public Sub New()
            Appearance = New AppearanceObject(Me)
        End Sub
    End Class

    Public Class AppearanceObject
        Private ReadOnly _ctlOwner As Control
        Private _clrBackColor As Color = SystemColors.Control

        Public ReadOnly Property Options As AppearanceOptions

        Public Sub New(ByVal ctlOwner As Control)
            _ctlOwner = ctlOwner
            Options = New AppearanceOptions(Me)
        End Sub

        Public Property BackColor As Color
            Get
                Return _clrBackColor
            End Get
            Set(ByVal value As Color)
                ' Setting BackColor in this stub leaves UseBackColor as it is, so the colour shows
                ' only once UseBackColor is set; in DevExpress, setting BackColor turns
                ' UseBackColor on.
                _clrBackColor = value
                Apply()
            End Set
        End Property

        Friend Sub Apply()
            If Options.UseBackColor Then
                _ctlOwner.BackColor = _clrBackColor
            Else
                _ctlOwner.ResetBackColor()
            End If
        End Sub
    End Class

    Public Class AppearanceOptions
        Private ReadOnly _appOwner As AppearanceObject
        Private _bUseBackColor As Boolean

        Public Sub New(ByVal appOwner As AppearanceObject)
            _appOwner = appOwner
        End Sub

        Public Property UseBackColor As Boolean
            Get
                Return _bUseBackColor
            End Get
            Set(ByVal value As Boolean)
                _bUseBackColor = value
                _appOwner.Apply()
            End Set
        End Property
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Controls
    Public Enum BorderStyles
        [Default] = 0
        Style3D = 1
    End Enum
End Namespace

Namespace DevExpress.XtraRichEdit
    Public Class RichEditControl
        Inherits RichTextBox
    End Class
End Namespace
