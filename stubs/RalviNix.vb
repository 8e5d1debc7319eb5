' Stand-in for the host framework's RalviNix.iQueryGeneration: what a listing form asks of the
' object that gives it its extra WHERE condition.
Namespace RalviNix
    Public Interface iQueryGeneration
        Function Generate_Where() As String
    End Interface
End Namespace
