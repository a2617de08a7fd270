' Stand-in for the point-of-sale program's utility library pRoMiSeUtil: SQL literals, receipt
' numbers, shift times and the on-screen keypad.
Imports System.Globalization

Namespace pRoMiSeUtil
    Public Module pRoMiSeUtil
        ''' <summary>A quoted SQL date literal, for example '2026-12-15'.</summary>
        Public Function FormatDateForMySQL(ByVal value As Date) As String
            Return "'" & value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & "'"
        End Function

        ''' <summary>A quoted SQL date-time literal, for example '2026-12-15 13:05:00'.</summary>
        Public Function FormatDateTimeForMySQL(ByVal value As Date) As String
            Return "'" & value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'"
        End Function

        ''' <summary>Escapes text for a single-quoted SQL string.</summary>
        Public Function ReplaceSuitableStringForSQL(ByVal text As String) As String
            Return text.Replace("\", "\\").Replace("'", "''")
        End Function

        ''' <summary>Compares times of day only; a range whose end is before its start crosses midnight.</summary>
        Public Function IsTimeBetween(ByVal checkTime As Date, ByVal startTime As Date, ByVal endTime As Date) As Boolean
            Dim t As TimeSpan = checkTime.TimeOfDay
            If startTime.TimeOfDay <= endTime.TimeOfDay Then
                Return t >= startTime.TimeOfDay AndAlso t <= endTime.TimeOfDay
            End If
            Return t >= startTime.TimeOfDay OrElse t <= endTime.TimeOfDay
        End Function

        ''' <summary>The printed receipt number: header, two-digit year and month, six-digit receipt id.</summary>
        Public Function GetReceiptHeader(ByVal documentTypeHeader As String, ByVal receiptYear As Integer,
                                         ByVal receiptMonth As Integer, ByVal receiptID As Integer) As String
            Return documentTypeHeader & (receiptYear Mod 100).ToString("00") & receiptMonth.ToString("00") & receiptID.ToString("000000")
        End Function

        ''' <summary>Types a keypad key into the box at its caret; a second decimal point is ignored.</summary>
        Public Sub InsertKeyPadTextIntoTextBox(ByVal target As TextBox, ByVal keyText As String, Optional ByVal isDecimalPoint As Boolean = False)
            If target Is Nothing Then Exit Sub
            If isDecimalPoint AndAlso target.Text.Contains(keyText) Then Exit Sub
            target.SelectedText = keyText
        End Sub

        Public Sub SetNetSecurityToSSL2()
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        End Sub
    End Module
End Namespace
