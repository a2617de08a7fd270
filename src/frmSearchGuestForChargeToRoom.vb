' Lets a user find a guest by room number, name, arrival date or departure date, and pick one to
' charge to. The chosen guest is exposed through the read-only Select properties after the form
' closes. The search either runs as a direct database query into dtGuest or goes through an API
' call that fills guestResultList with rooms, each holding guests.
' clsVariable.isSendSaleDataViaAPI chooses the path, and every later handler branches on the same
' flag to read back from the matching store. Both paths add list view rows in source order, so a
' list index is the key back to a dtGuest row or, for the API, to the nth guest across all rooms.
Imports FrontUtil

Friend Class frmSearchGuestForChargeToRoom

#Region "Member_Variable"
    Private _transID As Integer
    Private _transComID As Integer
    Private _payPrice As Decimal

    ''' <summary>
    ''' The caller reads _guestRowID through SelectGuestRowID. Load and the cancel/close handler set
    ''' it to -1, and only a successful xcmdSelectGuest_Click replaces it, so -1 means no guest was
    ''' chosen.
    ''' </summary>
    Private _guestRowID As Integer
    Public ReadOnly Property SelectGuestRowID() As Integer
        Get
            Return _guestRowID
        End Get
    End Property
    Private _guestFirstName As String
    Public ReadOnly Property SelectGuestFirstName() As String
        Get
            Return _guestFirstName
        End Get
    End Property
    Private _guestLastName As String
    Public ReadOnly Property SelectGuestLastName() As String
        Get
            Return _guestLastName
        End Get
    End Property
    Private _guestRoomNo As String
    Public ReadOnly Property SelectGuestRoomNo() As String
        Get
            Return _guestRoomNo
        End Get
    End Property

    ''' <summary>
    ''' Shared settings from the caller. isSendSaleDataViaAPI decides which search path and which
    ''' result store every handler uses, and the format strings shape the displayed numbers and
    ''' dates.
    ''' </summary>
    Private clsVariable As ClassGlobalVariable
#End Region


