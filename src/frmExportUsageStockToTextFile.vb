''' <summary>
''' Dialog that exports usage stock for the current POS shop and a chosen sale date. The
''' ClassGlobalVariable passed to the constructor supplies POSDBUtil and POSConn for both the
''' setting lookup and the export. The export button takes the folder from the setting table, or
''' from a folder browser when none is set, then calls ExportUsageStockSaleStockMaterialToCSV and
''' shows a failure or success dialog. ClickCancel lets the caller tell a Cancel close from any
''' other.
''' </summary>
Friend Class frmExportUsageStockToTextFile
    Private clsVariable As ClassGlobalVariable
    ''' <summary>
    ''' Set True only by the Cancel button; closing the form any other way leaves it False.
    ''' </summary>
    Private _clickCancel As Boolean
    ReadOnly Property ClickCancel() As Boolean
        Get
            Return _clickCancel
        End Get
    End Property
    Private Const FORM_WIDTH As Integer = 583
    Private Const FORM_HEIGHT As Integer = 412

    Sub New(ByVal clsGlobalVariable As ClassGlobalVariable)
        ' This call is required by the Windows Form Designer.        
        InitializeComponent()
        SetControlPropertyInForm()
        clsVariable = clsGlobalVariable

        ' Forces the fixed size after the designer setup.
        Me.Size = New Drawing.Size(FORM_WIDTH, FORM_HEIGHT)
    End Sub
    Private Sub frmExportUsageStockToTextFile_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' #12:00:00 AM# is the default Date value, so an unset POS date falls back to the current
        ' date and time.
        If FrontUtil.clsUtilData.POSCurrentDate <> #12:00:00 AM# Then
            dtpExportSaleDate.Value = FrontUtil.clsUtilData.POSCurrentDate
        Else
            dtpExportSaleDate.Value = Now
        End If
    End Sub

    Private Sub SetControlPropertyInForm()
        SetTextInControl()
    End Sub

    Private Sub SetTextInControl()
        lblHeader.Text = FrontUtil.POSLanguageFunction.GetLanguageText(67, 41, "Export Usage Stock เป็น Text File")
        lblExportSaleDate.Text = FrontUtil.POSLanguageFunction.GetLanguageText(67, 42, "วันที่ขาย")

        xcmdExportData.Text = FrontUtil.POSLanguageFunction.GetLanguageText(67, 20, "OK")
        xcmdCancel.Text = FrontUtil.POSLanguageFunction.GetLanguageText(67, 19, "Cancel")

        Me.Text = FrontUtil.POSLanguageFunction.GetLanguageText(67, 41, "Export Usage Stock เป็น Text File")
    End Sub

    Private Sub xcmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles xcmdCancel.Click
        _clickCancel = True
        Me.Close()
    End Sub

    Private Sub xcmdExportData_Click(sender As System.Object, e As System.EventArgs) Handles xcmdExportData.Click
        Dim dtSetting As DataTable = LinkComancheSQL.GetPMSCMCSetting(clsVariable.POSDBUtil, clsVariable.POSConn)
        ' A DBNull folder is treated as empty; any non-empty folder from the setting is used
        ' without asking.
        If IsDBNull(dtSetting.Rows(0).Item("DefaultFolderExportUsageStockTextFile")) Then
            dtSetting.Rows(0).Item("DefaultFolderExportUsageStockTextFile") = ""
        End If
        Dim exportTextFileFolder As String = CType(dtSetting.Rows(0).Item("DefaultFolderExportUsageStockTextFile"), String)
        If exportTextFileFolder = "" Then
            ' The browser opens at an ExportUsageStock folder under the application's startup
            ' path; dismissing it aborts before any export.
            fbdExportSale.SelectedPath = Application.StartupPath & System.IO.Path.DirectorySeparatorChar & "ExportUsageStock" & System.IO.Path.DirectorySeparatorChar
            If fbdExportSale.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            Else
                exportTextFileFolder = fbdExportSale.SelectedPath
            End If
        End If

        Dim msgAlert As String = ""
        If ExportUsageStockToTextFile.ExportUsageStockSaleStockMaterialToCSV(clsVariable.POSDBUtil, clsVariable.POSConn, dtpExportSaleDate.Value, FrontUtil.clsUtilData.POSShopID, _
                                                                             exportTextFileFolder, msgAlert) = False Then
            If msgAlert <> "" Then
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(msgAlert, "Export Data Failed", Windows.Forms.MessageBoxIcon.Exclamation)
            End If
        Else
            ' The success message names only the folder, since the file name is built inside the
            ' export function.
            msgAlert = FrontUtil.POSLanguageFunction.GetLanguageText(67, 43, "ทำการ export ข้อมูลเรียบร้อย") & " : " & exportTextFileFolder
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(msgAlert, FrontUtil.POSLanguageFunction.GetLanguageText(67, 44, "Export Data Success"), Windows.Forms.MessageBoxIcon.Information)
        End If
    End Sub

End Class
