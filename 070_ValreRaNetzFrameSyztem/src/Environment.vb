Imports ValreRa.NetzFrame.Syztem.Composite

Imports System.Net

Namespace ValreRa.NetzFrame.Syztem

#Region " Enum OSType "

  ''' <summary>
  ''' Provides an enumerated list of available OS Type. Ex: WCE, W95, W200, etc.
  ''' </summary>
  <Serializable()> Public Enum OSType

    ''' <summary>
    ''' Indicates WindowsCE operating system.
    ''' </summary>
    WCE

    ''' <summary>
    ''' Indicates Windows95 operating system.
    ''' </summary>
    W95

    ''' <summary>
    ''' Indicates Windows98 operating system.
    ''' </summary>
    W98

    ''' <summary>
    ''' Indicates WindowsNT4 operating system.
    ''' </summary>
    NT4

    ''' <summary>
    ''' Indicates Windows2000 operating system.
    ''' </summary>
    W2000

    ''' <summary>
    ''' Indicates Windows2003 operating system.
    ''' </summary>
    W2003

    ''' <summary>
    ''' Indicates WindowsXP operating system.
    ''' </summary>
    WXP

    ''' <summary>
    ''' The editions that the server managers tell apart; the names of a detected type stand for it.
    ''' </summary>
    Windows2000Advanced
    Windows2000Professional
    Windows2000Server
    Windows2003Advanced
    WindowsUnknown
    Win200Server
    WinVista
    Windows2003Server = W2003
    Win2003Server = W2003
    WindowsXP = WXP
    Win98 = W98
    WinNT4 = NT4
    Win2000 = W2000

  End Enum

#End Region

#Region " class Environment "

  ''' <summary>
  ''' Provides access to environment-related information.
  ''' </summary>
  <Serializable()> Public Class Environment
    Inherits ObjectZ

    ''' <summary>
    ''' Null is the first member and so the default value; an unset location reaches Case Else in
    ''' Location and is reported as an error.
    ''' </summary>
    Public Enum SyztemLocation

      [Null]

      ''' <summary>
      ''' Returns path of the executing directory.
      ''' </summary>
      ExecutingAssembly

      ''' <summary>
      ''' Returns path of the Global Assembly Cache (GAC).
      ''' </summary>
      GACRoot

    End Enum

    ''' <summary>
    ''' Returns environment-specific location.
    ''' </summary>
    Public Shared ReadOnly Property Location(ByVal WhatSyztemLocation As SyztemLocation) As String
      Get
        Try
          Select Case WhatSyztemLocation
            Case SyztemLocation.ExecutingAssembly
              Dim mstArr As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.GetName.CodeBase)
              ' Strips the file:\ prefix (file: on Mono) left over from the CodeBase URI, and ends the path with a
              ' backslash so a file name can be appended directly.
              Return mstArr.Replace("file:\", "").Replace("file:", "") & "\"
            Case SyztemLocation.GACRoot
              Return FindGACRoot()
            Case Else
              Throw New Exception("WhatSyztemLocation case error.")
          End Select
        Catch Ex As Exception
          RaiseException(Ex)
        End Try
      End Get
    End Property

    Public Shared ReadOnly Property AssemblyPublicKeyToken() As String
      Get
        Try
          ' FullName reads "Name, Version=..., Culture=..., PublicKeyToken=..."; the fourth part
          ' is the token. An unsigned assembly gives the text "null", not Nothing.
          Return System.Reflection.Assembly.GetExecutingAssembly().FullName.Split(",")(3).Trim.Split("=")(1)
        Catch Ex As Exception
          RaiseException(Ex)
        End Try
      End Get
    End Property

    ''' <summary>
    ''' Drives are tried in GetLogicalDrives order and the first match wins. If nothing is found,
    ''' the error is written to the event log and the function returns Nothing.
    ''' </summary>
    Public Shared Function FindGACRoot() As String
      Try
        Dim drvArray() As String = IO.Directory.GetLogicalDrives
        Dim drv As String
        For Each drv In drvArray
          'A:\ and B:\ drive letters are skipped because they should be reserved for floppy drives.
          If Not drv.StartsWith("A:\") And Not drv.StartsWith("B:\") Then
            ' On each drive windows is tried before winnt, so a drive holding both returns the
            ' windows path.
            If System.IO.Directory.Exists(drv & "windows\assembly\") Then
              Return drv & "windows\assembly\"
            ElseIf System.IO.Directory.Exists(drv & "winnt\assembly\") Then
              Return drv & "winnt\assembly\"
            End If
          End If
        Next
        Throw New Exception("GACRoot not found.")
      Catch Ex As Exception
        EventLog.WriteEntry("ValreRa.NetzFrame.Syztem.FindGACRoot", Ex.Message, EventLogEntryType.Error)
      End Try
    End Function

    ''' <summary>
    ''' Returns the current operating system. Ex: WCE, W95, W200, etc.
    ''' </summary>
    Public Shared ReadOnly Property OSType() As OSType
      Get

        Try
          Dim OSVersion As String = System.Environment.OSVersion.ToString

          ' Matches by substring of the OSVersion text, e.g. "Microsoft Windows NT 5.1.2600.0"
          ' gives WXP. Any version not listed, such as NT 6.0, reaches the Else branch and goes to
          ' RaiseException.
          If InStr(OSVersion, "Microsoft Windows NT 4.0") > 0 Then
            Return OSType.NT4
          ElseIf InStr(OSVersion, "Microsoft Windows NT 5.0") > 0 Then
            Return OSType.W2000
          ElseIf InStr(OSVersion, "Microsoft Windows NT 5.1") > 0 Then
            Return OSType.WXP
          ElseIf InStr(OSVersion, "Microsoft Windows NT 5.2") > 0 Then
            Return OSType.W2003
          ElseIf InStr(OSVersion, "Microsoft Windows CE") > 0 Then
            Return OSType.WCE
          ElseIf InStr(OSVersion, "Microsoft Windows 95") > 0 Then
            Return OSType.W95
          ElseIf InStr(OSVersion, "Microsoft Windows 98") > 0 Then
            Return OSType.W98
          Else
            Throw New Exception("OSVersion not found.")
          End If

        Catch Ex As Exception
          RaiseException(Ex)
        End Try

      End Get
    End Property

    Public Shared ReadOnly Property UserName(Optional ByVal WithDomain As Boolean = False) As String
      Get
        Try
          Dim UserNameWithDomain As String = System.Security.Principal.WindowsIdentity.GetCurrent.Name
          If WithDomain Then
            Return UserNameWithDomain
          Else
            Return UserNameWithDomain.Split("\")(1)
          End If
        Catch Ex As Exception
          RaiseException(Ex)
        End Try
      End Get
    End Property

    Public Shared ReadOnly Property UserDomain() As String
      Get
        Try
          Dim TempString As String = System.Security.Principal.WindowsIdentity.GetCurrent.Name
          Return TempString.Substring(0, TempString.IndexOf("\") + 1).TrimEnd("\")
        Catch Ex As Exception
          RaiseException(Ex)
        End Try
      End Get
    End Property

    Public Shared ReadOnly Property MachineDomainName() As String
      Get
        Try
          ' Machine name comes first, e.g. PC01 in DOMAIN gives "PC01\DOMAIN".
          Return System.Environment.MachineName & "\" & UserDomain
        Catch Ex As Exception
          RaiseException(Ex)
        End Try
      End Get
    End Property

    Public Shared ReadOnly Property MachineIPaddress() As IPAddress
      Get
        Try
          Dim HostEntry As System.Net.IPHostEntry = System.Net.Dns.GetHostByName(System.Net.Dns.GetHostName)

          ' Only the first resolved address is returned. An empty address list makes GetValue(0)
          ' fail, and that error goes to RaiseException.
          Return HostEntry.AddressList.GetValue(0)

        Catch Ex As Exception
          RaiseException(Ex)
        End Try
      End Get
    End Property

    Public Shared ReadOnly Property MachineIPaddresses() As System.Net.IPAddress()
      Get
        ' There is no Try here, so resolution errors reach the caller directly.
        Dim HostEntry As System.Net.IPHostEntry = System.Net.Dns.GetHostByName(System.Net.Dns.GetHostName)
        Dim lngIndex As Integer
        Dim lngStopIndex As Integer
        System.Console.WriteLine("IP address List : ")

        lngStopIndex = HostEntry.AddressList.Length - 1
        ' A VB array bound is the upper index, so Length - 1 gives exactly Length slots; an empty
        ' list gives bound -1, a zero-length array.
        Dim IPaddresses(lngStopIndex) As System.Net.IPAddress
        For lngIndex = 0 To lngStopIndex
          IPaddresses(lngIndex) = HostEntry.AddressList(lngIndex)
        Next lngIndex
        Return IPaddresses
      End Get
    End Property

    Public Shared ReadOnly Property MachineIPaddressesStrings() As String()
      Get
        Dim HostEntry As System.Net.IPHostEntry = System.Net.Dns.GetHostByName(System.Net.Dns.GetHostName)
        Dim lngIndex As Integer
        Dim lngStopIndex As Integer
        System.Console.WriteLine("IP address List : ")

        lngStopIndex = HostEntry.AddressList.Length - 1
        Dim MachineIPaddresses(lngStopIndex) As String
        For lngIndex = 0 To lngStopIndex
          MachineIPaddresses(lngIndex) = HostEntry.AddressList(lngIndex).ToString
        Next lngIndex
        Return MachineIPaddresses
      End Get
    End Property

    ''' <summary>
    ''' Shared so that the Shared members can report errors without an instance. If Xception.Handler
    ''' itself fails, that failure is logged instead of thrown.
    ''' </summary>
    Protected Shared Sub RaiseException(ByVal Ex As Exception)
      Try
        Xception.Handler(Ex)
      Catch Ex2 As Exception
        EventLog.WriteEntry("ValreRa.NetzFrame.Syztem.Environment", Ex2.Message, EventLogEntryType.Error)
      End Try
    End Sub

  End Class

#End Region

End Namespace
