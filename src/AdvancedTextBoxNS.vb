Option Compare Text

Imports System.ComponentModel
Imports DevExpress.XtraEditors.Controls

Imports CentralHandlerLibrary.CentralHandlerLib
Imports LANTAVIA_DX_Controls


''' <summary>
''' This class provides NS checkbox functionality for the Advanced TextBox
''' </summary>
''' <remarks></remarks>
Public Class AdvancedTextBoxNS
    Inherits AdvancedTextBox

    'declare WithEvents field for NS checkbox
    Private WithEvents chkNS As StdCheckBox

    Dim strChangedMSGCode As String
    Dim strChangedMSGArgs() As String
    Private _bIsLoading As Boolean = False
    Private _bRepressMSG As Boolean = False
    Private txtDescription As StdTextBox

    Public Sub New()
        MyBase.New()
        strChangedMSGCode = "stdNSCheckBoxValueChanged"
        strChangedMSGArgs = New String() {}
    End Sub

    Public Property RepressMSG() As Boolean
        Get
            Return _bRepressMSG
        End Get
        Set(ByVal value As Boolean)
            _bRepressMSG = value
        End Set
    End Property
    Public Property SetDescriptionTextBox() As StdTextBox
        Get
            Return txtDescription
        End Get
        Set(ByVal value As StdTextBox)
            txtDescription = value
        End Set
    End Property

    'Get/Set the NS checkbox as of the main-form
    ''' <summary>
    ''' The NSCheckbox at the main form as a property MUST be set aka loaded in the main Forms Loading-Event 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property NSCheckBox() As StdCheckBox
        Get
            Return chkNS
        End Get
        Set(ByVal value As StdCheckBox)
            chkNS = value
            'We want to initialize the NSCheckBox as "False" in any aplliction since it should be handled the way that:
            'FIRST: Set an ID into the T-Box
            'SECOND: Participate the NS stuff by setting the Bool variable on the containing form
            _bIsLoading = True
            If chkNS IsNot Nothing Then
                chkNS.Checked = False
            End If
            _bIsLoading = False
        End Set
    End Property

    Public Property ChangedMSGCode() As String
        Get
            Return strChangedMSGCode
        End Get
        Set(ByVal value As String)
            strChangedMSGCode = value
        End Set
    End Property
    ''' <summary>
    ''' Usually, the (MainTopic)-Number gets displayed in the "ChangedMSGArgs".
    ''' BUT the MainTopic could be a "Benchmark" - then it should be the name of the Benchmark which should be displayed
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ChangedMSGArgs() As String()
        Get
            Return strChangedMSGArgs
        End Get
        Set(ByVal value As String())
            strChangedMSGArgs = value
        End Set
    End Property

    Private Sub ChangeCheckBox_Handler() Handles chkNS.CheckedChanged
        Try
            'unload blocks
            If _bIsLoading Then Exit Sub
            'set block and process
            _bIsLoading = True
            ChangeCheckBox()
            'free block
            _bIsLoading = False
        Catch ex As Exception

            GetCentralHandler.Err_Handler(System.Reflection.MethodBase.GetCurrentMethod().Name, ex, MsgBoxStyle.Critical)
        End Try
    End Sub

    Protected Overridable Function ChangeCheckBox() As Boolean
        Dim result As Boolean = False
        Dim authorization As MsgBoxResult
        Try
            ' Runs after the checkbox has already changed, so Checked holds the new state. The
            ' box counts as empty if it was just ticked with ID 0, or just unticked with empty
            ' Text. Either way no entry would be lost, so no confirmation is asked.
            Dim boIsEmptyTextBox As Boolean = CheckTextBoxIsEmptyWhileInTransition()
            If Not RepressMSG AndAlso Not boIsEmptyTextBox Then
                authorization = GetCentralHandler.MLMsg_Handler(strChangedMSGCode, MsgBoxStyle.YesNo, ChangedMSGArgs)
            End If
            ' Passes when no prompt was shown (messages suppressed or nothing to lose) or the
            ' user answered Yes. When no prompt is shown, authorization keeps its default
            ' value, so only the first clause can pass.
            If Not (Not RepressMSG AndAlso Not boIsEmptyTextBox) OrElse authorization = MsgBoxResult.Yes Then

                ' Any previous entry is cleared in both directions, since neither a "not
                ' specified" entry nor a fresh normal entry keeps the old ID.
                ID = 0
                Text = ""
                ' A ticked box turns lookup off and hides the browse button. Unticking turns
                ' both back on.
                SuppressLookup = chkNS.Checked
                If Me.BrowseButton IsNot Nothing Then
                    BrowseButton.Visible = Not chkNS.Checked
                End If
                If txtDescription IsNot Nothing Then
                    txtDescription.Text = ""
                End If
                result = True
            Else
                ' Undoes the user's click when they decline. The handler's _bIsLoading flag is
                ' still True here, so the CheckedChanged this raises exits at once instead of
                ' prompting again.
                chkNS.Checked = Not chkNS.Checked
                result = False
            End If

        Catch ex As Exception

            GetCentralHandler.Err_Handler(System.Reflection.MethodBase.GetCurrentMethod().Name, ex, MsgBoxStyle.Critical)
        End Try
        ' Returns False if the user declined or an error was reported.
        Return result
    End Function
    ''' <summary>
    ''' Checks if "Atb.ID = 0" and NSCheckbox.checked -> TRUE
    ''' Checks if "Atb.Text=""" and NSCheckBox not checked -> TRUE
    ''' </summary>
    ''' <returns>True if the text box is empty while the NS state changes</returns>
    ''' <remarks></remarks>
    Private Function CheckTextBoxIsEmptyWhileInTransition() As Boolean
        Dim result As Boolean = False
        Try
            If NSCheckBox IsNot Nothing Then
                result = ((ID = 0 AndAlso NSCheckBox.Checked)) OrElse
                            ((Me.Text = "") AndAlso (NSCheckBox.Checked) = False)
            End If
        Catch ex As Exception
            GetCentralHandler.Err_Handler(System.Reflection.MethodBase.GetCurrentMethod().Name, ex, MsgBoxStyle.Critical)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' We are loading a DATASET with a SPECIFIC ID --> select the ID and usually assume that this is a normal AtB
    ''' BUT IF the ID==0 and an NS Atb-ID is given then we have to set the Atb as NS
    ''' </summary>
    ''' <param name="lIDToBeSet"></param>
    ''' <param name="sDescription">Description to display</param>
    ''' <remarks></remarks>
    Public Sub LoadNSTextBox(ByVal lIDToBeSet As Long, ByVal lIDOfMainFormObject As Long, ByVal sCode As String, Optional ByVal sDescription As String = "")
        Try
            ' Takes the normal path unless lIDToBeSet is 0 or less, lIDOfMainFormObject is
            ' nonzero, and there is a code or description to show. For example, (0, 5, "X")
            ' shows "X" as a "not specified" entry, while (0, 0, "X") loads ID 0 normally.
            If Not (lIDToBeSet <= 0 AndAlso lIDOfMainFormObject <> 0) OrElse (sCode = "" AndAlso (txtDescription Is Nothing OrElse sDescription = "")) Then 'normal AtB handling
                ' Keeps the caller's RepressMSG setting so unticking here never prompts, then
                ' puts it back.
                Dim blSupressMSG As Boolean = RepressMSG
                RepressMSG = True
                'uncheck NS Checkbox
                NSCheckBox.Checked = False
                RepressMSG = blSupressMSG

                'assign ID, then populate which will result in returning TextBox to normal AtB:
                ID = lIDToBeSet
                PopulateDetails(0)
                If txtDescription IsNot Nothing Then
                    txtDescription.Text = Description
                End If


            Else 'This is the "we want to show the NS_Atb" handling
                Dim blSupressMSG As Boolean = RepressMSG
                RepressMSG = True
                ' Ticking runs ChangeCheckBox, which clears Text and the description. So sCode
                ' and sDescription must be assigned only after this line.
                NSCheckBox.Checked = True
                RepressMSG = blSupressMSG
                Text = sCode
                If txtDescription IsNot Nothing Then
                    txtDescription.Text = sDescription
                End If
            End If
        Catch ex As Exception

            GetCentralHandler.Err_Handler(System.Reflection.MethodBase.GetCurrentMethod().Name, ex, MsgBoxStyle.Critical)

        End Try
    End Sub

End Class
