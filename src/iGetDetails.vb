' Defines a lookup contract that fills an ID, code and description by reference from search
' values.
Imports CentralHandlerLibrary

Public Interface iGetDetails
    Function GetDetails(ByRef lID As Long, ByRef sCode As String, ByRef sDescription As String, ByVal sSearch1 As String, ByVal sSearch2 As String, ByVal eSearch As eSearchField, ByVal chlHandler As Handler) As Boolean
End Interface
