' Base of the tests: before each test the example's three databases (posdb, cmcpms, cmcar) are
' made again from the schemas and example/demo-data.sql, and the POS settings are set as the POS
' program sets them (today's date, shop 1).
Imports System.Globalization
Imports System.Reflection
Imports FrontUtil
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' xUnit makes a new instance for every test, so the constructor rebuilds posdb, cmcpms and cmcar
''' from scratch each time and Dispose closes the three connections afterwards. Tests run one at a
''' time because they share these databases, the static clsUtilData settings and the API port.
''' </summary>
Public MustInherit Class DbTest
    Implements IDisposable

    ''' <summary>
    ''' Found once per test run: the nearest folder, walking up from the test assembly, that holds
    ''' src/sql/PMSCMC_Schema.sql.
    ''' </summary>
    Protected Shared ReadOnly Root As String = FindRoot()
    Protected ReadOnly dbUtil As New CDBUtil()
    Protected ReadOnly pos As MySqlConnection
    Protected ReadOnly pms As MySqlConnection
    Protected ReadOnly ar As MySqlConnection
    ''' <summary>
    ''' The library writes its message for the last call here; it starts as "" so that a call which
    ''' sets no message compares equal to "".
    ''' </summary>
    Protected resultText As String = ""

    Protected Sub New()
        ' An empty Database= connects to the server with no current database, since the script
        ' drops and recreates all three.
        Using server As MySqlConnection = Open("")
            ' Each schema runs after a USE of its own database; demo-data.sql runs last, once
            ' every table exists. ReadRoot ends every file with a newline so the last line of one
            ' file never runs into the next.
            Dim script As String = "DROP DATABASE IF EXISTS posdb; DROP DATABASE IF EXISTS cmcpms; DROP DATABASE IF EXISTS cmcar;" &
                "CREATE DATABASE posdb CHARACTER SET utf8mb4; CREATE DATABASE cmcpms CHARACTER SET utf8mb4; CREATE DATABASE cmcar CHARACTER SET utf8mb4;" &
                "USE posdb;" & ReadRoot("src/sql/PMSCMC_Schema.sql") & ReadRoot("stubs/sql/pos.sql") &
                "USE cmcpms;" & ReadRoot("stubs/sql/pms.sql") & "USE cmcar;" & ReadRoot("stubs/sql/ar.sql") & ReadRoot("example/demo-data.sql")
            Dim runner As New MySqlScript(server, script)
            runner.Execute()
        End Using
        pos = Open("posdb")
        pms = Open("cmcpms")
        ar = Open("cmcar")
        ' These statics are the POS program's database name, shop and business date as the library
        ' reads them. They are set again on every rebuild, so a test that moves POSCurrentDate
        ' does not affect the next one.
        clsUtilData.POSDBName = "posdb"
        clsUtilData.POSShopID = 1
        clsUtilData.POSCurrentDate = Today
    End Sub

    Private Shared Function FindRoot() As String
        Dim folder As String = Path.GetDirectoryName(New Uri(Assembly.GetExecutingAssembly().CodeBase).LocalPath)
        ' If no ancestor holds the schema, GetDirectoryName returns Nothing at the root and
        ' Path.Combine throws, so a misplaced build fails here instead of looping.
        While Not File.Exists(Path.Combine(folder, "src", "sql", "PMSCMC_Schema.sql"))
            folder = Path.GetDirectoryName(folder)
        End While
        Return folder
    End Function

    Private Shared Function ReadRoot(ByVal relativePath As String) As String
        Return File.ReadAllText(Path.Combine(Root, relativePath)) & Environment.NewLine
    End Function

    Private Shared Function Open(ByVal database As String) As MySqlConnection
        Dim conn As New MySqlConnection("Server=127.0.0.1;Port=3306;Uid=posuser;Pwd=pospass;SslMode=None;CharacterSet=utf8mb4;Database=" & database)
        conn.Open()
        Return conn
    End Function

    Protected Function Exec(ByVal conn As MySqlConnection, ByVal sql As String, ByVal ParamArray values() As Object) As Integer
        Return StubSql.Execute(conn, sql, values)
    End Function

    Protected Function Rows(ByVal conn As MySqlConnection, ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
        Return StubSql.Query(conn, sql, values)
    End Function

    ''' <summary>Inserts one row with a value for every column of the table, in column order.</summary>
    Protected Sub Insert(ByVal conn As MySqlConnection, ByVal table As String, ByVal ParamArray values() As Object)
        ' One placeholder per value: three values give "VALUES (@p0, @p1, @p2)", which StubSql
        ' binds in order. The table argument may carry a column list, as in "foliotran (tranno,
        ' ...)", and then the values follow that list.
        Exec(conn, "INSERT INTO " & table & " VALUES (" & String.Join(", ", values.Select(Function(v, i) "@p" & i)) & ")", values)
    End Sub

    ''' <summary>The rows of a query, each as its values joined by "|".</summary>
    Protected Function Lines(ByVal conn As MySqlConnection, ByVal sql As String, ByVal ParamArray values() As Object) As String()
        ' Values are joined by their ToString, so decimals keep the column's scale (250.0000) and
        ' a NULL or empty value gives an empty field, as in "|101|...".
        Return Rows(conn, sql, values).Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).ToArray()
    End Function

    Protected Shared Function NewFolder() As String
        ' The GUID in "N" format makes a name unique to each call, so tests never share an export
        ' folder.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "poslink-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    Protected Shared Function Day(ByVal value As Date) As String
        ' The invariant culture keeps the slashes literal whatever the machine's date separator
        ' is.
        Return value.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        pos.Close()
        pms.Close()
        ar.Close()
    End Sub
End Class
