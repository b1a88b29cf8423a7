' Stand-in for the vendor's payment and registration host (an AlbeMex server reached at
' https://<WWD_URL>:443/AlbeMex/ValreRa.AlbeMex.Server.SSL.Stub.soap), which this machine lacks.
' It answers stored procedures only: a promo code from its ini gets its discount, and every
' payment or registration is answered unpaid (return value 0, never a success).
Imports System.Data
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Http
Imports System.Security.Cryptography.X509Certificates
Imports ValreRa.AlbeMex.User.Com
Imports ValreRa.NetzFrame.Data.base.Objects

Public Class PaymentHost
    Inherits MarshalByRefObject
    Implements ValreRa.AlbeMex.Interface.AlbeMex

    Private Shared sstrIniPathFileName As String

    ''' <summary>
    ''' Listens on 443 (HTTPS, with localhost.pfx) and relays to the remoting channel on a loopback
    ''' port; args: [ini file] [HTTPS port].
    ''' </summary>
    Public Shared Sub Main(ByVal args As String())
        Dim strDir As String = AppDomain.CurrentDomain.BaseDirectory
        Start(If(args.Length > 0, args(0), Path.Combine(strDir, "PayDeskServer.ini")), If(args.Length > 1, CInt(args(1)), 443))
        Console.WriteLine("PayDesk payment host stand-in listening on https port " & If(args.Length > 1, args(1), "443"))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    Private Shared Sub Start(ByVal IniPathFileName As String, ByVal HTTPSPort As Integer)
        sstrIniPathFileName = IniPathFileName
        Dim objProps As New Collections.Hashtable
        objProps("name") = "PayDeskServer"
        objProps("port") = 0
        Dim objServerFormatter As New SoapServerFormatterSinkProvider
        objServerFormatter.TypeFilterLevel = Runtime.Serialization.Formatters.TypeFilterLevel.Full
        Dim objChannel As New HttpServerChannel(objProps, objServerFormatter)
        ChannelServices.RegisterChannel(objChannel, False)
        RemotingConfiguration.RegisterWellKnownServiceType(GetType(PaymentHost), "AlbeMex/ValreRa.AlbeMex.Server.SSL.Stub.soap", WellKnownObjectMode.Singleton)
        Dim intInnerPort As Integer = New Uri(objChannel.GetChannelUri()).Port
        Dim objCert As New X509Certificate2(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "localhost.pfx"), "")
        Dim objListener As New TcpListener(IPAddress.Loopback, HTTPSPort)
        objListener.Start()
        Dim objAccept As New Threading.Thread(
            Sub()
                Do
                    Dim objClient As TcpClient
                    Try
                        objClient = objListener.AcceptTcpClient()
                    Catch
                        Exit Do
                    End Try
                    Threading.ThreadPool.QueueUserWorkItem(Sub(o) Relay(objClient, objCert, intInnerPort))
                Loop
            End Sub)
        objAccept.IsBackground = True
        objAccept.Start()
    End Sub

    Private Shared Sub Relay(ByVal Client As TcpClient, ByVal Cert As X509Certificate2, ByVal InnerPort As Integer)
        Try
            Using objSsl As New SslStream(Client.GetStream()), objInner As New TcpClient("127.0.0.1", InnerPort)
                objSsl.AuthenticateAsServer(Cert, False, System.Security.Authentication.SslProtocols.Tls12, False)
                ' The relay ends with the host's side, so the client sees the host close an idle
                ' keep-alive connection.
                objSsl.CopyToAsync(objInner.GetStream())
                objInner.GetStream().CopyTo(objSsl)
            End Using
        Catch
            ' The client went away or the host is stopping.
        Finally
            Client.Close()
        End Try
    End Sub

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

    Public Function Execute(ByVal StoredProcedure As StoredProcedure, ByVal WWDKey As String, ByVal PrintMessageWrapper As PrintMessageWrapper) As StoredProcedureReturns Implements ValreRa.AlbeMex.Interface.AlbeMex.Execute
        Dim objParams As SQLServerParams = CType(StoredProcedure, SQLServerStoredProcedure).Parameters
        Dim strLine As String = StoredProcedure.Name
        objParams.GoTop()
        Do While Not objParams.EOC
            Dim objParam As SQLServer_SprocParam = CType(StoredProcedure, SQLServerStoredProcedure).NextParameter
            strLine &= " " & objParam.Name & "=" & Convert.ToString(objParam.Value)
        Loop
        ' The name and parameters of each procedure received, in order.
        Console.WriteLine(strLine)
        Dim objReturns As StoredProcedureReturns
        objReturns.RtnSprocOutputs = New SprocOutputs
        objReturns.RtnSprocReturned = 0
        If StoredProcedure.Name = "PromoCodeDiscount" Then
            Dim strDiscount As String = PromoCodeDiscount(Convert.ToString(objParams("@pPromoCode").Value))
            If Not strDiscount Is Nothing Then
                objReturns.RtnSprocOutputs.Add("@pUnitDiscount", CInt(strDiscount))
                objReturns.RtnSprocReturned = 1
            End If
        End If
        Return objReturns
    End Function

    ''' <summary>The discount of a code in the ini's [PromoCodeDiscount] section, or Nothing.</summary>
    Private Shared Function PromoCodeDiscount(ByVal PromoCode As String) As String
        Dim booSection As Boolean
        For Each strLine As String In File.ReadAllLines(sstrIniPathFileName)
            strLine = strLine.Trim
            If strLine.StartsWith("[") Then
                booSection = (strLine = "[PromoCodeDiscount]")
            ElseIf booSection AndAlso strLine.Contains("=") AndAlso String.Equals(strLine.Split("="c)(0).Trim, PromoCode, StringComparison.OrdinalIgnoreCase) Then
                Return strLine.Split("="c)(1).Trim
            End If
        Next
        Return Nothing
    End Function

    Public ReadOnly Property CanConnect() As Boolean Implements ValreRa.AlbeMex.Interface.AlbeMex.CanConnect
        Get
            Return True
        End Get
    End Property

#Region " Not served by the payment host "
    Public ReadOnly Property CanConnect(ByVal WWDKey As String) As Boolean Implements ValreRa.AlbeMex.Interface.AlbeMex.CanConnect
        Get
            Return False
        End Get
    End Property
    Public ReadOnly Property CanConnect(ByVal WWDKey As String, ByVal Ping As Boolean) As Ping Implements ValreRa.AlbeMex.Interface.AlbeMex.CanConnect
        Get
            Return New Ping
        End Get
    End Property
    Public Function Enable(ByVal Port As Short) As ValreRa.NetzFrame.Data.Com.BoolMessage Implements ValreRa.AlbeMex.Interface.AlbeMex.Enable
        Throw New NotSupportedException("The payment host answers stored procedures only.")
    End Function
    Public Function ExecuteForDataTable(ByVal StoredProcedure As StoredProcedure, ByVal WWDKey As String, ByVal PrintMessageWrapper As PrintMessageWrapper) As StoredProcedureReturnsWithDataTable Implements ValreRa.AlbeMex.Interface.AlbeMex.ExecuteForDataTable
        Throw New NotSupportedException("The payment host answers stored procedures only.")
    End Function
    Public Function ExecuteForDataSet(ByVal StoredProcedure As StoredProcedure, ByVal WWDKey As String, ByVal PrintMessageWrapper As PrintMessageWrapper) As StoredProcedureReturnsWithDataSet Implements ValreRa.AlbeMex.Interface.AlbeMex.ExecuteForDataSet
        Throw New NotSupportedException("The payment host answers stored procedures only.")
    End Function
    Public Sub Execute(ByVal Query As String, ByVal WWDKey As String) Implements ValreRa.AlbeMex.Interface.AlbeMex.Execute
        Throw New NotSupportedException("The payment host answers stored procedures only.")
    End Sub
    Public Function ExecuteForDataTable(ByVal Query As String, ByVal WWDKey As String) As DataTable Implements ValreRa.AlbeMex.Interface.AlbeMex.ExecuteForDataTable
        Throw New NotSupportedException("The payment host answers stored procedures only.")
    End Function
    Public Function ExecuteForDataSet(ByVal Query As String, ByVal WWDKey As String) As DataSet Implements ValreRa.AlbeMex.Interface.AlbeMex.ExecuteForDataSet
        Throw New NotSupportedException("The payment host answers stored procedures only.")
    End Function
    Public Function ExecuteForRowsAffected(ByVal Query As String, ByVal WWDKey As String) As Integer Implements ValreRa.AlbeMex.Interface.AlbeMex.ExecuteForRowsAffected
        Throw New NotSupportedException("The payment host answers stored procedures only.")
    End Function
    Public Function ExecuteForScalarValue(ByVal Query As String, ByVal WWDKey As String) As Object Implements ValreRa.AlbeMex.Interface.AlbeMex.ExecuteForScalarValue
        Throw New NotSupportedException("The payment host answers stored procedures only.")
    End Function
    Public Function ExecuteForIdentity(ByVal Query As String, ByVal WWDKey As String) As Integer Implements ValreRa.AlbeMex.Interface.AlbeMex.ExecuteForIdentity
        Throw New NotSupportedException("The payment host answers stored procedures only.")
    End Function
#End Region

End Class
