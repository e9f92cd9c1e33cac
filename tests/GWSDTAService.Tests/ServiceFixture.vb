Imports System.Data.Odbc
Imports System.Net
Imports System.Net.Sockets

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The DTA service as the README starts it: AsmxHost serving 002's web folder from the repository, here on a free
''' port of 127.0.0.1, against the GDTA database of db/start.sh; and the HS2 stand-in on a free port, where the HS2
''' settings of company 01 (G7 database) point for the run.
''' </summary>
Public Class ServiceFixture
    Implements IDisposable

    Public ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", ".."))
    Public ReadOnly Url As String
    Public ReadOnly HS2 As New HS2Server.HS2Server
    Private Host As Process
    Private ReadOnly HS2Port As Object = G7Query("SELECT ServerPort FROM ACHS2Config WHERE CompanyCode='01'").Rows(0)(0)

    Private Shared Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = DirectCast(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    Public Sub New()
        Dim hs2Port = FreePort()
        HS2.Start(hs2Port)
        G7Query("UPDATE ACHS2Config SET ServerPort=? WHERE CompanyCode='01'", hs2Port)
        Url = $"http://127.0.0.1:{FreePort()}/ContractorService.asmx"
        StartHost()
    End Sub

    ''' <summary>Starts AsmxHost on the port of Url and waits until the service answers.</summary>
    Private Sub StartHost()
        Dim info As New ProcessStartInfo("mono", Path.Combine(Root, "stubs", "AsmxHost", "bin", "Debug", "net48", "AsmxHost.exe")) With {
            .WorkingDirectory = Root, .UseShellExecute = False}
        info.EnvironmentVariables("SUITE_DTAPORT") = New Uri(Url).Port.ToString()
        Host = Process.Start(info)
        For attempt = 1 To 120
            Try
                Using web As New WebClient
                    If web.DownloadString(Url & "?wsdl").Contains("definitions") Then Return
                End Using
            Catch ex As WebException
                Threading.Thread.Sleep(500)
            End Try
        Next
        Throw New TimeoutException("The service did not answer at " & Url)
    End Sub

    ''' <summary>Stops the service and starts it anew, as a restart of the web server does.</summary>
    Public Sub Restart()
        Host.Kill()
        Host.WaitForExit()
        StartHost()
    End Sub

    ''' <summary>A client that logs in as the partner P1 of the catalog of this client id (seed rows of db/GDTA.sql).</summary>
    Public Function Client(clientId As String, contractorId As String, Optional password As String = "secret") As DtaClient
        Return New DtaClient(Url, New AuthenticationHeader With {.ClientId = clientId, .UserName = "reseller", .Password = password, .ContractorId = contractorId})
    End Function

    Public Shared Function Query(sql As String, ParamArray values() As Object) As DataTable
        Return Run("GDTA", sql, values)
    End Function

    Public Shared Function G7Query(sql As String, ParamArray values() As Object) As DataTable
        Return Run("G7", sql, values)
    End Function

    Private Shared Function Run(dsn As String, sql As String, values() As Object) As DataTable
        Dim table As New DataTable
        Using connection As New OdbcConnection("DSN=" & dsn)
            connection.Open()
            Dim command As New OdbcCommand(sql, connection)
            For Each value In values
                command.Parameters.AddWithValue("p" & command.Parameters.Count, value)
            Next
            Using adapter As New OdbcDataAdapter(command)
                adapter.Fill(table)
            End Using
        End Using
        Return table
    End Function

    Public Shared Function Scalar(sql As String, ParamArray values() As Object) As Object
        Dim table = Query(sql, values)
        Return If(table.Rows.Count = 0, Nothing, table.Rows(0)(0))
    End Function

    ''' <summary>An order of one ticket item, one ticket per barcode, for the day pass of an adult.</summary>
    Public Shared Function TicketOrder(id As String, ParamArray barcodes() As String) As OrderInformation
        Dim item As New TicketOrderItem With {
            .Id = id & "-T", .ProductId = "DAY", .ConsumerCategoryId = "ADULT", .PriceCategoryId = "STD", .Quantity = CULng(barcodes.Length),
            .UnitPrice = New Price With {.Amount = 60D, .CurrencyCode = CurrencyCode.CHF}, .OrderType = OrderTypeCode.Reserved,
            .ValidFrom = Today, .ValidFromSpecified = True,
            .TicketItems = barcodes.Select(Function(barcode, i) New TicketItem With {
                .Id = $"{id}-T{i}", .PermissionSerialNumber = $"PSN-{id}-{i}",
                .Identifications = {New BarcodeIdentification With {.Identificator = barcode, .Symbology = BarcodeSymbologyEnum.BarCode}}}).ToArray()}
        Return Order(id, item)
    End Function

    ''' <summary>An order of a quantity of parking tickets, an item that is no ticket item.</summary>
    Public Shared Function ItemOrder(id As String, quantity As Integer) As OrderInformation
        Return Order(id, New OrderItem With {.Id = id & "-I", .ProductId = "PARK", .ConsumerCategoryId = "ADULT", .PriceCategoryId = "STD",
                                             .Quantity = CULng(quantity), .UnitPrice = New Price With {.Amount = 10D, .CurrencyCode = CurrencyCode.CHF}})
    End Function

    Private Shared Function Order(id As String, item As OrderItem) As OrderInformation
        Return New OrderInformation With {
            .Seller = New Seller With {.TicketSellerID = "S1", .TicketSellerName = "Web shop"},
            .Order = New Order With {.Id = id, .ConfirmationNumber = "CN-" & id, .Date = Now, .OrderItems = {item},
                                     .Contact = New B2CContact With {.FirstName = "Anna", .LastName = "Muster", .Email = "anna@example.org"}}}
    End Function

    Public Shared Function NewId() As String
        Return Guid.NewGuid().ToString("N").Substring(0, 12)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Kill()
        Host.WaitForExit()
        HS2.Stop()
        G7Query("UPDATE ACHS2Config SET ServerPort=? WHERE CompanyCode='01'", HS2Port)
    End Sub

End Class

<CollectionDefinition("service")>
Public Class ServiceCollection
    Implements ICollectionFixture(Of ServiceFixture)
End Class
