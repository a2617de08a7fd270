' Lets the user search accounts-receivable master records by name, AR number or telephone and pick
' one, then returns the choice through read-only properties after the form closes. The caller
' builds the form with the shared global variables and transaction values. Load resets the
' selection, and the search text comes from the keyboard or the on-screen keypad, whose buttons
' write into txtTarget. SubmitButtonProcess queries the database into dtCharMaster and fills
' lvwSearchResult in the same row order; selecting a row copies that row's values into the backing
' fields and closes the form. Cancel or Close leaves the row id at -1 and the AR number empty.
#Region "Import"
Imports System.Data.SqlClient
Imports System.Math
Imports FrontUtil
Imports POSAuthorizeAndMessageModule
#End Region
Friend Class frmSearchAccountNoForAR

#Region "Decleration"
    Dim clsVariable As ClassGlobalVariable
    Dim txtTarget As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Holds the last search result. List item i shows row i, and the select handler relies on that
    ''' to map the selected item back to its row.
    ''' </summary>
    Dim dtCharMaster As DataTable
    ''' <summary>
    ''' Sub-item positions of the result columns in each list item. Position 0 is the item's own
    ''' text, left empty, so the AR number lands at 1 and the telephone at 7, matching the order
    ''' InsertDataIntoListView adds them.
    ''' </summary>
    Private Const POS_ARNO As Integer = 1
    Private Const POS_NAME As Integer = 2
    Private Const POS_ADDR1 As Integer = 3
    Private Const POS_ADDR2 As Integer = 4
    Private Const POS_ADDR3 As Integer = 5
    Private Const POS_ADDR4 As Integer = 6
    Private Const POS_TELEPHONE As Integer = 7
#Region "propertie"

    ''' <summary>
    ''' -1 means no account was chosen; otherwise it comes from the rowids column of the selected
    ''' result row.
    ''' </summary>
    Public ReadOnly Property SelectRowID() As Integer
        Get
            Return _rowID
        End Get
    End Property
    Public ReadOnly Property SelectARNo() As String
        Get
            Return _arNo
        End Get
    End Property
    Public ReadOnly Property SelectAcNo() As String
        Get
            Return _acNo
        End Get
    End Property
    Public ReadOnly Property SelectMasterName() As String
        Get
            Return _mstName
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Transaction values handed in by the caller and kept for the form's lifetime; the shown code
    ''' only stores them.
    ''' </summary>
    Private _transID As Integer
    Private _transComID As Integer
    Private _payPrice As Decimal
    Private _rowID As Integer
    Private _arNo As String
    Private _acNo As String
    Private _mstName As String
    Public Sub New(ByVal clsGlobal As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal payPrice As Decimal)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Sets captions before clsVariable is assigned, which works because SetTextInControl reads
        ' only the language function, not the global variables.
        SetControlPropertyInForm()
        clsVariable = clsGlobal
        ' Add any initialization after the InitializeComponent() call.
        pnlNumberKeyPad.Visible = False
        _transID = transID
        _transComID = transComID
        _payPrice = payPrice
    End Sub

#End Region

    ''' <summary>
    ''' Resets the selection to its "none" state (-1 and an empty AR number) and points the keypad
    ''' at the search box. Both the AR number and Name options are set checked; if both stay
    ''' checked, SubmitButtonProcess tests AR number before Name, so its test order decides the
    ''' search type.
    ''' </summary>
    Private Sub frmSearchAccountNoForAR_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dtCharMaster = New DataTable
        optARNo.Checked = True
        _arNo = ""
        _rowID = -1
        txtSearch.Select()
        txtTarget = txtSearch
        optName.Checked = True
        ' Select stays disabled until a search returns at least one row.
        xcmdSelectAccount.Enabled = False
    End Sub

#Region "number keypad click event"
    Private Sub xcmdOne_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdOne.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "1")
    End Sub
    Private Sub xcmdTwo_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdTwo.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "2")
    End Sub
    Private Sub xcmdThree_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdThree.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "3")
    End Sub
    Private Sub xcmdFour_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdFour.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "4")
    End Sub
    Private Sub xcmdFive_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdFive.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "5")
    End Sub
    Private Sub xcmdSix_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdSix.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "6")
    End Sub
    Private Sub xcmdSeven_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdSeven.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "7")
    End Sub
    Private Sub xcmdEight_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdEight.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "8")
    End Sub
    Private Sub xcmdNine_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdNine.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "9")
    End Sub
    Private Sub xcmdZero_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdZero.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "0")
    End Sub
    Private Sub xcmdPoint_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdPoint.Click
        ' The point button is the only keypad button that passes True as the extra argument to the
        ' keypad helper.
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, ".", True)
    End Sub
    ''' <summary>
    ''' Each search option only re-shows and focuses the search box; the chosen option is read
    ''' later, when the search runs.
    ''' </summary>
    Private Sub optARNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optARNo.CheckedChanged
        txtSearch.Visible = True
        txtSearch.Select()
    End Sub
    Private Sub optTelephone_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optTelephone.CheckedChanged
        txtSearch.Visible = True
        txtSearch.Select()
    End Sub
    Private Sub optName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optName.CheckedChanged
        txtSearch.Visible = True
        txtSearch.Select()
    End Sub
    Private Sub xcmdKeyPadOK_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdKeyPadOK.Click
        SubmitButtonProcess()
    End Sub
    ''' <summary>
    ''' Runs the search: validates the text, maps the checked option to a search type, loads
    ''' matching rows into dtCharMaster and rebuilds the list from them.
    ''' </summary>
    Private Sub SubmitButtonProcess()
        Dim i As Integer
        Dim searchText As String
        Dim searchType As GlobalVariable.searchARAccountType

        ' Text made only of spaces counts as empty: the user gets a message and the old results
        ' stay in the list.
        If Trim(txtSearch.Text) = "" Then
            POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(67, 23, "กรุณาใส่ข้อมูลเพื่อทำการค้นหา"), POSLanguageFunction.GetLanguageText(67, 24, "Invalid Data"), MessageBoxIcon.Exclamation)
            txtSearch.Select()
            Return
        End If

        ' Telephone is tested first, then AR number, then Name. With none checked, the method
        ' returns without a message and without touching the list.
        If optTelephone.Checked Then
            searchType = GlobalVariable.searchARAccountType.Telephone
        ElseIf optARNo.Checked Then
            searchType = GlobalVariable.searchARAccountType.ARNo
        ElseIf optName.Checked Then
            searchType = GlobalVariable.searchARAccountType.Name
        Else
            Return
        End If

        searchText = Trim(txtSearch.Text)

        ' The previous table is replaced, so row indexes from an earlier search no longer apply;
        ' that is why the list is cleared right after.
        dtCharMaster = LinkComancheSQL.CMC_SearchARAccountDetail(clsVariable.POSDBUtil, clsVariable.POSConn_AR, searchText, searchType, True)

        lvwSearchResult.Items.Clear()
        For i = 0 To dtCharMaster.Rows.Count - 1
            ' DBNull values are overwritten with empty strings in the table itself, because
            ' converting DBNull to the String parameters of InsertDataIntoListView or to the
            ' string backing fields raises an error. mst_fax is cleaned too, though it is not
            ' shown.
            If IsDBNull(dtCharMaster.Rows.Item(i).Item("mst_arno")) Then dtCharMaster.Rows(i).Item("mst_arno") = ""
            If IsDBNull(dtCharMaster.Rows.Item(i).Item("mst_acno")) Then dtCharMaster.Rows(i).Item("mst_acno") = ""
            If IsDBNull(dtCharMaster.Rows.Item(i).Item("mst_name")) Then dtCharMaster.Rows(i).Item("mst_name") = ""
            If IsDBNull(dtCharMaster.Rows.Item(i).Item("mst_add1")) Then dtCharMaster.Rows(i).Item("mst_add1") = ""
            If IsDBNull(dtCharMaster.Rows.Item(i).Item("mst_add2")) Then dtCharMaster.Rows(i).Item("mst_add2") = ""
            If IsDBNull(dtCharMaster.Rows.Item(i).Item("mst_add3")) Then dtCharMaster.Rows(i).Item("mst_add3") = ""
            If IsDBNull(dtCharMaster.Rows.Item(i).Item("mst_add4")) Then dtCharMaster.Rows(i).Item("mst_add4") = ""
            If IsDBNull(dtCharMaster.Rows.Item(i).Item("mst_tel")) Then dtCharMaster.Rows(i).Item("mst_tel") = ""
            If IsDBNull(dtCharMaster.Rows.Item(i).Item("mst_fax")) Then dtCharMaster.Rows(i).Item("mst_fax") = ""
            InsertDataIntoListView(dtCharMaster.Rows(i).Item("mst_arno"), dtCharMaster.Rows(i).Item("mst_name"), dtCharMaster.Rows(i).Item("mst_add1"), dtCharMaster.Rows(i).Item("mst_add2"), dtCharMaster.Rows(i).Item("mst_add3"), dtCharMaster.Rows(i).Item("mst_add4"), dtCharMaster.Rows(i).Item("mst_tel"))
        Next
        ' Select is enabled only when the search produced rows; a result of 0 rows leaves it
        ' disabled.
        If lvwSearchResult.Items.Count > 0 Then
            xcmdSelectAccount.Enabled = True
        Else
            xcmdSelectAccount.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Clears the AR number and sets the row id to -1 so the caller sees no selection; _acNo and
    ''' _mstName keep whatever they held.
    ''' </summary>
    Private Sub xcmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click, xcmdClose.Click
        _arNo = ""
        _rowID = -1
        Me.Close()
    End Sub
    ''' <summary>
    ''' Clears txtSearch directly, not txtTarget.
    ''' </summary>
    Private Sub xcmdKeyPadClear_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdKeyPadClear.Click
        txtSearch.Text = ""
    End Sub
    Private Sub xcmdKeyPadBack_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdKeyPadBack.Click
        ' The empty check is needed because Mid with a length of -1 raises an error. For "123" the
        ' result is "12".
        If Not (txtTarget.Text = "") Then
            txtTarget.Text = Mid(txtTarget.Text, 1, Len(txtTarget.Text) - 1)
        End If
    End Sub

