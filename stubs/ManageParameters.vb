' Stand-in for the host's parameter manager (ManageParameters): the parameters are the rows of
' the host's Parameters table (ParamName, ID, Code, Description, NumField1, ImageID, and any
' column a search condition names), read through the handler's database object and filtered in
' code; frmParamListbox is the pick list.
Namespace ManageParameters
    Public Enum RecordsFound
        RECORD_FOUND = 1
        RECORD_MULTI_FOUND = 2
        RECORD_NO_MATCH = 3
    End Enum

    Public Enum SearchParam_Types
        EXACT_MATCH = 1
        PARTIAL_MATCH = 2
    End Enum

    Public Class cls_Param
        Public Property Code As String = ""
        Public Property Description As String = ""
        Public Property NumField1 As Double
        Public Property ImageID As Long
    End Class

    Public Class clsManageParameters
        Private _chlHandler As CentralHandlerLibrary.Handler

        Public WriteOnly Property CentralHandler As CentralHandlerLibrary.Handler
            Set(ByVal value As CentralHandlerLibrary.Handler)
                _chlHandler = value
            End Set
        End Property

        Private Function GetParamRows(ByVal sParamName As String, ByVal hstConditions As Hashtable) As List(Of DataRow)
            Dim dseParams As DataSet = _chlHandler.DatabaseObject.GetDataSet("SELECT * FROM Parameters")
            If dseParams Is Nothing Then Throw _chlHandler.DatabaseObject.GetErrorException()
            Dim lstRows As New List(Of DataRow)
            For Each drwRow As DataRow In dseParams.Tables(0).Rows
                If AdvancedSearch.Listing.TextEquals(drwRow("ParamName"), sParamName) AndAlso AdvancedSearch.Listing.MeetsConditions(drwRow, hstConditions) Then lstRows.Add(drwRow)
            Next
            Return lstRows
        End Function

        Private Shared Function ToParam(ByVal drwRow As DataRow) As cls_Param
            Return New cls_Param With {.Code = CStr(drwRow("Code")), .Description = CStr(drwRow("Description")), .NumField1 = CDbl(drwRow("NumField1")), .ImageID = CLng(drwRow("ImageID"))}
        End Function

        ''' <summary>
        ''' An exact code wins; a partial search then takes the codes that start with the text.
        ''' Only a single row fills the ByRef values.
        ''' </summary>
        Public Function SearchParamID(ByVal sParamName As String, ByVal eSearchType As SearchParam_Types, ByVal sSearch As String, ByRef lID As Long, ByRef sCode As String, ByRef sDescription As String, ByRef dNumField1 As Double, ByRef lImageID As Long, ByVal hstConditions As Hashtable) As RecordsFound
            Dim lstRows As List(Of DataRow) = GetParamRows(sParamName, hstConditions)
            Dim lstFound As List(Of DataRow) = lstRows.FindAll(Function(drwRow) AdvancedSearch.Listing.TextEquals(drwRow("Code"), sSearch))
            If lstFound.Count = 0 AndAlso eSearchType = SearchParam_Types.PARTIAL_MATCH Then
                lstFound = lstRows.FindAll(Function(drwRow) AdvancedSearch.Listing.TextStarts(drwRow("Code"), sSearch))
            End If
            If lstFound.Count = 0 Then Return RecordsFound.RECORD_NO_MATCH
            If lstFound.Count > 1 Then Return RecordsFound.RECORD_MULTI_FOUND
            Dim clsParam As cls_Param = ToParam(lstFound(0))
            lID = CLng(lstFound(0)("ID"))
            sCode = clsParam.Code
            sDescription = clsParam.Description
            dNumField1 = clsParam.NumField1
            lImageID = clsParam.ImageID
            Return RecordsFound.RECORD_FOUND
        End Function

        Public Function GetParamClass(ByVal sParamName As String, ByVal lID As Long) As cls_Param
            Dim drwRow As DataRow = GetParamRows(sParamName, New Hashtable).Find(Function(drwParam) CLng(drwParam("ID")) = lID)
            Return If(drwRow Is Nothing, New cls_Param, ToParam(drwRow))
        End Function

        ''' <summary>
        ''' Shows the pick list of the parameter's rows, filtered by the search text; the picked ID
        ''' comes back in lID, 0 when the user cancels.
        ''' </summary>
        Public Function BrowseParameter(ByVal sParamName As String, ByVal tbxText As TextBox, ByVal objOwner As Object, ByRef lID As Long, ByVal sSearchText As String, ByVal hstConditions As Hashtable) As frmParamListbox
            Dim frmList As New frmParamListbox(_chlHandler.DatabaseObject)
            frmList.SearchCondition("ParamName") = sParamName
            For Each sKey As String In hstConditions.Keys
                frmList.SearchCondition(sKey) = hstConditions(sKey)
            Next
            frmList.txtSearch.Text = sSearchText
            frmList.ShowDialog(TryCast(objOwner, IWin32Window))
            lID = frmList.ID
            Return frmList
        End Function
    End Class

    Public Class frmParamListbox
        Inherits AdvancedSearch.Listing

        Public Sub New(ByVal dbcDatabase As DBConnector.clsDBConnector)
            MyBase.New(dbcDatabase, "Parameters", "", "")
        End Sub

        Public ReadOnly Property NumField1 As Double
            Get
                Return If(SelectedRow Is Nothing, 0, CDbl(SelectedRow("NumField1")))
            End Get
        End Property

        Public ReadOnly Property ImageRefID As Long
            Get
                Return If(SelectedRow Is Nothing, 0, CLng(SelectedRow("ImageID")))
            End Get
        End Property
    End Class
End Namespace
