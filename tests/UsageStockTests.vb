' The usage-stock file at end of day. The demo data has, today, sale usage of 1200 g + 300 g
' rice and 150.5 g sugar, 75 g rice of waste, a transfer in (no column) and an unapproved document.
Imports System.Globalization
Imports Link = POSLinkToComanche.POSLinkToComanche

Public Class UsageStockTests
    Inherits DbTest

    ''' <summary>
    ''' Builds the expected export path from the folder, the fixed prefix "UsageStockS01_" and
    ''' today's date as dd_MM_yyyy in invariant culture, so the name does not depend on the
    ''' machine's locale.
    ''' </summary>
    Private Function ExportFile(ByVal folder As String) As String
        Return Path.Combine(folder, "UsageStockS01_" & Today.ToString("dd_MM_yyyy", CultureInfo.InvariantCulture) & ".csv")
    End Function

    <Fact>
    Public Sub ExportAtEndDay_WritesAHeaderAndOneLinePerMaterialWithAColumnPerGroup()
        Dim folder As String = NewFolder()
        ' Points the export at a fresh folder, so the only file read back is the one this run
        ' writes.
        Exec(pos, "UPDATE PMSCMC_ConfigSetting SET DefaultFolderExportUsageStockTextFile = @p0", folder)

        Assert.True(Link.PMSComanche_ExportUsageStockAtEndDay(dbUtil, pos, Today, 1, resultText), resultText)

        ' Rice's two sale usages sum to 1200 + 300 = 1500.00. Sugar has no waste, so its WASTE
        ' cell shows .00 instead of being left blank.
        Assert.Equal({"Date|ShopCode|MaterialCode|MaterialName|UnitSmallName|SALE|WASTE",
                      Day(Today) & "|S01|M001|Jasmine rice|g|1500.00|75.00",
                      Day(Today) & "|S01|M002|Palm sugar|g|150.50|.00"}, File.ReadAllLines(ExportFile(folder)))
    End Sub

    <Fact>
    Public Sub ExportAtEndDay_WhenTurnedOff_WritesNothingAndSucceeds()
        Dim folder As String = NewFolder()
        ' The export is switched off but the folder stays set, so an empty folder shows that the
        ' flag stopped the file.
        Exec(pos, "UPDATE PMSCMC_ConfigSetting SET DefaultFolderExportUsageStockTextFile = @p0, IsExportSaleUsageStockTextFileAtEndDay = @p1", folder, 0)

        Assert.True(Link.PMSComanche_ExportUsageStockAtEndDay(dbUtil, pos, Today, 1, resultText))

        Assert.Empty(Directory.GetFiles(folder))
    End Sub

    <Fact>
    Public Sub ExportAtEndDay_UsesTheSetDelimiterAndTakesItOutOfTheValues()
        Dim folder As String = NewFolder()
        Exec(pos, "UPDATE PMSCMC_ConfigSetting SET DefaultFolderExportUsageStockTextFile = @p0, DelimeterForExportUsageStockTextFile = @p1", folder, ";")
        ' Puts the delimiter inside a material name, so the export must remove it.
        Exec(pos, "UPDATE Materials SET MaterialName = @p0 WHERE MaterialID = @p1", "Palm; sugar", 2)

        Assert.True(Link.PMSComanche_ExportUsageStockAtEndDay(dbUtil, pos, Today, 1, resultText), resultText)

        ' Index 2 is the second data row after the header; "Palm sugar" shows the semicolon
        ' dropped and the space kept.
        Assert.Equal(Day(Today) & ";S01;M002;Palm sugar;g;150.50;.00", File.ReadAllLines(ExportFile(folder))(2))
    End Sub
End Class
