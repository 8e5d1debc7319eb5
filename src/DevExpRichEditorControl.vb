' Wraps the DevExpress rich edit control without adding behaviour; the constructor only calls the
' base.
Imports DevExpress.XtraRichEdit

Public Class DevExpRichEditorControl
    Inherits RichEditControl

    Public Sub New()
        MyBase.New
    End Sub

End Class
