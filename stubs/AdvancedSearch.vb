' Stand-in for the host's AdvancedSearch listing form: lists the rows of the table that the host
' registered for a menu, narrowed by the search text, the search conditions, the two search
' fields and the query object's WHERE condition, and lets the user pick one as a dialog.
Namespace AdvancedSearch
    Public Class Listing
        Inherits Form

        Public WithEvents txtSearch As New TextBox
        Public WithEvents dgListing As New ListingGrid
        Private WithEvents btnOK As New Button
        Private ReadOnly _dbcDatabase As DBConnector.clsDBConnector
        Private ReadOnly _sTable As String
        Private ReadOnly _sSearchColumn1 As String
        Private ReadOnly _sSearchColumn2 As String
        Private ReadOnly _hstSearchCondition As New Hashtable
        Private _sSelectQuery As String
        Private _frmOpener As Form
        Protected SelectedRow As DataRow

        Public Property QueryObject As RalviNix.iQueryGeneration
        Public Property ExactMatch As Boolean
        Public Property SearchField1 As String = ""
        Public Property SearchField2 As String = ""
        Public Property HasListed As Boolean
        Public Property FingerVisible As Boolean
        Public Property ID As Long
        Public Property Code As String = ""
        Public Property Description As String = ""
        Public Property NumericValue As Double

        Public Sub New(ByVal dbcDatabase As DBConnector.clsDBConnector, ByVal sTable As String, ByVal sSearchColumn1 As String, ByVal sSearchColumn2 As String)
            _dbcDatabase = dbcDatabase
            _sTable = sTable
            _sSearchColumn1 = sSearchColumn1
            _sSearchColumn2 = sSearchColumn2
            Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Dim pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 32, .FlowDirection = FlowDirection.RightToLeft}
            btnOK.Text = "OK"
            pnlButtons.Controls.AddRange({btnCancel, btnOK})
            txtSearch.Dock = DockStyle.Top
            txtSearch.TabIndex = 0
            dgListing.TabIndex = 1
            dgListing.Dock = DockStyle.Fill
            Controls.AddRange({dgListing, pnlButtons, txtSearch})
            AcceptButton = btnOK
            CancelButton = btnCancel
            Text = sTable
            Size = New Size(520, 360)
            StartPosition = FormStartPosition.CenterParent
            Initialise()
        End Sub

        Public Property SearchCondition(ByVal sKey As String) As Object
            Get
                Return _hstSearchCondition(sKey)
            End Get
            Set(ByVal value As Object)
                _hstSearchCondition(sKey) = value
            End Set
        End Property

        ''' <summary>
        ''' Builds the query that ListData reads, with the query object's condition as its WHERE.
        ''' </summary>
        Public Sub Initialise()
            Dim sWhere As String = If(QueryObject Is Nothing, "", QueryObject.Generate_Where())
            _sSelectQuery = "SELECT * FROM " & _sTable & If(sWhere = "", "", " WHERE " & sWhere)
            HasListed = False
        End Sub

        Public Sub ListData()
            Dim dseData As DataSet = _dbcDatabase.GetDataSet(_sSelectQuery)
            If dseData Is Nothing Then Throw _dbcDatabase.GetErrorException()
            Dim dtbList As DataTable = dseData.Tables(0).Clone()
            For Each drwRow As DataRow In dseData.Tables(0).Rows
                If IsListed(drwRow) Then dtbList.ImportRow(drwRow)
            Next
            dgListing.DataSource = dtbList
            dgListing.Select(0)
            HasListed = True
            FingerVisible = False
        End Sub

        Private Function IsListed(ByVal drwRow As DataRow) As Boolean
            If ExactMatch Then
                If Not TextEquals(drwRow("Code"), txtSearch.Text) Then Return False
            ElseIf Not (TextStarts(drwRow("Code"), txtSearch.Text) OrElse TextStarts(drwRow("Description"), txtSearch.Text)) Then
                Return False
            End If
            If SearchField1 <> "" AndAlso _sSearchColumn1 <> "" AndAlso Not TextEquals(drwRow(_sSearchColumn1), SearchField1) Then Return False
            If SearchField2 <> "" AndAlso _sSearchColumn2 <> "" AndAlso Not TextEquals(drwRow(_sSearchColumn2), SearchField2) Then Return False
            Return MeetsConditions(drwRow, _hstSearchCondition)
        End Function

        Public Sub SelectRow()
            SelectedRow = Nothing
            If dgListing.SelectedRows.Count > 0 Then SelectedRow = CType(dgListing.SelectedRows(0).DataBoundItem, DataRowView).Row
            If SelectedRow Is Nothing Then
                ID = 0
                Code = ""
                Description = ""
                NumericValue = 0
            Else
                ID = CLng(SelectedRow("ID"))
                Code = CStr(SelectedRow("Code"))
                Description = CStr(SelectedRow("Description"))
                NumericValue = If(SelectedRow.Table.Columns.Contains("NumericValue"), CDbl(SelectedRow("NumericValue")), 0)
            End If
        End Sub

        Friend Shared Function MeetsConditions(ByVal drwRow As DataRow, ByVal hstConditions As Hashtable) As Boolean
            For Each sKey As String In hstConditions.Keys
                If Not TextEquals(drwRow(sKey), hstConditions(sKey)) Then Return False
            Next
            Return True
        End Function

        Friend Shared Function TextEquals(ByVal objValue As Object, ByVal objWanted As Object) As Boolean
            Return String.Equals(Convert.ToString(objValue), Convert.ToString(objWanted), StringComparison.OrdinalIgnoreCase)
        End Function

        Friend Shared Function TextStarts(ByVal objValue As Object, ByVal sStart As String) As Boolean
            Return Convert.ToString(objValue).StartsWith(sStart, StringComparison.OrdinalIgnoreCase)
        End Function

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            _frmOpener = Form.ActiveForm
            MyBase.OnLoad(e)
            If Not HasListed OrElse FingerVisible Then ListData()
        End Sub

        ''' <summary>
        ''' Once hidden, the dialog waits until the form that opened it is active again, so that keys
        ''' its caller sends next (Mono sends them to the active window) reach that form.
        ''' </summary>
        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Visible OrElse _frmOpener Is Nothing Then Return
            _frmOpener.Activate()
            ' A plain Form returns at once when it is hidden. This one instead pumps messages
            ' every 10 ms for up to one second, until the opener is the active form and holds the
            ' focus.
            Dim datUntil As Date = Now.AddSeconds(1)
            Do While (Form.ActiveForm IsNot _frmOpener OrElse Not _frmOpener.ContainsFocus) AndAlso Now < datUntil
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop
        End Sub

        Private Sub txtSearch_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtSearch.TextChanged
            FingerVisible = True
            If Visible Then ListData()
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            SelectRow()
            DialogResult = DialogResult.OK
        End Sub

        Private Sub dgListing_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgListing.CellDoubleClick
            If e.RowIndex >= 0 Then btnOK.PerformClick()
        End Sub
    End Class

    ''' <summary>
    ''' The listing's grid: Rows_Count counts a summary row too when IncludeSummaryRow is set, and
    ''' Enter picks the selected row.
    ''' </summary>
    Public Class ListingGrid
        Inherits DataGridView

        Public Property IncludeSummaryRow As Boolean

        Public Sub New()
            ' A plain DataGridView starts with AllowUserToAddRows on, and once it is bound to a
            ' DataTable it counts a blank new row in Rows.Count. Turning that off here means
            ' Rows.Count, and with it Rows_Count and the bounds check in Select, covers data rows
            ' only.
            AllowUserToAddRows = False
            Me.ReadOnly = True
            MultiSelect = False
            SelectionMode = DataGridViewSelectionMode.FullRowSelect
            BindingContext = New BindingContext()
        End Sub

        Public ReadOnly Property Rows_Count As Integer
            Get
                Return Rows.Count + If(IncludeSummaryRow, 1, 0)
            End Get
        End Property

        Public Overloads Sub [Select](ByVal iIndex As Integer)
            ClearSelection()
            If iIndex >= 0 AndAlso iIndex < Rows.Count Then Rows(iIndex).Selected = True
        End Sub

        Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
            ' A plain DataGridView handles Enter itself and moves the current cell down one row.
            ' Here Enter clicks the form's AcceptButton when there is one, and falls back to the
            ' base handling only when there is none.
            If keyData = Keys.Enter AndAlso FindForm()?.AcceptButton IsNot Nothing Then
                FindForm().AcceptButton.PerformClick()
                Return True
            End If
            Return MyBase.ProcessDialogKey(keyData)
        End Function
    End Class
End Namespace