#End Region

#Region "select language and setting layout buttons and text in form"

    Private Sub SetControlPropertyInForm()
        SetTextInControl()
        SetFontInControl()
        SetFunctionButtonProperty()
    End Sub

    Private Sub SetFontInControl()
    End Sub

    ''' <summary>
    ''' Keypad captions are fixed. The rest come from POSLanguageFunction with section 67 and the
    ''' given text id, and the third argument is the default text.
    ''' </summary>
    Private Sub SetTextInControl()
        xcmdZero.Text = "0"
        xcmdOne.Text = "1"
        xcmdTwo.Text = "2"
        xcmdThree.Text = "3"
        xcmdFour.Text = "4"
        xcmdFive.Text = "5"
        xcmdSix.Text = "6"
        xcmdSeven.Text = "7"
        xcmdEight.Text = "8"
        xcmdNine.Text = "9"
        xcmdKeyPadBack.Text = "<<"
        xcmdKeyPadClear.Text = "C"
        xcmdPoint.Text = "."

        ' The first column holds each item's own text, which InsertDataIntoListView leaves empty,
        ' so its header is blank too.
        chdNo.Text = ""
        chdARNo.Text = POSLanguageFunction.GetLanguageText(67, 29, "Ar No")
        chdName.Text = POSLanguageFunction.GetLanguageText(67, 30, "Name")
        chdAddr1.Text = POSLanguageFunction.GetLanguageText(67, 31, "Addr1")
        chdAddr2.Text = POSLanguageFunction.GetLanguageText(67, 32, "Addr2")
        chdAddr3.Text = POSLanguageFunction.GetLanguageText(67, 33, "Addr3")
        chdAddr4.Text = POSLanguageFunction.GetLanguageText(67, 34, "Addr4")
        chdTel.Text = POSLanguageFunction.GetLanguageText(67, 35, "Tel.")

        optName.Text = POSLanguageFunction.GetLanguageText(67, 36, "Name")
        optARNo.Text = POSLanguageFunction.GetLanguageText(67, 37, "AR No")
        optTelephone.Text = POSLanguageFunction.GetLanguageText(67, 38, "Telephone")

        xcmdSearch.Text = POSLanguageFunction.GetLanguageText(67, 17, "Search")
        xcmdSelectAccount.Text = POSLanguageFunction.GetLanguageText(67, 18, "Select")
        xcmdCancel.Text = POSLanguageFunction.GetLanguageText(67, 19, "ยกเลิก")
        xcmdKeyPadOK.Text = POSLanguageFunction.GetLanguageText(67, 20, "Ok")
        xcmdClose.Text = POSLanguageFunction.GetLanguageText(67, 21, "Close")

        lblHeader.Text = POSLanguageFunction.GetLanguageText(67, 28, "Search Account For AR ")

        ' The header and the window title share text id 28; their defaults differ only by a
        ' trailing space.
        Me.Text = POSLanguageFunction.GetLanguageText(67, 28, "Search Account For AR")
    End Sub

    Private Sub SetFunctionButtonProperty()
    End Sub
