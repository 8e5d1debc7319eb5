Option Compare Text

Imports System
Imports System.Collections
Imports System.Windows.Forms
Imports CentralHandlerLibrary
Imports ManageParameters
Imports RalviNix
Imports AdvancedSearch

Public Class AdvancedTextBox
    Inherits BaseTextBox
    Implements RalviNix.iQueryGeneration

#Region "Class variables"

    Private _lID As Long
    Private _sCode As String = ""
    Private _sDescription As String = ""
    Private _dNumericValue As Double        'Number amount displayed
    Private _bDisableMoveToNextField As Boolean    'If this is set to True then tab to the next field is disabled
    Private _bValueHasChanged As Boolean
    Private _sCondition As String = ""      'A string to define addition condition when listing data
    Private _bIsLoading As Boolean
    Private _eMode As DisplayMode
    Private _sParamName As String = ""
    Private _sMenuName As String = ""
    ''' <summary>
    ''' Shared across every instance. Assigning CentralHandler on any box replaces the parameter
    ''' manager that all boxes use for ParamName lookups.
    ''' </summary>
    Private Shared _prmParam As ManageParameters.clsManageParameters
    Private _chlHandler As CentralHandlerLibrary.Handler
    Private _bAlwaysExactMatch As Boolean   'Should we always try to get an exact match then display the list?
    Private _bDoNotBrowseEmpty As Boolean   'Should we browse if text box is empty
    Private _bSuppressLookup As Boolean
    Private _sSearchField1Value As String = ""
    Private _sSearchField2Value As String = ""
    Private _iDetailsObject As iGetDetails
    'Additional searchcondition to AdvancedSearch form
    Private _hstSearchCondition As New Hashtable
    Private _tipToolTip As New ToolTip
    Private _btnBrowseButton As System.Windows.Forms.Button
    Private _btnImageBrowseButton As DevExpress.XtraEditors.SimpleButton
    ''' <summary>
    ''' True means a successful Enter lookup sends two TABs to pass over the browse button.
    ''' </summary>
    Private _bBrowseButtonExist As Boolean = True
    'When using this as a TextBox, set to false to stop multiple TextBox tooltip popping up
    Private _bShowButtonTooltip As Boolean
    Private _bShowTextBoxTooltip As Boolean = True
#End Region

#Region "Event declarations"

    Public Event ID_Changed(ByVal sender As Object, ByVal e As System.EventArgs)   'Raised when ID has been changed
    Public Delegate Sub EnterKey_PressedEventHandler(ByVal sender As Object)       'Used to pop the data screen when the ENTER key is pressed
    Public Event EnterKey_Pressed As EnterKey_PressedEventHandler
    Public Delegate Sub ValueChangedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event ValueChanged As ValueChangedEventHandler           'Raise if any of the property has been changed

#End Region

#Region "Class property definitions"

    Public Property Mode() As DisplayMode
        Set(ByVal Value As DisplayMode)
            _eMode = Value
        End Set
        Get
            Mode = _eMode
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Property ID() As Long
        Set(ByVal lNewValue As Long)
            ' Setting the same ID again raises nothing and reloads nothing.
            If _lID <> lNewValue Then             'Check to see if value has changed
                _lID = lNewValue
                If BackColor = System.Drawing.Color.Salmon Then BackColor = System.Drawing.SystemColors.Window
                RaiseEvent ID_Changed(Me, New System.EventArgs)       'Value has changed
                ' For the images menu, the record ID itself is used as the image ID. Option
                ' Compare Text already makes plain = comparisons case-insensitive.
                If _sMenuName.ToLower = "mnuimages_listbox" Then
                    LoadImageDetails(_lID)
                End If
            End If
        End Set
        Get
            ID = _lID
        End Get
    End Property

    Property Code() As String
        Set(ByVal Value As String)
            _sCode = Value
            ' The text is redrawn at once under _bIsLoading, so setting Code does not clear ID
            ' or Description.
            DisplayFull()
        End Set
        Get
            Code = _sCode
        End Get
    End Property

    Property Description() As String
        Set(ByVal Value As String)
            _sDescription = Value
            DisplayFull()
        End Set
        Get
            Description = _sDescription
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Property NumericValue() As Double
        Set(ByVal Value As Double)
            _dNumericValue = Value
        End Set
        Get
            NumericValue = _dNumericValue
        End Get
    End Property

    Property ParamName() As String
        Set(ByVal Value As String)
            ' Nothing is ignored and keeps the previous name. Other values are trimmed, so "
            ' X " is stored as "X".
            If Not IsNothing(Value) Then _sParamName = Value.Trim
        End Set
        Get
            ParamName = _sParamName
        End Get
    End Property

    Property MenuName() As String
        Set(ByVal Value As String)
            If Not IsNothing(Value) Then _sMenuName = Value.Trim
        End Set
        Get
            MenuName = _sMenuName
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    WriteOnly Property CentralHandler() As CentralHandlerLibrary.Handler
        Set(ByVal Value As CentralHandlerLibrary.Handler)
            _chlHandler = Value
            ' Each assignment creates a new parameter manager, which is shared by all boxes.
            _prmParam = New ManageParameters.clsManageParameters
            _prmParam.CentralHandler = _chlHandler
        End Set
    End Property

    ReadOnly Property GetCentralHandler() As CentralHandlerLibrary.Handler
        Get
            GetCentralHandler = _chlHandler
        End Get
    End Property

    Property SuppressLookup() As Boolean
        Set(ByVal Value As Boolean)
            _bSuppressLookup = Value
        End Set
        Get
            SuppressLookup = _bSuppressLookup
        End Get
    End Property

    Property AlwaysExactMatch() As Boolean
        Set(ByVal Value As Boolean)
            _bAlwaysExactMatch = Value
        End Set
        Get
            AlwaysExactMatch = _bAlwaysExactMatch
        End Get
    End Property

    Public Property SearchField1Value() As String
        Set(ByVal Value As String)
            _sSearchField1Value = Value
        End Set
        Get
            SearchField1Value = _sSearchField1Value
        End Get
    End Property

    Public Property SearchField2Value() As String
        Set(ByVal Value As String)
            _sSearchField2Value = Value
        End Set
        Get
            SearchField2Value = _sSearchField2Value
        End Get
    End Property

    Public Property Condition() As String
        Set(ByVal Value As String)
            _sCondition = Value
        End Set
        Get
            Condition = _sCondition
        End Get
    End Property
    ' 20221214 71616 Add in ability to set the SearchCondition that can be used to define the SelectQuery and LoadQuery on 
    ' the Listing form
    <System.ComponentModel.Browsable(False)> _
    Default Property SearchCondition(ByVal sKey As String) As Object
        Set(ByVal value As Object)
            ' The default indexer allows box("Key") = value. Setting an existing key replaces
            ' it, and reading a missing key returns Nothing.
            _hstSearchCondition(sKey) = value
        End Set
        Get
            Return _hstSearchCondition(sKey)
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Property DetailsObject() As iGetDetails
        Set(ByVal Value As iGetDetails)
            _iDetailsObject = Value
        End Set
        Get
            DetailsObject = _iDetailsObject
        End Get
    End Property

    Public Property BrowseButton() As System.Windows.Forms.Button
        Set(value As System.Windows.Forms.Button)
            _btnBrowseButton = value
            If Not value Is Nothing Then
                ' Assign each button once. Every assignment attaches another Click handler,
                ' and none is detached.
                AddHandler _btnBrowseButton.Click, AddressOf Me.BrowseButton_Click
            End If
        End Set
        Get
            Return _btnBrowseButton
        End Get
    End Property

    Public Property ImageBrowseButton() As DevExpress.XtraEditors.SimpleButton
        Set(value As DevExpress.XtraEditors.SimpleButton)
            _btnImageBrowseButton = value
            If Not value Is Nothing Then
                AddHandler _btnImageBrowseButton.Click, AddressOf Me.BrowseButton_Click
                AddHandler _btnImageBrowseButton.MouseHover, AddressOf Me.ImageButton_MouseHover
            End If
        End Set
        Get
            Return _btnImageBrowseButton
        End Get
    End Property

    Public Property DoNotBrowseEmpty() As Boolean
        Set(value As Boolean)
            _bDoNotBrowseEmpty = value
        End Set
        Get
            Return _bDoNotBrowseEmpty
        End Get
    End Property
    '20230323 - New property to reflect the rename of DisableTabToNextField
    Public Property DisableMoveToNextField() As Boolean
        Set(ByVal Value As Boolean)
            _bDisableMoveToNextField = Value
        End Set
        Get
            DisableMoveToNextField = _bDisableMoveToNextField
        End Get
    End Property

    Public Property BrowseButtonExist() As Boolean
        Set(ByVal value As Boolean)
            _bBrowseButtonExist = value
        End Set
        Get
            Return _bBrowseButtonExist
        End Get
    End Property
    'FIN 31716 Set if want to see or not the hover tooltip
    Public Property ShowButtonTooltip() As Boolean
        Set(ByVal Value As Boolean)
            _bShowButtonTooltip = Value
        End Set
        Get
            ShowButtonTooltip = _bShowButtonTooltip
        End Get
    End Property

    Public Property ShowTextBoxTooltip() As Boolean
        Set(ByVal Value As Boolean)
            _bShowTextBoxTooltip = Value
        End Set
        Get
            ShowTextBoxTooltip = _bShowTextBoxTooltip
        End Get
    End Property

#End Region

#Region "Constructor"
    ''' <summary>
    ''' Class constructor
    ''' </summary>
    Public Sub New()
        ' The default mode shows "[Code] Description" once focus leaves the box.
        _eMode = DisplayMode.DISPLAY_ALL
    End Sub

