' Stand-in for the host framework's central handler (CentralHandlerLibrary): error reports go to
' standard error, message codes are looked up in the host's Messages table (Code, MessageText)
' and shown in a real message box, and the application object opens the listing form that the
' host registered for a menu name.
Namespace CentralHandlerLibrary
    Public Class Handler
        Public Property DatabaseObject As New DBConnector.clsDBConnector
        Public ReadOnly Property ApplicationObject As AppObject

        Public Sub New()
            ApplicationObject = New AppObject(Me)
        End Sub

        Public Sub Err_Handler(ByVal sProcedure As String, ByVal ex As Exception, ByVal eStyle As MsgBoxStyle)
            Console.Error.WriteLine(sProcedure & ": " & If(ex Is Nothing, "(no exception)", ex.ToString()))
        End Sub

        Public Function MLMsg_Handler(ByVal sCode As String, ByVal eStyle As MsgBoxStyle, ByVal sArgs() As String) As MsgBoxResult
            Dim sText As String = sCode
            Dim dseMessages As DataSet = DatabaseObject.GetDataSet("SELECT Code, MessageText FROM Messages")
            If DatabaseObject.DatasetIsEmpty(dseMessages) = DBConnector.TrueFalseErrorType.FALSE_ERROR Then
                For Each drwMessage As DataRow In dseMessages.Tables(0).Rows
                    If String.Equals(CStr(drwMessage("Code")), sCode, StringComparison.OrdinalIgnoreCase) Then
                        sText = String.Format(CStr(drwMessage("MessageText")), sArgs)
                    End If
                Next
            End If
            Return MsgBox(sText, eStyle)
        End Function
    End Class

    Public Class AppObject
        Private ReadOnly _chlHandler As Handler
        Private ReadOnly _dicMenus As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase)

        Public Sub New(ByVal chlHandler As Handler)
            _chlHandler = chlHandler
        End Sub

        ''' <summary>
        ''' The host names the table that a menu lists and, optionally, the two columns that
        ''' SearchField1 and SearchField2 narrow on.
        ''' </summary>
        Public Sub RegisterMenu(ByVal sMenuName As String, ByVal sTable As String, Optional ByVal sSearchColumn1 As String = "", Optional ByVal sSearchColumn2 As String = "")
            _dicMenus(sMenuName) = {sTable, sSearchColumn1, sSearchColumn2}
        End Sub

        Public Function GetForm(ByVal sMenuName As String) As AdvancedSearch.Listing
            Dim sMenu() As String = _dicMenus(sMenuName)
            Return New AdvancedSearch.Listing(_chlHandler.DatabaseObject, sMenu(0), sMenu(1), sMenu(2))
        End Function
    End Class
End Namespace
