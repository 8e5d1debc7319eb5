' Stand-in for the host's LANTAVIA_DX_Controls: the progress bar and label are the WinForms ones.
Namespace LANTAVIA_DX_Controls
    Public Class LANTAVIA_DX_ProgressBar
        Inherits ProgressBar
    End Class

    Public Class LANTAVIA_DX_Label
        Inherits Label
    End Class
End Namespace
