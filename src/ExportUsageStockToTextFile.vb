' Writes one shop's material usage stock for a sale date to a delimited .csv file.
' ExportUsageStockSaleStockMaterialToCSV takes the delimiter from the PMS/CMC setting table and
' loads usage rows and a table of document-type groups through
' LinkComancheSQL.GetUsageStockMaterial. It then writes a header line and one line per material,
' with one amount column per group. Every field has the delimiter stripped before joining, so a
' value can never add a column, and the outcome returns through the Boolean result and resultText.
Imports POSMySQL.POSControl.CDBUtil
Imports MySql.Data.MySqlClient
Imports POSDBSQLFront
Imports POSAuthorizeAndMessageModule
Imports pRoMiSeUtil.pRoMiSeUtil

Module ExportUsageStockToTextFile


#Region "Export Usage Stock Data to Text File"

    ''' <summary>
    ''' Returns True with an empty resultText once the file is written; any exception inside the Try
    ''' returns False, with resultText holding the current step label and the exception message.
    ''' </summary>
    Friend Function ExportUsageStockSaleStockMaterialToCSV(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, _
                                                       ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                                       ByVal saleDate As Date, _
                                                       ByVal shopID As Integer, _
                                                       ByVal exportTextFileFolder As String, _
                                                       ByRef resultText As String) As Boolean

        Dim delimeter As String = "|"
        Dim strSaleDate As String
        Dim processDate As Date

        Dim invariantCulture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
        Dim dtSetting As DataTable = LinkComancheSQL.GetPMSCMCSetting(dbUtil, objCnn)
        If dtSetting.Rows.Count = 0 Then
            delimeter = ""
        Else
            ' A DBNull delimiter is written back as an empty string so the String conversion
            ' succeeds; an empty table, a null value or an empty value all end up as the default
            ' |.
            If IsDBNull(dtSetting.Rows(0).Item("DelimeterForExportUsageStockTextFile")) Then
                dtSetting.Rows(0).Item("DelimeterForExportUsageStockTextFile") = ""
            End If
            delimeter = CType(dtSetting.Rows(0).Item("DelimeterForExportUsageStockTextFile"), String)
        End If
        If delimeter = "" Then
            delimeter = "|"
        End If
        ' strMsgAlert is updated before each stage so that an error message names the stage that
        ' failed.
        Dim strMsgAlert As String = "Start Export UsageStock Material"
        Dim shopCode As String = POSUtilSQL.GetShopCode(dbUtil, objCnn, shopID)
        ' Shop code S01 with a sale date of day 7, month 4 gives UsageStockS01_07_04_ followed by
        ' the four-digit year and .csv.
        Dim fileName As String = "UsageStock" & shopCode & "_" & saleDate.ToString("dd_MM_yyyy", invariantCulture) & ".csv"
        Dim sqlResult As String = "Usage Stock For ShopID = " & shopID & ", SaleDate = " & saleDate.ToString("dd/MM/yyyy", invariantCulture) & ", File Name : " & fileName
        WriteDataToLogFile(sqlResult, "")
        Dim sr As System.IO.StreamWriter = Nothing
        Try
            strMsgAlert = "Get Material Usage Stock Data"

            ' The call receives a fresh empty table, and the code reads its rows as groups with
            ' GroupHeader and DocumentTypeGroupID; if it stays empty, each line has only the five
            ' fixed columns.
            dtSetting = New DataTable
            Dim dtUsageStockMaterial As DataTable = LinkComancheSQL.GetUsageStockMaterial(dbUtil, objCnn, shopID, FormatDateForMySQL(saleDate), dtSetting)

            fileName = exportTextFileFolder & System.IO.Path.DirectorySeparatorChar & fileName

            ' FileMode.Create overwrites an earlier export for the same shop and date.
            Dim fs As New System.IO.FileStream(fileName, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.Write)
            sr = New System.IO.StreamWriter(fs)

            strMsgAlert = "Write Data To Text File"
            Dim arrGroupHeader() As String = {}
            Dim headerIndex As Integer
            For headerIndex = 0 To dtSetting.Rows.Count - 1
                ReDim Preserve arrGroupHeader(arrGroupHeader.Length)
                arrGroupHeader(arrGroupHeader.Length - 1) = CType(dtSetting.Rows(headerIndex).Item("GroupHeader"), String)
            Next

            Dim sLine As String = CreateStringForExportUsageStockMaterail(delimeter, "Date", "ShopCode", "MaterialCode", "MaterialName", "UnitSmallName", arrGroupHeader)

            sr.WriteLine(sLine)

            Dim groupIndex As Integer
            Dim rowIndex As Integer
            For rowIndex = 0 To dtUsageStockMaterial.Rows.Count - 1
                ' A material can have one row per group. Its first unprocessed row starts its
                ' line, and each group's first matching row is marked AlreadyProcess = 1, so the
                ' material's later rows are skipped. A second row for the same material and group
                ' stays unmarked and yields its own line further on.
                If dtUsageStockMaterial.Rows(rowIndex).Item("AlreadyProcess") = 0 Then

                    Dim arrUsageStockAmount() As Decimal = {}
                    For groupIndex = 0 To dtSetting.Rows.Count - 1
                        sqlResult = "MaterialID = " & dtUsageStockMaterial.Rows(rowIndex).Item("MaterialID") & _
                                           " AND DocumentTypeGroupID = " & dtSetting.Rows(groupIndex).Item("DocumentTypeGroupID") & _
                                           " AND AlreadyProcess = 0 "

                        Dim arrUsageStock() As DataRow = dtUsageStockMaterial.Select(sqlResult)
                        ' Amounts are stored by group index so they line up with arrGroupHeader; a
                        ' group with no matching row prints as zero.
                        ReDim Preserve arrUsageStockAmount(groupIndex)
                        If arrUsageStock.Length = 0 Then
                            arrUsageStockAmount(groupIndex) = 0
                        Else
                            arrUsageStockAmount(groupIndex) = CType(arrUsageStock(0).Item("UsageSmallAmount"), Decimal)
                            arrUsageStock(0).Item("AlreadyProcess") = 1
                        End If
                    Next

                    Dim arrGroupAmount(arrUsageStockAmount.Length - 1) As String
                    For groupIndex = 0 To arrUsageStockAmount.Length - 1
                        ' The sign is dropped, and with #.00, -12.5 becomes 12.50 while zero
                        ' becomes .00 with no leading digit.
                        arrGroupAmount(groupIndex) = Format(Math.Abs(arrUsageStockAmount(groupIndex)), "#.00")
                    Next

                    ' The line's date comes from the row that started it, not from saleDate.
                    processDate = CType(dtUsageStockMaterial.Rows(rowIndex).Item("DocumentDate"), Date)
                    strSaleDate = processDate.ToString("dd/MM/yyyy", invariantCulture)

                    sLine = CreateStringForExportUsageStockMaterail(delimeter, strSaleDate, shopCode, CType(dtUsageStockMaterial.Rows(rowIndex).Item("MaterialCode"), String), _
                                                                        CType(dtUsageStockMaterial.Rows(rowIndex).Item("MaterialName"), String), _
                                                                        CType(dtUsageStockMaterial.Rows(rowIndex).Item("UnitSmallName"), String), arrGroupAmount)

                    sr.WriteLine(sLine)
                End If
            Next

            sr.Close()
            fs.Close()

        Catch ex As Exception
            resultText = strMsgAlert & " : " & ex.Message
            WriteDataToLogFile(resultText, " ")
            If Not sr Is Nothing Then sr.Close()
            Return False
        End Try
        strMsgAlert = "End Export UsageStock Material"
        WriteDataToLogFile(strMsgAlert, " ")
        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Joins date, shop code, material code, name, unit and then every usageAmount entry with the
    ''' delimiter; with |, a name A|B is written as AB.
    ''' </summary>
    Private Function CreateStringForExportUsageStockMaterail(ByVal delimeter As String, ByVal strSaleDate As String, ByVal strShopCode As String, _
                                         ByVal strMaterialCode As String, ByVal strMaterialName As String, ByVal strUnitSmallName As String, _
                                         ByVal usageAmount() As String) As String
        Dim sLine As String

        sLine = ReplaceDelimeterInString(strSaleDate, delimeter) & delimeter & _
                    ReplaceDelimeterInString(strShopCode, delimeter) & delimeter & _
                    ReplaceDelimeterInString(strMaterialCode, delimeter) & delimeter & _
                    ReplaceDelimeterInString(strMaterialName, delimeter) & delimeter & _
                    ReplaceDelimeterInString(strUnitSmallName, delimeter)

        Dim groupIndex As Integer
        For groupIndex = 0 To usageAmount.Length - 1
            sLine = sLine & delimeter & ReplaceDelimeterInString(usageAmount(groupIndex), delimeter)
        Next
        Return sLine
    End Function

    ''' <summary>
    ''' Removes every whole occurrence of the delimiter; a Nothing field makes Replace throw, which
    ''' the caller's Catch turns into a False result.
    ''' </summary>
    Private Function ReplaceDelimeterInString(ByVal originalString As String, ByVal delimeter As String) As String
        Return originalString.Replace(delimeter, "")
    End Function
#End Region

End Module