#Region "New"

    ''' <summary>
    ''' The three transaction values are only stored here. SetControlPropertyInForm runs before
    ''' clsVariable is assigned, so the setup it calls must not read clsVariable; the shown helpers
    ''' only read language text.
    ''' </summary>
    Public Sub New(ByVal clsGlobal As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal payPrice As Decimal)

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        SetControlPropertyInForm()
        clsVariable = clsGlobal

        pnlNumberKeyPad.Visible = False

        _transID = transID
        _transComID = transComID
        _payPrice = payPrice
    End Sub

#End Region

#Region "Form_Controls"

    ''' <summary>
    ''' The text box that the keypad buttons type into. Load and txtSearch_Enter point it at
    ''' txtSearch.
    ''' </summary>
    Private txtTarget As TextBox
    ''' <summary>
    ''' Holds the database search result. Row N matches list view row N because SubmitButtonProcess
    ''' adds exactly one list item per row, in order.
    ''' </summary>
    Private dtGuest As DataTable

    ''' <summary>
    ''' Holds the API result as rooms, each with a Guest list. The list view shows one row per
    ''' guest, flattened room by room.
    ''' </summary>
    Private guestResultList As List(Of APIToCMC_Guest_RoomResult_Data)

    ''' <summary>
    ''' Column positions in lvwSearchResult. They match the order in which InsertDataIntoListView
    ''' appends subitems after the blank item text at position 0.
    ''' </summary>
    Private Const POS_ROOM As Integer = 1
    Private Const POS_FIRSTNAME As Integer = 2
    Private Const POS_LASTNAME As Integer = 3
    Private Const POS_TITLE As Integer = 4
    Private Const POS_GUESTNO As Integer = 5
    Private Const POS_PAX As Integer = 6
    Private Const POS_ARRIVAL As Integer = 7
    Private Const POS_DEPART As Integer = 8
    Private Const POS_VIP As Integer = 9

#End Region

#Region "Form_Event"

    ''' <summary>
    ''' Fresh, empty stores mean the selection handlers find nothing before the first search. Room
    ''' number becomes the default search mode.
    ''' </summary>
    Private Sub frmSearchGuest_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        dtGuest = New DataTable
        guestResultList = New List(Of APIToCMC_Guest_RoomResult_Data)

        ' Date searches start at clsUtilData.POSCurrentDate, the same date
        ' CheckValidateSelectGuest compares departure against.
        dtpSearch.Value = clsUtilData.POSCurrentDate
        optRoomNumber.Checked = True

        _guestRowID = -1

        txtSearch.Select()
        ' txtSearch gets focus and becomes the keypad target, so keypad digits go into the search
        ' box from the start.
        txtTarget = txtSearch

        ' Select stays disabled until a search puts rows into the list view.
        xcmdSelectGuest.Enabled = False
    End Sub

#End Region

#Region "Keypad_Function"

    ''' <summary>
    ''' Each digit button appends its character to whichever text box txtTarget currently names,
    ''' through the shared keypad helper.
    ''' </summary>
    Private Sub xcmdOne_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles xcmdOne.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "1")
    End Sub

    Private Sub xcmdTwo_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles xcmdTwo.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "2")
    End Sub

    Private Sub xcmdThree_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles xcmdThree.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "3")
    End Sub

    Private Sub xcmdFour_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles xcmdFour.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "4")
    End Sub

    Private Sub xcmdFive_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles xcmdFive.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "5")

    End Sub

    Private Sub xcmdSix_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles xcmdSix.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "6")
    End Sub

    Private Sub xcmdSeven_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles xcmdSeven.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "7")
    End Sub

    Private Sub xcmdEight_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles xcmdEight.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "8")
    End Sub

    Private Sub xcmdNine_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles xcmdNine.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "9")
    End Sub

    Private Sub xcmdZero_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles xcmdZero.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "0")
    End Sub

    Private Sub xcmdPoint_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles xcmdPoint.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, ".", True)
    End Sub

#End Region

#Region "Form_Search"

    ''' <summary>
    ''' Text modes show txtSearch and focus it, so typing goes straight into the search box.
    ''' </summary>
    Private Sub optRoomNumber_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optRoomNumber.CheckedChanged
        dtpSearch.Visible = False
        txtSearch.Visible = True

        txtSearch.Select()
    End Sub

    Private Sub optGuestName_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optGuestName.CheckedChanged
        dtpSearch.Visible = False
        txtSearch.Visible = True

        txtSearch.Select()
    End Sub

    ''' <summary>
    ''' Date modes swap in the date picker, and SubmitButtonProcess then reads dtpSearch.Value
    ''' instead of txtSearch.
    ''' </summary>
    Private Sub optDepartureDate_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optDepartureDate.CheckedChanged
        dtpSearch.Visible = True
        txtSearch.Visible = False
    End Sub

    Private Sub optArrivalDate_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optArrivalDate.CheckedChanged
        dtpSearch.Visible = True
        txtSearch.Visible = False
    End Sub

    Private Sub xcmdKeyPadOK_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles xcmdKeyPadOK.Click
        SubmitButtonProcess()
    End Sub

    ''' <summary>
    ''' Runs the search for the checked mode, then rebuilds lvwSearchResult from the store that
    ''' clsVariable.isSendSaleDataViaAPI selects. The Search button, the keypad OK button and Enter
    ''' in txtSearch all lead here.
    ''' </summary>
    Private Sub SubmitButtonProcess()

        ' Only the text modes need typed input; date modes always have a picker value, so they
        ' skip this blank check. Because of Trim, whitespace-only text counts as blank.
        If (optGuestName.Checked = True) Or (optRoomNumber.Checked = True) Then
            If (Trim(txtSearch.Text) = "") Then
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(67, 23, "กรุณาใส่ข้อมูลเพื่อทำการค้นหา"), POSLanguageFunction.GetLanguageText(67, 24, "Invalid Data"), MessageBoxIcon.Exclamation)
                txtSearch.Select()
                Exit Sub
            End If
        End If

        Dim optSearch As GlobalVariable.searchGuestType
        Dim searchField As String

        If (optGuestName.Checked = True) Then
            optSearch = GlobalVariable.searchGuestType.GuestName
            searchField = Trim(txtSearch.Text)
        ElseIf (optRoomNumber.Checked = True) Then
            optSearch = GlobalVariable.searchGuestType.RoomNumber
            searchField = Trim(txtSearch.Text)
        ElseIf (optArrivalDate.Checked = True) Then
            optSearch = GlobalVariable.searchGuestType.ArrivalDate
            ' The date is formatted in the form the chosen path expects: a database date string
            ' for the direct query, or the API helper's string otherwise.
            If (clsVariable.isSendSaleDataViaAPI = False) Then
                searchField = pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(dtpSearch.Value)
            Else
                searchField = LinkComancheUtilModule.GetStringDateFormatForSearchGuestToComanche(dtpSearch.Value)
            End If
        ElseIf (optDepartureDate.Checked = True) Then
            optSearch = GlobalVariable.searchGuestType.DepartureDate
            If (clsVariable.isSendSaleDataViaAPI = False) Then
                searchField = pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(dtpSearch.Value)
            Else
                searchField = LinkComancheUtilModule.GetStringDateFormatForSearchGuestToComanche(dtpSearch.Value)
            End If
        Else
            ' With no option checked there is nothing to search, so the previous list stays as it
            ' was.
            Exit Sub
        End If

        ' Direct database path. The query result replaces dtGuest, which stays the source for
        ' later selection and validation.
        If (clsVariable.isSendSaleDataViaAPI = False) Then
            dtGuest = LinkComancheSQL.CMC_SearchGuestDetailByRoomOrGuest(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, searchField, optSearch, True)

            lvwSearchResult.Items.Clear()

            ' DBNull text columns are overwritten with "" in dtGuest itself, so the selection
            ' handlers that later read the same rows also get strings.
            For intLoopData As Integer = 0 To dtGuest.Rows.Count - 1
                'Fix Bug Null
                If IsDBNull(dtGuest.Rows(intLoopData).Item("room")) Then
                    dtGuest.Rows(intLoopData).Item("room") = ""
                End If
                If IsDBNull(dtGuest.Rows(intLoopData).Item("First")) Then
                    dtGuest.Rows(intLoopData).Item("First") = ""
                End If
                If IsDBNull(dtGuest.Rows(intLoopData).Item("Last")) Then
                    dtGuest.Rows(intLoopData).Item("Last") = ""
                End If
                If IsDBNull(dtGuest.Rows(intLoopData).Item("title")) Then
                    dtGuest.Rows(intLoopData).Item("title") = ""
                End If
                If IsDBNull(dtGuest.Rows(intLoopData).Item("gst_vip")) Then
                    dtGuest.Rows(intLoopData).Item("gst_vip") = ""
                End If

                ' Guest number and pax go through the amount format string. Pax is then converted
                ' back with CInt because InsertDataIntoListView takes it as an Integer.
                Dim strGuestNo As String = Format(dtGuest.Rows(intLoopData).Item("guestno"), clsVariable.stringFormat_PMS_Amount)
                Dim strPax As String = Format(dtGuest.Rows(intLoopData).Item("pax"), clsVariable.stringFormat_PMS_Amount)

                Dim strArrive As String
                ' A missing arrival or departure date shows as an empty cell instead of a
                ' formatted value.
                If (IsDBNull(dtGuest.Rows(intLoopData).Item("arrive"))) Then
                    strArrive = ""
                Else
                    strArrive = Format(dtGuest.Rows(intLoopData).Item("arrive"), clsVariable.stringFormat_PMS_Date)
                End If

                Dim strDepart As String
                If (IsDBNull(dtGuest.Rows(intLoopData).Item("depart"))) Then
                    strDepart = ""
                Else
                    strDepart = Format(dtGuest.Rows(intLoopData).Item("depart"), clsVariable.stringFormat_PMS_Date)
                End If

                ' One list item per DataTable row, in row order, which keeps the list index equal
                ' to the dtGuest row index.
                InsertDataIntoListView(dtGuest.Rows(intLoopData).Item("room"), dtGuest.Rows(intLoopData).Item("First"), dtGuest.Rows(intLoopData).Item("Last"), dtGuest.Rows(intLoopData).Item("title"), strGuestNo, CInt(strPax), strArrive, strDepart, dtGuest.Rows(intLoopData).Item("gst_vip"))
            Next
        Else
            Dim errMsg As String = ""
            ' API path. A new list is passed to the search call, which either fills it with rooms
            ' and their guests or returns False with errMsg set.
            guestResultList = New List(Of APIToCMC_Guest_RoomResult_Data)
            If (APICMCModule.CMCAPI_SearchGeust(clsVariable, searchField, optSearch, guestResultList, errMsg) = False) Then
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(67, 24, "Invalid Data"), MessageBoxIcon.Exclamation)

                ' The failed search emptied guestResultList, so the earlier rows go too.
                lvwSearchResult.Items.Clear()
                xcmdSelectGuest.Enabled = False
                txtSearch.Select()

                Exit Sub
            End If

            lvwSearchResult.Items.Clear()

            ' Each room's missing text fields default to "" before its guests are listed.
            For intLoopData As Integer = 0 To guestResultList.Count - 1
                Dim roomData As APIToCMC_Guest_RoomResult_Data = guestResultList(intLoopData)

                'Fix Bug Null
                If (roomData.RoomName Is Nothing) Then
                    roomData.RoomName = ""
                End If
                If (roomData.RoomNumber Is Nothing) Then
                    roomData.RoomNumber = ""
                End If
                If (roomData.Reference Is Nothing) Then
                    roomData.Reference = ""
                End If
                If (roomData.GuestStatus Is Nothing) Then
                    roomData.GuestStatus = ""
                End If
                If (roomData.RoomType Is Nothing) Then
                    roomData.RoomType = ""
                End If
                If (roomData.ReservationNumber Is Nothing) Then
                    roomData.ReservationNumber = ""
                End If


                ' Every guest of a room gets its own list row, room by room and then guest by
                ' guest, and a room with an empty Guest list adds no row.
                ' API_GetGuestAndRoomDataFromGuestResultList walks the same order to map a list
                ' index back.
                For intLoopGuest As Integer = 0 To roomData.Guest.Count - 1
                    Dim guestData As APIToCMC_Guest_GuestResult_Data = roomData.Guest(intLoopGuest)

                    ' GuestID and Pax default to "0" rather than "", so the later CInt calls get a
                    ' number; a missing Pax shows as 0.
                    If (guestData.GuestID Is Nothing) Then
                        guestData.GuestID = "0"
                    End If
                    If (guestData.Title Is Nothing) Then
                        guestData.Title = ""
                    End If
                    If (guestData.FirstName Is Nothing) Then
                        guestData.FirstName = ""
                    End If
                    If (guestData.LastName Is Nothing) Then
                        guestData.LastName = ""
                    End If
                    If (guestData.Arrival Is Nothing) Then
                        guestData.Arrival = ""
                    End If
                    If (guestData.Departure Is Nothing) Then
                        guestData.Departure = ""
                    End If
                    If (guestData.GuestMaster Is Nothing) Then
                        guestData.GuestMaster = ""
                    End If
                    If (guestData.GuestVIP Is Nothing) Then
                        guestData.GuestVIP = ""
                    End If
                    If (guestData.Remark Is Nothing) Then
                        guestData.Remark = ""
                    End If
                    If (guestData.SpecialService Is Nothing) Then
                        guestData.SpecialService = ""
                    End If
                    If (guestData.Pax Is Nothing) Then
                        guestData.Pax = "0"
                    End If

                    ' The room number comes from the room; every other cell comes from the guest.
                    InsertDataIntoListView(roomData.RoomNumber, guestData.FirstName, guestData.LastName, guestData.Title, guestData.GustNo, CInt(guestData.Pax), guestData.Arrival, guestData.Departure, guestData.GuestVIP)
                Next
            Next
        End If

        ' Select is enabled only when the list has rows, so a search with no matches leaves
        ' nothing to select.
        If (lvwSearchResult.Items.Count > 0) Then
            xcmdSelectGuest.Enabled = True
        Else
            xcmdSelectGuest.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Shared by Cancel and Close. Resetting _guestRowID to -1 tells the caller reading
    ''' SelectGuestRowID that no guest was chosen.
    ''' </summary>
    Private Sub xcmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles xcmdCancel.Click, xcmdClose.Click
        _guestRowID = -1
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clears txtSearch directly rather than txtTarget; the two are the same box here, since
    ''' txtTarget is only ever set to txtSearch.
    ''' </summary>
    Private Sub xcmdKeyPadClear_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles xcmdKeyPadClear.Click
        txtSearch.Text = ""
    End Sub

    Private Sub xcmdKeyPadBack_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles xcmdKeyPadBack.Click
        ' Removes the last character, so "305" becomes "30". The empty check matters because Mid
        ' raises an error when given a length of -1.
        If txtTarget.Text <> "" Then
            txtTarget.Text = Mid(txtTarget.Text, 1, Len(txtTarget.Text) - 1)
        End If
    End Sub

    ''' <summary>
    ''' Sets the captions; the font and function-button steps have empty bodies.
    ''' </summary>
    Private Sub SetControlPropertyInForm()
        SetTextInControl()
        SetFontInControl()
        SetFunctionButtonProperty()
    End Sub

    Private Sub SetFontInControl()
    End Sub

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

        ' chdNo heads the column filled by each item's own blank text, so it gets an empty
        ' caption.
        chdNo.Text = ""
        ' Captions come from the language table by section 67 and an id, with the third argument
        ' as the fallback text.
        chdRoomNo.Text = POSLanguageFunction.GetLanguageText(67, 3, "Room")
        chdFirstName.Text = POSLanguageFunction.GetLanguageText(67, 4, "First")
        chdLastName.Text = POSLanguageFunction.GetLanguageText(67, 5, "Last")
        chdTitle.Text = POSLanguageFunction.GetLanguageText(67, 6, "Title")
        chdGuestNo.Text = POSLanguageFunction.GetLanguageText(67, 7, "Guest#")
        chdPax.Text = POSLanguageFunction.GetLanguageText(67, 8, "Pax")
        chdArrive.Text = POSLanguageFunction.GetLanguageText(67, 9, "Arrive")
        chdDeparture.Text = POSLanguageFunction.GetLanguageText(67, 10, "Departure")
        chdVIP.Text = POSLanguageFunction.GetLanguageText(67, 11, "VIP")

        optGuestName.Text = POSLanguageFunction.GetLanguageText(67, 12, "Guest Name")
        optArrivalDate.Text = POSLanguageFunction.GetLanguageText(67, 13, "Arrival Date")
        optDepartureDate.Text = POSLanguageFunction.GetLanguageText(67, 14, "Departure Date")
        optRoomNumber.Text = POSLanguageFunction.GetLanguageText(67, 15, "Room Number")

        lblRemark.Text = POSLanguageFunction.GetLanguageText(67, 16, "Remark")

        xcmdSearch.Text = POSLanguageFunction.GetLanguageText(67, 17, "Search")
        xcmdSelectGuest.Text = POSLanguageFunction.GetLanguageText(67, 18, "Select")
        xcmdCancel.Text = POSLanguageFunction.GetLanguageText(67, 19, "ยกเลิก")
        xcmdKeyPadOK.Text = POSLanguageFunction.GetLanguageText(67, 20, "Ok")
        xcmdClose.Text = POSLanguageFunction.GetLanguageText(67, 21, "Close")

        lblHeader.Text = POSLanguageFunction.GetLanguageText(67, 22, "Search Guest ")
        ' The header label and the window title share id 22; only the label's fallback text
        ' carries a trailing space.
        Me.Text = POSLanguageFunction.GetLanguageText(67, 22, "Search Guest")

    End Sub

    Private Sub SetFunctionButtonProperty()
    End Sub

    ''' <summary>
    ''' Entering txtSearch makes it the keypad target again.
    ''' </summary>
    Private Sub txtSearch_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSearch.Enter
        txtTarget = txtSearch
    End Sub

    Private Sub txtSearch_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtSearch.KeyPress
        Dim KeyAscii As Char = eventArgs.KeyChar
        ' Enter (character 13) clicks Search only when the box has text, so pressing Enter in an
        ' empty box shows no blank-input dialog.
        If KeyAscii = ChrW(13) Then
            If (txtSearch.Text <> "") Then
                xcmdSearch.PerformClick()
            End If

            Exit Sub
        End If

        If (KeyAscii >= "0"c AndAlso KeyAscii <= "9"c) OrElse (AscW(KeyAscii) = 8) Then
            Exit Sub
        End If
    End Sub

    Private Sub xcmdSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles xcmdSearch.Click
        SubmitButtonProcess()
    End Sub

    ''' <summary>
    ''' The new item's own Text, its first subitem, stays empty. So roomNo lands in column 1 and
    ''' isVIP in column 9, matching the POS_ constants.
    ''' </summary>
    Private Sub InsertDataIntoListView(ByVal roomNo As String, ByVal firstName As String, ByVal lastName As String, ByVal title As String, ByVal guestNo As String, ByVal pax As Integer, ByVal arrive As String, ByVal depart As String, ByVal isVIP As String)
        Dim itmList As New ListViewItem

        itmList.SubItems.Add(roomNo)
        itmList.SubItems.Add(firstName)
        itmList.SubItems.Add(lastName)
        itmList.SubItems.Add(title)
        itmList.SubItems.Add(guestNo)
        itmList.SubItems.Add(CStr(pax))
        itmList.SubItems.Add(arrive)
        itmList.SubItems.Add(depart)
        itmList.SubItems.Add(isVIP)

        lvwSearchResult.Items.Add(itmList)
    End Sub

#End Region

    ''' <summary>
    ''' Maps a flat list view index back to its room and guest by counting guests in the same order
    ''' SubmitButtonProcess used to add rows. Example with rooms of 2 and 3 guests and selIndex 3:
    ''' room 0 counts 0 and 1, room 1 guest 0 counts 2, and guest 1 matches 3. Returns False when
    ''' selIndex is not below the total guest count, leaving guestData as it was passed in.
    ''' </summary>
    Private Function API_GetGuestAndRoomDataFromGuestResultList(ByVal selIndex As Integer, ByRef roomData As APIToCMC_Guest_RoomResult_Data, ByRef guestData As APIToCMC_Guest_GuestResult_Data) As Boolean
        Dim totalGuestCount As Integer = 0

        For intLoopData As Integer = 0 To guestResultList.Count - 1
            roomData = guestResultList(intLoopData)
            For intLoopGuest As Integer = 0 To roomData.Guest.Count - 1
                If (totalGuestCount = selIndex) Then
                    roomData = guestResultList(intLoopData)
                    guestData = roomData.Guest(intLoopGuest)
                    Return True
                End If

                totalGuestCount = totalGuestCount + 1
            Next
        Next

        Return False
    End Function

    ''' <summary>
    ''' Shows details for the selected row. The database path shows the remark and two images from
    ''' dtGuest; the API path shows only the remark.
    ''' </summary>
    Private Sub lvwSearchResult_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lvwSearchResult.SelectedIndexChanged
        If lvwSearchResult.Items.Count = 0 Then
            Exit Sub
        End If
        If lvwSearchResult.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        ' The item index equals the dtGuest row index, or the flattened guest index for the API
        ' path, as set up in SubmitButtonProcess.
        Dim selIndex As Integer = lvwSearchResult.SelectedItems.Item(0).Index

        If (clsVariable.isSendSaleDataViaAPI = False) Then
            If IsDBNull(dtGuest.Rows(selIndex).Item("remark")) Then
                dtGuest.Rows(selIndex).Item("remark") = ""
            End If
            txtRemark.Text = dtGuest.Rows(selIndex).Item("remark")

            Dim byteArr() As Byte = Nothing
            Dim base64 As String

            ' The Base64 text is used only to test for a non-empty byte array; an empty array
            ' encodes to an empty string and so skips the image load.
            If Not IsDBNull(dtGuest.Rows(selIndex).Item("picture")) Then
                byteArr = dtGuest.Rows(selIndex).Item("picture")
                base64 = Convert.ToBase64String(byteArr)
            Else
                base64 = ""
            End If

            ' Clearing first means a row without a picture never keeps showing the previous
            ' guest's image.
            picGuestPicture.Image = Nothing
            If base64 <> "" Then
                Try
                    ' Bytes that do not decode as an image make Image.FromStream raise an error,
                    ' and the catch leaves the box empty instead of failing the selection.
                    picGuestPicture.Image = System.Drawing.Image.FromStream(New System.IO.MemoryStream(byteArr))
                Catch ex As Exception
                    picGuestPicture.Image = Nothing
                End Try
            End If

            ' The signature follows the same steps, reusing byteArr and base64.
            If Not IsDBNull(dtGuest.Rows(selIndex).Item("signname")) Then
                byteArr = dtGuest.Rows(selIndex).Item("signname")
                base64 = Convert.ToBase64String(byteArr)
            Else
                base64 = ""
            End If

            picSignature.Image = Nothing
            If base64 <> "" Then
                Try
                    picSignature.Image = System.Drawing.Image.FromStream(New System.IO.MemoryStream(byteArr))
                Catch ex As Exception
                    picSignature.Image = Nothing
                End Try
            End If
        Else
            ' Only the remark is taken from the API result for display.
            Dim roomData As New APIToCMC_Guest_RoomResult_Data
            Dim guestData As New APIToCMC_Guest_GuestResult_Data
            If (API_GetGuestAndRoomDataFromGuestResultList(selIndex, roomData, guestData) = True) Then
                txtRemark.Text = guestData.Remark
            Else
                txtRemark.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the guest may be charged; each failure shows its own message and
    ''' returns False. Checks run in this order: the POS and hotel date check, then the
    ''' database-only posting and lock flags, then the departure date on both paths.
    ''' </summary>
    Private Function CheckValidateSelectGuest(ByVal selIndex As Integer) As Boolean
        Dim errMsg As String = ""
        ' The date consistency check runs first for every guest, with the -1 arguments passed as
        ' they stand.
        If (LinkComancheUtilModule.PMSComanche_CheckValidPOSSaleDateAndHotelDate(clsVariable, clsUtilData.POSCurrentDate, -1, -1, errMsg) = False) Then
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(67, 24, "Invalid Data"), MessageBoxIcon.Exclamation)
            Return False
        End If

        Dim departDate As Date
        If (clsVariable.isSendSaleDataViaAPI = False) Then
            ' Null flags become "" in dtGuest so the string comparisons below work on every row.
            If IsDBNull(dtGuest.Rows(selIndex).Item("posnopost")) Then
                dtGuest.Rows(selIndex).Item("posnopost") = ""
            End If
            If IsDBNull(dtGuest.Rows(selIndex).Item("lockf1")) Then
                dtGuest.Rows(selIndex).Item("lockf1") = ""
            End If
            If IsDBNull(dtGuest.Rows(selIndex).Item("lockf2")) Then
                dtGuest.Rows(selIndex).Item("lockf2") = ""
            End If
            If IsDBNull(dtGuest.Rows(selIndex).Item("lockf3")) Then
                dtGuest.Rows(selIndex).Item("lockf3") = ""
            End If
            If IsDBNull(dtGuest.Rows(selIndex).Item("lockf4")) Then
                dtGuest.Rows(selIndex).Item("lockf4") = ""
            End If

            ' posnopost equal to Y, in either letter case, blocks the charge for this guest.
            If UCase(dtGuest.Rows(selIndex).Item("posnopost")) = "Y" Then
                errMsg = POSLanguageFunction.GetLanguageText(67, 26, "ระบบไม่อนุญาตให้ทำการ charge to room ของแขกท่านนี้")
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(67, 24, "Invalid Data"), MessageBoxIcon.Exclamation)
                Return False
            End If
            ' The guest is blocked only when all four lock flags are "1"; if any one flag holds
            ' another value, this check passes.
            If dtGuest.Rows(selIndex).Item("lockf1") = "1" And dtGuest.Rows(selIndex).Item("lockf2") = "1" And dtGuest.Rows(selIndex).Item("lockf3") = "1" And dtGuest.Rows(selIndex).Item("lockf4") = "1" Then
                errMsg = POSLanguageFunction.GetLanguageText(67, 26, "ระบบไม่อนุญาตให้ทำการ charge to room ของแขกท่านนี้")
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(67, 24, "Invalid Data"), MessageBoxIcon.Exclamation)
                Return False
            End If

            ' A missing departure date is treated as the POS date, which passes the check below
            ' because equal dates are not earlier.
            If IsDBNull(dtGuest.Rows(selIndex).Item("depart")) Then
                departDate = clsUtilData.POSCurrentDate
            Else
                departDate = CDate(dtGuest.Rows(selIndex).Item("depart"))
            End If
        Else
            Dim roomData As New APIToCMC_Guest_RoomResult_Data
            Dim guestData As New APIToCMC_Guest_GuestResult_Data
            If (API_GetGuestAndRoomDataFromGuestResultList(selIndex, roomData, guestData) = True) Then
                departDate = APICMCModule.CMCAPI_ReturnStringToDate(clsVariable, guestData.Departure)
            Else
                ' If the index maps to no guest, departDate is Nothing, which for Date is the
                ' minimum value and so fails the check below.
                departDate = Nothing
            End If
        End If

        ' A departure on the POS date is allowed and an earlier one is rejected. With POS date D,
        ' a departure of D passes and D-1 fails.
        If (departDate < clsUtilData.POSCurrentDate) Then
            errMsg = POSLanguageFunction.GetLanguageText(67, 27, "ระบบไม่อนุญาตให้ทำการ charge to room ของแขกท่านนี้ (Depart Date < POS Date)")
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(67, 24, "Invalid Data"), MessageBoxIcon.Exclamation)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Validates the selected guest, copies its id, names and room into the fields behind the
    ''' Select properties, then closes the form so the caller can read them.
    ''' </summary>
    Private Sub xcmdSelectGuest_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles xcmdSelectGuest.Click
        If lvwSearchResult.Items.Count = 0 Then
            Exit Sub
        End If
        If lvwSearchResult.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Dim selIndex As Integer = lvwSearchResult.SelectedItems.Item(0).Index

        If (CheckValidateSelectGuest(selIndex) = False) Then
            Exit Sub
        End If

        If (clsVariable.isSendSaleDataViaAPI = False) Then
            ' For the database path the returned id is the rowids column. first, last and room had
            ' DBNull replaced by "" during the search, so these assignments get strings.
            _guestRowID = CInt(dtGuest.Rows(selIndex).Item("rowids"))
            _guestFirstName = dtGuest.Rows(selIndex).Item("first")
            _guestLastName = dtGuest.Rows(selIndex).Item("last")
            _guestRoomNo = dtGuest.Rows(selIndex).Item("room")
        Else
            Dim roomData As New APIToCMC_Guest_RoomResult_Data
            Dim guestData As New APIToCMC_Guest_GuestResult_Data
            If (API_GetGuestAndRoomDataFromGuestResultList(selIndex, roomData, guestData) = True) Then
                ' A non-numeric GuestID becomes "0" before CInt, so such a guest comes back with
                ' row id 0 instead of raising an error.
                If Not IsNumeric(guestData.GuestID) Then
                    guestData.GuestID = "0"
                End If

                _guestRowID = CInt(guestData.GuestID)
                _guestFirstName = guestData.FirstName
                _guestLastName = guestData.LastName
                _guestRoomNo = roomData.RoomNumber
            Else
                ' If the index maps to no guest, the form stays open and the properties keep their
                ' earlier values.
                Exit Sub
            End If
        End If

        ' The form closes only after the fields are set.
        Me.Close()

    End Sub

End Class