#End Region

    ''' <summary>
    ''' Re-points the keypad at the search box whenever the box gets focus.
    ''' </summary>
    Private Sub txtSearch_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSearch.Enter
        txtTarget = txtSearch
    End Sub
    ''' <summary>
    ''' Enter with a non-empty box clicks Search, and digits and Backspace return at once. No case
    ''' sets e.Handled, so every key, letters included, is still typed into the box.
    ''' </summary>
    Private Sub txtSearch_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSearch.KeyPress
        Select Case e.KeyChar
            ' Unlike SubmitButtonProcess, this check does not trim, so a box of spaces still
            ' clicks Search and then gets the empty-data message.
            Case ChrW(13)
                If Not txtSearch.Text = "" Then
                    xcmdSearch.PerformClick()
                End If
            Case "0"c To "9"c, ChrW(Keys.Back)
                Return
        End Select
    End Sub

    Private Sub xcmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdSearch.Click
        SubmitButtonProcess()
    End Sub

    ''' <summary>
    ''' Adds the values as sub-items after the item's empty own text, in the order given by the POS_
    ''' constants.
    ''' </summary>
    Private Sub InsertDataIntoListView(ByVal arNo As String, ByVal mstName As String, ByVal addr1 As String, ByVal addr2 As String, ByVal addr3 As String, ByVal addr4 As String, ByVal telephone As String)
        Dim listViewItem As New ListViewItem
        listViewItem.SubItems.Add(arNo)
        listViewItem.SubItems.Add(mstName)
        listViewItem.SubItems.Add(addr1)
        listViewItem.SubItems.Add(addr2)
        listViewItem.SubItems.Add(addr3)
        listViewItem.SubItems.Add(addr4)
        listViewItem.SubItems.Add(telephone)
        lvwSearchResult.Items.Add(listViewItem)
    End Sub

    ''' <summary>
    ''' Copies the selected row's values into the backing fields and closes the form. Without a
    ''' selection nothing changes and the form stays open.
    ''' </summary>
    Private Sub xcmdSelectAccount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdSelectAccount.Click
        Dim index As Integer

        If lvwSearchResult.Items.Count = 0 Then
            Exit Sub
        ElseIf lvwSearchResult.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        ' The list index equals the table row index because the list is cleared and filled in row
        ' order from the current dtCharMaster. Only the first selected item is used.
        index = lvwSearchResult.SelectedItems(0).Index
        ' CInt converts the rowids value; the string fields below were already freed of DBNull
        ' during the search.
        _rowID = CInt(dtCharMaster.Rows(index).Item("rowids"))
        _arNo = dtCharMaster.Rows(index).Item("mst_arno")
        _acNo = dtCharMaster.Rows(index).Item("mst_acno")
        _mstName = dtCharMaster.Rows(index).Item("mst_name")
        Me.Close()

    End Sub

    ''' <summary>
    ''' Double-clicking a row acts like pressing Select, reusing its checks and its copying of
    ''' fields.
    ''' </summary>
    Private Sub lvwSearchResult_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwSearchResult.DoubleClick
        If lvwSearchResult.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        xcmdSelectAccount.PerformClick()
    End Sub

End Class