#End Region

#Region "Display functions"

    ''' <summary>
    ''' Display just the Code
    ''' </summary>
    Private Sub DisplayCode()		'Load the Code
        _bIsLoading = True
        Text = _sCode
        _bIsLoading = False
    End Sub

    ''' <summary>
    ''' Display as required
    ''' </summary>
    Private Sub DisplayFull()
        _bIsLoading = True
        Select Case _eMode       '20231019 - 81815 - Changed "If" condition to see if the description length is greater than 0
            Case DisplayMode.DISPLAY_ALL
                If _sDescription.Length > 0 Then
                    Text = "[" & _sCode & "] "
                Else
                    Text = _sCode
                End If
                Text = Text & _sDescription
            Case DisplayMode.DISPLAY_CODE
                Text = _sCode
            Case DisplayMode.DISPLAY_DESCRIPTION
                If _sDescription.Length > 0 Then
                    Text = _sDescription
                Else
                    Text = _sCode
                End If
            Case DisplayMode.DISPLAY_DESCRIPTION_CODE
                Text = _sDescription
                If _sDescription.Length > 0 Then
                    Text = Text & " [" & _sCode & "]"
                Else
                    Text = _sCode
                End If
        End Select
        _bIsLoading = False
    End Sub

#End Region

#Region "Text box events"

    ''' <summary>
    ''' Get the focus (display just the Code and highlight text ready for update)
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        Try
            ' The change flag counts only edits made during this visit, which ValueChanged
            ' reports on leaving.
            _bValueHasChanged = False
            MyBase.OnGotFocus(e)                'Raise the normal event
            ' Only the code is shown while editing, so the user edits the code and not the
            ' bracketed description.
            Me.DisplayCode()                    'Do what we want to do here
            Me.SelectAll()
        Catch ex As System.Exception
            '20240426 - Added If condition to make sure _chlHandler is not nothing before calling Err_Handler - case 74641
            If _chlHandler IsNot Nothing Then
                _chlHandler.Err_Handler(System.Reflection.MethodBase.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Lost the focus (go back to displaying Code and Description)
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        Try
            MyBase.OnLostFocus(e)           'Raise the normal event
            DisplayFull()
            ' ValueChanged is raised on leaving, not per keystroke, and only when the user
            ' typed since gaining focus.
            If _bValueHasChanged Then
                RaiseEvent ValueChanged(Me, New System.EventArgs)
            End If
        Catch ex As System.Exception
            '20240426 - Added If condition to make sure _chlHandler is not nothing before calling Err_Handler - case 74641
            If _chlHandler IsNot Nothing Then
                _chlHandler.Err_Handler(System.Reflection.MethodBase.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The text has changed, so also set the appropriate values
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        Try
            ' DisplayCode and DisplayFull set Text with _bIsLoading True, so only user edits
            ' reach this block. Programmatic display changes therefore raise no TextChanged
            ' and keep the looked-up ID, code and description.
            If Not _bIsLoading Then
                MyBase.OnTextChanged(e)         'Raise the normal event
                '05072011 - If the user changed the value, then clear the old values
                _sCode = Me.Text
                _sDescription = ""
                _dNumericValue = 0
                ' This goes through the ID property so ID_Changed fires when a previously
                ' found ID is dropped. A later Enter or Tab then does a fresh lookup, because
                ' IsExactMatch and the Enter path only look up while the ID is 0.
                Me.ID = 0
                ClearImageDetails()
                _bValueHasChanged = True
            End If
        Catch ex As System.Exception
            '20240426 - Added If condition to make sure _chlHandler is not nothing before calling Err_Handler - case 74641
            If _chlHandler IsNot Nothing Then
                _chlHandler.Err_Handler(System.Reflection.MethodBase.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
            End If
        End Try
    End Sub

    Public Overrides Property Text As String
        Set(ByVal value As String)
            ' A programmatic set first clears the flag. If the text actually differs,
            ' OnTextChanged sets the flag again and resets the ID. Setting the same text
            ' leaves the flag cleared.
            If Not _bIsLoading Then _bValueHasChanged = False
            MyBase.Text = value
        End Set
        Get
            Text = MyBase.Text
        End Get
    End Property

    ''' <summary>
    ''' A key has been pressed
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            MyBase.OnKeyDown(e)             'Raise the normal event
        Catch ex As System.Exception
            '20240426 - Added If condition to make sure _chlHandler is not nothing before calling Err_Handler - case 74641
            If _chlHandler IsNot Nothing Then
                _chlHandler.Err_Handler(System.Reflection.MethodBase.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The ENTER or TAB key has been pressed - if code has been entered then look up the code and
    ''' obtain the description
    ''' </summary>
    ''' <param name="keyData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Try
            ' And binds tighter than Or, so this reads ReadOnly Or SuppressLookup Or (no
            ' ParamName And no MenuName). Setting only one of the two names is enough to
            ' enable lookup.
            If Me.ReadOnly Or _bSuppressLookup Or _sParamName = "" And _sMenuName = "" Then     'Cannot search if ready only or no search is set up
                If keyData = Keys.Enter Then
                    If Not _bDisableMoveToNextField Then SendKeys.Send("{TAB}")
                    RaiseEvent EnterKey_Pressed(Me)
                    Return True         'Stops the ENTER key sending the POST WPF key press
                Else
                    Return MyBase.ProcessDialogKey(keyData)
                End If
            Else
                Select Case keyData
                    Case Keys.Enter
                        ' An empty box with DoNotBrowseEmpty set opens no list. Two TABs move
                        ' focus past the browse button as well.
                        If _bDoNotBrowseEmpty And Me.Text = "" Then
                            SendKeys.Send("{TAB}{TAB}")                     'Move out of the essentially blank field
                        ElseIf _bAlwaysExactMatch Then
                            ProcessDialogKey = IsExactMatch()
                            If Not _bDisableMoveToNextField Then
                                ' In this branch _bAlwaysExactMatch is True, so only a single
                                ' TAB is sent.
                                If _bAlwaysExactMatch Then
                                    SendKeys.Send("{TAB}")
                                Else
                                    SendKeys.Send("{TAB}{TAB}")
                                End If
                            End If
                        Else
                            ProcessDialogKey = True
                            ' A non-zero ID means a value was already chosen, so no lookup
                            ' runs and the move to the next field is treated as successful.
                            If _lID <= 0 Then
                                ProcessDialogKey = LookupCode(False)	'Just need to look up if we "add" to the table
                            End If
                            ' On a failed lookup focus stays in the box, so the user can
                            ' correct the code.
                            If ProcessDialogKey Then
                                If Not _bDisableMoveToNextField Then
                                    If BrowseButtonExist Then
                                        ' The TAB key is sent twice so focus passes over the
                                        ' browse button that follows the box.
                                        SendKeys.Send("{TAB}{TAB}")     'If we are doing a lookup and find something then we want to miss the secondary look up button
                                    Else
                                        SendKeys.Send("{TAB}")     'If no secondary look up button, then we only need to hit TAB once
                                    End If

                                End If
                            End If
                        End If
                        ' Enter is always consumed on this path, whether or not a match was
                        ' found. Only the TAB keys sent above depend on the lookup result.
                        RaiseEvent EnterKey_Pressed(Me)
                        Return True         'Stops the ENTER key sending the POST WPF key press
                    Case Keys.Tab
                        ' The result is ignored. With ParamName the lookup suppresses the
                        ' browse dialog, so Tab never opens the parameter list. The base call
                        ' then moves focus, and the function returns True at the end.
                        IsExactMatch()
                        MyBase.ProcessDialogKey(keyData)
                    Case Else
                        Return MyBase.ProcessDialogKey(keyData)
                End Select
            End If
        Catch ex As System.Exception
            '20240426 - Added If condition to make sure _chlHandler is not nothing before calling Err_Handler - case 74641
            If Not IsNothing(_chlHandler) Then
                _chlHandler.Err_Handler(System.Reflection.MethodBase.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
            End If
        End Try
        ' This is also reached after the Tab case and after any exception, so those keys are
        ' reported as handled.
        Return True         'Stops the ENTER key sending the POST WPF key press
    End Function

    ''' <summary>
    ''' Get the details from the database of the entered Code
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function LookupCode(ByVal bBrowse As Boolean) As Boolean
        Try
            ' Without a central handler no lookup is possible. The function also returns
            ' False, its default value, when neither ParamName nor MenuName is set.
            If _chlHandler Is Nothing Then Return False     'Not set up properly
            ' ParamName takes priority over MenuName when both are set.
            If _sParamName.Length > 0 Then
                Return LookupParam(bBrowse, False, False)
            ElseIf _sMenuName.Length > 0 Then
                Return LookupMenu(bBrowse, False, False)
            End If
        Catch ex As System.Exception
            '20240426 - Added If condition to make sure _chlHandler is not nothing before calling Err_Handler - case 74641
            If _chlHandler IsNot Nothing Then
                _chlHandler.Err_Handler(System.Reflection.MethodBase.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
            End If
            Return False            'Nothing found
        End Try
    End Function

    ''' <summary>
    ''' If the browse button is clicked then list the available options
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BrowseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            LookupCode(True)        'Display the listbox whatever
        Catch ex As System.Exception
            _chlHandler.Err_Handler(System.Reflection.MethodBase.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Did we get an exact match from SelectCodeDescription?
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function IsExactMatch() As Boolean
        Try
            ' An empty box counts as a match, so Tab out of a blank field does no lookup.
            If _lID > 0 Then Return True    'ID must have been set manually so do not try and look up
            If Me.Text = "" Then Return True 'Empty text box has exact match (i.e. nothing!) so do not try and look up
            If _sParamName.Length > 0 Then
                Return LookupParam(False, True, True)
            ElseIf _sMenuName.Length > 0 Then
                If Not _iDetailsObject Is Nothing Then
                    Dim lID As Long = _lID
                    Dim bReturn As Boolean
                    bReturn = _iDetailsObject.GetDetails(lID, _sCode, _sDescription, _sSearchField1Value, _sSearchField2Value, eSearchField.Code, _chlHandler)
                    ' This is assigned through the property so ID_Changed fires when
                    ' GetDetails changes the ID.
                    ID = lID
                    DisplayFull()
                    Return bReturn
                Else
                    Return LookupMenu(False, True, True)
                End If
            End If
        Catch ex As Exception
            _chlHandler.Err_Handler(System.Reflection.MethodBase.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
            Return False
        End Try
    End Function

#End Region

#Region "Lookup information"

    ''' <summary>
    ''' Show the parameter information
    ''' </summary>
    ''' <param name="bAlwaysBrowse"></param>
    ''' <param name="bExactMatch"></param>
    ''' <param name="bSuppressBrowse"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function LookupParam(ByVal bAlwaysBrowse As Boolean, ByVal bExactMatch As Boolean, ByVal bSuppressBrowse As Boolean) As Boolean
        Try
            ' A browse from the button skips the search entirely and opens the list.
            Dim bBrowse As Boolean = bAlwaysBrowse
            Dim lEnumID As Long
            Dim eInputType As SearchParam_Types
            Dim frmListing As frmParamListbox
            Dim eResult As ManageParameters.RecordsFound
            Dim sText As String
            Dim lImageID As Long
            If Not bAlwaysBrowse Then
                If bExactMatch Then
                    eInputType = SearchParam_Types.EXACT_MATCH
                Else
                    eInputType = SearchParam_Types.PARTIAL_MATCH
                End If
                eResult = _prmParam.SearchParamID(_sParamName, eInputType, Me.Code, lEnumID, _sCode, _sDescription, _dNumericValue, lImageID, _hstSearchCondition)
                Select Case eResult
                    Case ManageParameters.RecordsFound.RECORD_FOUND
                        Me.ID = lEnumID
                        ' Parameters can carry their own image ID, which is separate from the
                        ' parameter ID.
                        If lImageID > 0 Then LoadImageDetails(lImageID)
                        Return True         'Success
                    Case ManageParameters.RecordsFound.RECORD_MULTI_FOUND, ManageParameters.RecordsFound.RECORD_NO_MATCH
                        ' RECORD_MULTI_FOUND and RECORD_NO_MATCH lead to the browse list. Any
                        ' other result neither browses nor succeeds, and the function returns
                        ' False.
                        bBrowse = True
                    Case Else
                End Select
            End If
            If bBrowse And Not bSuppressBrowse Then
                Dim tbxText As New TextBox
                ' When browsing from the button with an ID already chosen, the search text is
                ' left blank so the full list opens instead of one filtered to the current
                ' code.
                If bAlwaysBrowse And Me.ID > 0 Then
                    sText = ""
                Else
                    sText = _sCode
                End If
                tbxText.Text = sText
                frmListing = _prmParam.BrowseParameter(_sParamName, tbxText, Nothing, lEnumID, sText, _hstSearchCondition)
                If frmListing.ID > 0 Then
                    ' Code and Description are assigned before ID, so ID_Changed handlers
                    ' already see the new code and description. The ID is taken from lEnumID,
                    ' while the other values come from the listing form.
                    Me.Code = frmListing.Code
                    Me.Description = frmListing.Description
                    Me.NumericValue = frmListing.NumField1
                    Me.ID = lEnumID
                    lImageID = frmListing.ImageRefID
                    If lImageID > 0 Then LoadImageDetails(lImageID)
                    Return True     'Success
                End If
            End If
        Catch ex As System.Exception
            _chlHandler.Err_Handler(System.Reflection.MethodBase.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
        End Try
        Return False            'Nothing found
    End Function

    Private Function LookupMenu(ByVal bAlwaysBrowse As Boolean, ByVal bExactMatch As Boolean, ByVal bSuppressBrowse As Boolean) As Boolean
        Try
            Dim frmListing As AdvancedSearch.Listing
            Dim bBrowse As Boolean
            Dim eResult As System.Windows.Forms.DialogResult
            ' The details object is tried first. If it finds nothing, the listing form is
            ' still used below.
            If Not IsNothing(_iDetailsObject) And Not bAlwaysBrowse Then
                Dim lID As Long = _lID
                Dim bReturn As Boolean
                bReturn = _iDetailsObject.GetDetails(lID, _sCode, _sDescription, _sSearchField1Value, _sSearchField2Value, eSearchField.Code, _chlHandler)
                ID = lID
                If bReturn Then
                    Return True     'Success
                End If
            End If
            bBrowse = bAlwaysBrowse

            frmListing = _chlHandler.ApplicationObject.GetForm(_sMenuName)
            frmListing.QueryObject = Me
            ' 20221214 71616 Assign any conditions to SearchCondition object in Listing form that are
            ' set in text box. i.e. txtMenuName.SearchCondition("ProcessTypeID") = Me.ProcessTypeID
            For Each sKey As String In _hstSearchCondition.Keys
                frmListing.SearchCondition(sKey) = _hstSearchCondition(sKey)
            Next
            frmListing.Initialise()
            frmListing.ExactMatch = bExactMatch
            frmListing.SearchField1 = _sSearchField1Value
            frmListing.SearchField2 = _sSearchField2Value

            If bAlwaysBrowse Then
                ' When browsing from the button, the search is pre-filled only while no record
                ' is chosen.
                If ID = 0 And Code <> "" Then frmListing.txtSearch.Text = Code
            Else
                If Code <> "" Then frmListing.txtSearch.Text = Code
                ' With no code but a search field value, the list is loaded at once so the
                ' search fields alone filter it.
                If Code = "" And (_sSearchField1Value <> "" Or _sSearchField2Value <> "") Then
                    frmListing.ListData()
                End If
            End If
            If Not bAlwaysBrowse Then
                If Not frmListing.HasListed Or frmListing.FingerVisible Then
                    frmListing.ListData()
                End If
                '20240711, 88317 - Included frmListing.dgListing.Rows_Count = 0 to this condition
                If frmListing.dgListing.Rows_Count > 1 Or frmListing.dgListing.Rows_Count = 0 Or (frmListing.dgListing.IncludeSummaryRow And frmListing.dgListing.Rows_Count = 1) Then
                    'This is always doing a browse and the rowcount = 1 is due to SummaryRow being part of row count
                    'so will need to add the extra condition as shown above in order to proper display the forLookup listing
                    bBrowse = True
                End If
            End If
            'Not detected as partial                    else detected as partial
            'Browse (bAlwaysBrowse = True)               Don't browse 	
            'Could be an exact match detected	        Could be an exact match detected
            'Browse only for multiple possibles
            'Browse (bAlwaysBrowse = True)               Don't browse
            'Could be an exact match detected	        No result

            If bBrowse And Not bSuppressBrowse Then
                eResult = frmListing.ShowDialog()
            Else
                If Not frmListing.HasListed Then
                    frmListing.ListData()
                End If
                ' Without the dialog, the first row is selected and taken as the result.
                frmListing.dgListing.Select(0) '20240821 case 91279 - Do not select last row, select first row
                frmListing.SelectRow()
            End If
            If frmListing.ID > 0 Then
                ' This follows the same order as the parameter path: values first, then ID, so
                ' ID_Changed observers see a consistent record.
                Me.NumericValue = frmListing.NumericValue
                Me.Code = frmListing.Code
                Me.Description = frmListing.Description
                Me.ID = frmListing.ID
                Return True 'Success
            Else
                ' The form is closed only when no record was chosen.
                frmListing.Close()
            End If
        Catch ex As System.Exception
            '20240426 - Added If condition to make sure _chlHandler is not nothing before calling Err_Handler - case 74641
            If Not IsNothing(_chlHandler) Then
                _chlHandler.Err_Handler(System.Reflection.MethodBase.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
            End If
        End Try
        Return False    'Nothing found
    End Function

    ''' <summary>
    ''' An lID of 0 keeps the current ID. _lID is set directly, so ID_Changed is not raised
    ''' here.
    ''' </summary>
    Public Sub PopulateDetails(Optional ByVal lID As Long = 0)
        Try
            ' Boxes that use only MenuName with no details object are not populated.
            If _iDetailsObject Is Nothing And _sParamName = "" Then Exit Sub
            Dim bReturn As Boolean
            Dim sCode As String = ""
            Dim sDescription As String = ""
            If lID > 0 Then
                _lID = lID
            End If
            If _sParamName <> "" Then
                Dim clsParam As cls_Param
                If _lID > 0 Then
                    clsParam = _prmParam.GetParamClass(_sParamName, _lID)
                Else
                    clsParam = New cls_Param
                    ClearImageDetails()
                End If
                _sCode = clsParam.Code
                _sDescription = clsParam.Description
                _dNumericValue = clsParam.NumField1
                ' A non-zero ID that yields no code and no description is highlighted in
                ' Salmon. The ID setter clears that colour when the ID next changes.
                If clsParam.Code = "" And clsParam.Description = "" And _lID > 0 Then
                    MyBase.BackColor = System.Drawing.Color.Salmon
                End If
                If clsParam.ImageID > 0 Then
                    LoadImageDetails(clsParam.ImageID)
                Else
                    ClearImageDetails()
                End If
                DisplayFull()
            Else
                ' Only do a lookup if there is a key
                If _lID = 0 Then
                    sCode = ""
                    sDescription = ""
                    ClearImageDetails()
                    bReturn = True
                Else
                    bReturn = _iDetailsObject.GetDetails(_lID, sCode, sDescription, _sSearchField1Value, _sSearchField2Value, eSearchField.ID, _chlHandler)
                End If
                If bReturn Then
                    _sCode = sCode
                    _sDescription = sDescription
                    If MyBase.BackColor = System.Drawing.Color.Salmon Then
                        MyBase.BackColor = System.Drawing.SystemColors.Window
                    End If
                Else
                    _sCode = ""
                    _sDescription = ""
                    ' A failed lookup blanks the text and marks the box Salmon. A later
                    ' successful lookup restores the Window colour.
                    MyBase.BackColor = System.Drawing.Color.Salmon
                    ClearImageDetails()
                End If
                DisplayFull()
            End If
        Catch ex As System.Exception
            '20240426 - Added If condition to make sure _chlHandler is not nothing before calling Err_Handler - case 74641
            If Not IsNothing(_chlHandler) Then
                _chlHandler.Err_Handler(System.Reflection.MethodBase.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
            End If
        End Try
    End Sub

#End Region

#Region "Query descriptor"

    ''' <summary>
    ''' Generate the WHERE condition
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Generate_Where() As String Implements RalviNix.iQueryGeneration.Generate_Where '20240426 - Changed Private to Public - case 74641 
        ' An empty string is returned if reading the condition fails.
        Generate_Where = ""
        Try
            'a code or description has been entered so add a where condition matching the entered information to the data to be read
            Generate_Where = _sCondition
        Catch ex As System.Exception
            '20240426 - Added If condition to make sure _chlHandler is not nothing before calling Err_Handler - case 74641
            If Not IsNothing(_chlHandler) Then
                _chlHandler.Err_Handler(System.Reflection.MethodBase.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
            End If
        End Try
    End Function

#End Region

#Region "Show details"
    'If this is a multi line text box then a popup will show the full text
    Protected Overrides Sub OnMouseHover(ByVal e As System.EventArgs)
        Try
            MyBase.OnMouseHover(e)          'Raise the normal event
            ' The tooltip is shown only for a looked-up value. It is suppressed while the box
            ' has focus so it does not cover the text being edited.
            If _lID > 0 AndAlso _bShowTextBoxTooltip Then
                _tipToolTip.Active = Not Me.Focused
                _tipToolTip.SetToolTip(Me, Me.Text)
            End If
        Catch ex As System.Exception
            '20240426 - Added If condition to make sure _chlHandler is not nothing before calling Err_Handler - case 74641
            If Not IsNothing(_chlHandler) Then
                _chlHandler.Err_Handler(System.Reflection.MethodBase.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
            End If
        End Try
    End Sub
    'Some records have images attached, so read the image and show that as the button
    Private Sub LoadImageDetails(ByVal lImageID As Long)
        Try
            ' Without a linked image button, nothing is read from the database.
            If _btnImageBrowseButton Is Nothing Then Exit Sub
            Dim imgFromDatabase As System.Drawing.Image = Nothing
            Dim dseImage As System.Data.DataSet
            Dim eError As DBConnector.TrueFalseErrorType
            dseImage = _chlHandler.DatabaseObject.GetDataSet("SELECT ImageContent FROM Images WHERE ID = " & lImageID)
            eError = _chlHandler.DatabaseObject.DatasetIsEmpty(dseImage)
            Select Case eError
                Case DBConnector.TrueFalseErrorType.FALSE_ERROR
                    '20170915 - 24861: Functionality for placeholder image schemes
                    imgFromDatabase = System.Drawing.Image.FromStream(New System.IO.MemoryStream(CType(dseImage.Tables(0).Rows(0)("ImageContent"), Byte())))
                Case DBConnector.TrueFalseErrorType.ERROR_ERROR
                    _chlHandler.Err_Handler(System.Reflection.MethodBase.GetCurrentMethod.Name, _chlHandler.DatabaseObject.GetErrorException, MsgBoxStyle.Critical)
            End Select
            ' Only an image that decodes with a positive height replaces the button face.
            ' Otherwise the button is left as it was.
            If Not imgFromDatabase Is Nothing AndAlso imgFromDatabase.Height > 0 Then
                _btnImageBrowseButton.BackgroundImage = imgFromDatabase
                _btnImageBrowseButton.BackgroundImageLayout = ImageLayout.Zoom
                ' The Default border is switched to 3D so the image reads as a button. Any
                ' other chosen style is kept.
                If _btnImageBrowseButton.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.Default Then
                    _btnImageBrowseButton.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.Style3D
                End If
                _btnImageBrowseButton.Appearance.BackColor = System.Drawing.Color.Transparent
                _btnImageBrowseButton.Appearance.Options.UseBackColor = True
                ' The caption is cleared so it does not draw over the image.
                _btnImageBrowseButton.Text = ""
            End If
        Catch ex As System.Exception
            _chlHandler.Err_Handler(System.Reflection.MethodBase.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
        End Try
    End Sub
    'Clear the image
    Private Sub ClearImageDetails()
        Try
            If Not _btnImageBrowseButton Is Nothing Then
                _btnImageBrowseButton.BackgroundImage = Nothing
                _btnImageBrowseButton.Appearance.BackColor = System.Drawing.SystemColors.Control
                ' The "..." caption marks the button as a plain browse button again.
                _btnImageBrowseButton.Text = "..."
            End If
        Catch ex As System.Exception
            _chlHandler.Err_Handler(System.Reflection.MethodBase.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
        End Try
    End Sub
    'Special button with an image and allows a special tooltip popup
    Private Sub ImageButton_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The tooltip needs ShowButtonTooltip and a non-empty description. Setting
        ' ShowButtonTooltip False stops a second tooltip appearing beside the text box's own.
        If _bShowButtonTooltip And _sDescription <> "" And Not _btnImageBrowseButton Is Nothing Then
            _tipToolTip.SetToolTip(Me._btnImageBrowseButton, _sDescription)
        End If
    End Sub

#End Region

#Region "Tidy up"

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            Try
                _tipToolTip.RemoveAll()
                _tipToolTip.Dispose()
                ' ID_ChangedEvent is the event's backing delegate field, which VB names by
                ' adding Event. It is Nothing when there are no subscribers.
                If Not ID_ChangedEvent Is Nothing Then
                    For Each d In ID_ChangedEvent.GetInvocationList
                        RemoveHandler ID_Changed, CType(d, ID_ChangedEventHandler)
                    Next d
                End If
                If Not EnterKey_PressedEvent Is Nothing Then
                    For Each d In EnterKey_PressedEvent.GetInvocationList
                        RemoveHandler EnterKey_Pressed, CType(d, EnterKey_PressedEventHandler)
                    Next d
                End If

            Catch ex As Exception
                If Not IsNothing(_chlHandler) Then
                    _chlHandler.Err_Handler(System.Reflection.MethodBase.GetCurrentMethod.Name, ex, MsgBoxStyle.Critical)
                End If
            End Try
        Finally
            ' The base Dispose runs even if unhooking the handlers throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

End Class
